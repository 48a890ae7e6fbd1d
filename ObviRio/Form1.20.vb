' Nested helper classes of Form1 that carry data between the form's send and query code: an e-mail
' template, a KSeF send record, SQL query parts, chosen template ids, flag ids per document group,
' and the settings of one e-mail send. cIdFlag is the only one that reads the database. Call
' UzupelnijFlagi first; until it runs every flag id is -1, so IdFlagSQLIN gives "(-1)" and
' FlagiDoUzupelnienia reports every group as missing.
Imports MimeKit.Encodings
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports [Select].HtmlToPdf
Imports iTextSharp
Imports System.Web
Imports System.Reflection.MethodBase

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One e-mail template's subject, body and PDF body with its settings; the id fields start at
    ''' -1 and the Nie... switches at 0 until the object is filled in.
    ''' </summary>
    Public Class EmailWzorzecStruct
        Public EmailTemat As String = ""
        Public EmailTresc As String = ""
        Public PDFTresc As String = ""
        Public IdWzorca As Integer = -1
        Public NazwaWzorca As String = ""
        Public PonaglenieId As Integer = -1
        Public IloscDniWez As Integer = 0
        Public NieLaczDokumentow As Integer = 0
        Public KontoId As Integer = -1
        Public WzorzecSMSid As Integer = -1
        Public NieWysylajEmail As Integer = 0
        Public NieWysylajZalacznikaDane As Integer = 0
    End Class

    ''' <summary>
    ''' Describes one document in a KSeF send: its id, both statuses, the payer, the numbers and the
    ''' outcome text in sWynik.
    ''' </summary>
    Private Class cWysylkaKSeFLog
        Public iDokId As Integer = -1
        Public iDokStatus As Integer = -1
        Public iDokKsefStatus As Integer = -1
        Public iPlatnikId As Integer = -1
        Public sPlatnikNazwa As String = ""
        Public sDokNr As String = ""
        Public sDokKSef As String = ""
        Public sWynik As String = ""
    End Class

    Friend Class cZapytanieSQL
        Public sSelect As String = ""
        Public sFrom As String = ""
        Public sWhere As String = ""
        Public sOrder As String

        ''' <summary>
        ''' Joins the parts with NewLine(1) and adds no keywords, so each part must carry its own
        ''' SELECT, FROM, WHERE or ORDER BY. An empty or Nothing WHERE or ORDER part is dropped;
        ''' sOrder has no initializer, so it stays Nothing until set. Example: "SELECT a", "FROM t",
        ''' "" and Nothing give "SELECT a", a new line, then "FROM t".
        ''' </summary>
        Public Function ZapytanieSQL() As String
            Return sSelect & NewLine(1) & sFrom & If(String.IsNullOrEmpty(sWhere), "", NewLine(1) & sWhere) & If(String.IsNullOrEmpty(sOrder), "", NewLine(1) & sOrder)
        End Function
    End Class

    ''' <summary>
    ''' Holds the chosen print template id and send template id; both stay -1 until set.
    ''' </summary>
    Friend Class cWzorzecWybrany
        Public IdWzorcaWydruku As Integer = -1
        Public IdWzorcaWysylki As Integer = -1
        Public NazwaWzorcaWysylki As String = ""
    End Class

    ''' <summary>
    ''' Holds the flag id and name for each document group that shares one flag number; an id of -1
    ''' means no flag was found for that group.
    ''' </summary>
    Public Class cIdFlag
        Public FlagaNumer As Integer = -1
        Public FlagaFSId As Integer = -1
        Public FlagaFSNazwa As String = ""
        Public FlagaKFSId As Integer = -1
        Public FlagaKFSNazwa As String = ""
        Public FlagaPAiId As Integer = -1
        Public FlagaPAiNazwa As String = ""
        Public FlagaWZId As Integer = -1
        Public FlagaWZNazwa As String = ""
        Public FlagaKMId As Integer = -1
        Public FlagaKMNazwa As String = ""

        ''' <summary>
        ''' Reads every flag whose flg_Numer equals that of the flag IdFlagaFS and whose group is in
        ''' the list, which is only 4 and 5 when TylkoKSeF is set. If IdFlagaFS is not positive or
        ''' sql_Select returns False, no field changes.
        ''' </summary>
        Public Sub UzupelnijFlagi(ByVal SqlConn As SqlConnection, ByVal IdFlagaFS As Integer, Optional TylkoKSeF As Boolean = False)

            Dim LDTFlagi As New DataTable

            If (IdFlagaFS > 0) Then
                If sql_Select(SqlConn, True, LDTFlagi, "SELECT flg_id, flg_Numer, flg_IdGrupy, flg_Text FROM dbo.fl__Flagi F " &
                                            "WHERE F.flg_numer IN (" &
                                                    "SELECT flg_Numer " &
                                                    "FROM dbo.fl__Flagi " &
                                                    "WHERE flg_id=" & IdFlagaFS.ToString & ")" &
                                                        " AND F.flg_IdGrupy IN " & If(TylkoKSeF, "(4,5)", "(4,5,6,12,16)"), Nothing, Nothing, 1500, Nothing) Then

                    ' When a group has several rows, the last one wins. A group with no row keeps
                    ' its earlier value. In group 4 the id is taken from the parameter, not the
                    ' row, and only that case sets FlagaNumer.
                    For Each DRFlagi As DataRow In LDTFlagi.Rows
                        Select Case DRFlagi("flg_IdGrupy")
                            Case 4   'Faktura sprzedaży
                                FlagaFSId = IdFlagaFS
                                FlagaNumer = DRFlagi("flg_Numer")
                                FlagaFSNazwa = DRFlagi("flg_Text").ToString
                            Case 5   'Korekta faktury sprzedaży
                                FlagaKFSId = DRFlagi("flg_id")
                                FlagaKFSNazwa = DRFlagi("flg_Text").ToString
                            Case 6   'Paragon, rachunek
                                FlagaPAiId = DRFlagi("flg_id")
                                FlagaPAiNazwa = DRFlagi("flg_Text").ToString
                            Case 12 'Wezwanie
                                FlagaWZId = DRFlagi("flg_id")
                                FlagaWZNazwa = DRFlagi("flg_Text").ToString
                            Case 16 'KM
                                FlagaKMId = DRFlagi("flg_id")
                                FlagaKMNazwa = DRFlagi("flg_Text").ToString
                        End Select
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Builds a list for an SQL IN clause. The leading -1 keeps the list valid when no id is
        ''' known. Example: FS id 10 and WZ id 25 give "(-1,10,25)".
        ''' </summary>
        Public Function IdFlagSQLIN() As String

            Dim FlagiWymagane As String = "(-1" &
                                            If(FlagaFSId > 0, "," & FlagaFSId.ToString, "") &
                                            If(FlagaKFSId > 0, "," & FlagaKFSId.ToString, "") &
                                            If(FlagaPAiId > 0, "," & FlagaPAiId.ToString, "") &
                                            If(FlagaWZId > 0, "," & FlagaWZId.ToString, "") &
                                            If(FlagaKMId > 0, "," & FlagaKMId.ToString, "") &
                                         ")"

            Return FlagiWymagane
        End Function

        ''' <summary>
        ''' Returns the numbers of the groups whose id is still negative. With TylkoKSeF only groups
        ''' 4 and 5 are checked. Example: if UzupelnijFlagi found only the group 4 flag, the result
        ''' is 5, 6, 12, 16.
        ''' </summary>
        Public Function FlagiDoUzupelnienia(Optional TylkoKSeF As Boolean = False) As List(Of Integer)
            Dim Fl As New List(Of Integer)

            If (FlagaFSId < 0) Then
                Fl.Add(4)
            End If

            If (FlagaKFSId < 0) Then
                Fl.Add(5)
            End If

            If (TylkoKSeF = False) Then
                If (FlagaPAiId < 0) Then
                    Fl.Add(6)
                End If

                If (FlagaWZId < 0) Then
                    Fl.Add(12)
                End If

                If (FlagaKMId < 0) Then
                    Fl.Add(16)
                End If
            End If

            Return Fl
        End Function
    End Class

    Partial Public Class cWyslijEmail
        ''' <summary>
        ''' Settings and state for sending one e-mail: rows, addresses, template, SMTP account,
        ''' attachments and where a copy is saved.
        ''' </summary>
        Public Arw() As DataRow
        Public RodzajWysylki As IdWiadomosciEnum
        Public EmailBody As String = ""
        Public EmailTemat As String = ""
        Public EmailOd As String = ""
        Public EmailDo As String = ""
        Public EmailBCC As String = ""
        Public EmailDoPotwierdzen As String = ""
        Public EmailGraphicsEmbedded As Boolean = False
        Public EmailHighPriority As Boolean = False
        Public EmailLAttchFile As List(Of String)
        Public EmailoAuth2AccessToken As String = ""
        Public smtpServer As String = ""
        Public smtpLogin As String = ""
        Public smtpHaslo As String = ""
        Public smtpPort As Integer = -1
        ''' <summary>
        ''' Defaults to no encryption until an account's settings are applied.
        ''' </summary>
        Public smtpSSL As KontoEmailKonfiguracja.RodzajSzyfrowania = KontoEmailKonfiguracja.RodzajSzyfrowania.Brak
        Public WzorzecIdEmail As Integer = -1
        Public WzorzecEmail As EmailWzorzecStruct
        Public emailOsadzajObrazy As Boolean = True
        Public KontoEmailId As Integer = -2
        Public DataWysylki As Date = New Date(1900, 1, 1)
        Public OpisEmail As String = ""
        Public KontrahentId As Integer = -1
        Public KatalogZapisu As String = ""
        Public LTempDir As String = ""
        Public NazwaPlikuKopii As String = ""
        Public KhSymbol As String = ""
        Public KhNazwa As String = ""
        Public RodzajZapisuKataloguId As IdRodzajuZapisuEnum
        Public CzyAutomat As Boolean = False
        Public InfoBlad As String = ""
        Public LSQLConn As SqlConnection = Nothing

        ''' <summary>
        ''' Shared, so one lock serializes this save across all instances; DelRowDataTableLock below
        ''' is per instance and only orders threads using the same object.
        ''' </summary>
        Private Shared ReadOnly ZapisEmailLock As New Object()   'Do zapisu do EmailÓw
        Private ReadOnly DelRowDataTableLock As New Object
    End Class

End Class
