Imports System.Data.SqlClient

Partial Public Class Form1
    Public Shared Function WysylkaPotwierdzenia(CzyAutomat As Boolean, OpisRodzaju As String, Dokumenty As DataRow(), Rodzaj As IdWiadomosciEnum, DataWysylki As Date,
                                                Tresc As String, Temat As String, EmailOd As String, SMTPServer As String, SMTPLogin As String, SMTPHaslo As String,
                                                SMTPPort As Integer, EmailDo As String, p14 As Boolean, Dane2 As String,
                                                SMTPSSL As KontoEmailKonfiguracja.RodzajSzyfrowania, WzorzecHtmlId As Integer, p18 As Boolean,
                                                KontoEmailId As Integer, Watki As List(Of Threading.Thread), OAuth2 As OAuth2Helper) As String
        Return ""
    End Function
End Class
