' Declares shared enums and a structure for the form, and a class that keeps SMTP account settings
' for one program id in the ralsaza_konfiguracja table. The class is built with a connection and a
' program id. ZaladujKonfiguracjeEmail reads one row, or the default row when given -1, into
' read-only properties. DodajPowrawKonfiguracjeEmail checks and writes a row inside a transaction,
' then reloads it through ZaladujKonfiguracjeEmail. OAuth2 tokens are stored AES-encrypted in the
' row and passed to the OAuth2 helper held by the instance, and a shared function classifies an
' address's provider from its domain's MX records.
Option Explicit On



Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.pdf.draw
Imports System.Net.Mime.MediaTypeNames
Imports ObviRio.EmailSender

Imports MailKit.Net.Smtp
Imports MimeKit
Imports MimeKit.Tools
Imports MailKit

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numbering starts at 1, so an unassigned variable of this type (value 0) matches no member.
    ''' </summary>
    Friend Enum IdTabelkiJezyk
        Polski = 1
        Angielski = 2
        Niemiecki = 3
    End Enum

    Public Enum IdRodzajuZapisuEnum
        KatalogMiesieczny = 1
        KatalogDzienny = 2
        ZipMiesieczny = 3
        ZipDzienny = 4
    End Enum

    Public Enum IdWiadomosciEnum
        InfoFS = 1
        InfoNal = 2
        WezwanieEmail = 3
        WezwanieTresc = 4
        Mailing = 5
        KSeF = 6
    End Enum

    Friend Enum PotrzebnyRezultatEnum
        IdWzorcaWydruku = 1
        IdWzorcaHtmlWysylki = 2
    End Enum

    ''' <summary>
    ''' Value structure, so assigning it copies all four fields.
    ''' </summary>
    Friend Structure StNumeryFS
        Dim MagId As Integer
        Dim Nr As Integer
        Dim NrPelny As String
        Dim Dt As DateTime
    End Structure

End Class

Public Class KontoEmailKonfiguracja
    ''' <summary>Program ids under which e-mail accounts are kept (42 is this program's).</summary>
    Public Enum Grupa
        WysylkaZakupy = 42
    End Enum
    ''' <summary>
    ''' Connection and program id are fixed by the constructor, and every query below filters on
    ''' this program id.
    ''' </summary>
    Private ReadOnly LSqlConn As SqlClient.SqlConnection = Nothing
    Private ReadOnly LProgramId As Integer = -1

    ''' <summary>
    ''' Row object from the most recent ZaladujKonfiguracjeEmail call.
    ''' </summary>
    Private LKonfEmail As Konfiguracja_RALSAZA = Nothing

    ''' <summary>
    ''' Each property keeps the default shown here (for example port 587 and encryption Brak) until
    ''' a successful load overwrites it.
    ''' </summary>
    Public ReadOnly Property EmailOd As String = ""
    Public ReadOnly Property SMTPLogin As String = ""
    Public ReadOnly Property SMTPHaslo As String = ""
    Public ReadOnly Property SMTPServer As String = ""
    Public ReadOnly Property EmailDoPotwierdzen As String = ""
    Public ReadOnly Property oAuth2TokenAccess As String = ""
    Public ReadOnly Property oAuth2TokenRefresh As String = ""
    Public ReadOnly Property oAuth2TokenWaznosc As DateTime = New Date(1900, 1, 1, 0, 0, 0)
    Public ReadOnly Property oAuth2TokenRefreshWaznosc As DateTime = New Date(1900, 1, 1, 0, 0, 0)
    Public ReadOnly Property oAuth2Rodzaj As Integer = 0
    Public ReadOnly Property SMTPPort As Integer = 587
    Public ReadOnly Property ObrazkiOsadzone As Boolean = True
    Public ReadOnly Property SMTPSSL As RodzajSzyfrowania = RodzajSzyfrowania.Brak
    Public ReadOnly Property KonfiguracjaWgrana As Boolean = False
    Public ReadOnly Property KontoDomyslne As Boolean = False
    Public ReadOnly Property EmailIdKonfiguracji As Integer = -1
    Public ReadOnly Property EmailKonfId As Integer = -1
    Public ReadOnly Property OAuth2 As OAuth2Helper = Nothing

    ''' <summary>
    ''' oAuthStatus only seeds oAuth2Rodzaj, and a later load replaces it with the stored value.
    ''' </summary>
    Public Sub New(SqlConn As SqlClient.SqlConnection, ProgramId As Integer, Optional oAuthStatus As Integer = 0, Optional oAuth2Object As OAuth2Helper = Nothing)
        LSqlConn = SqlConn
        LProgramId = ProgramId
        _KonfiguracjaWgrana = False
        _oAuth2Rodzaj = oAuthStatus
        ' Creating a fallback helper means OAuth2 is never Nothing, so the save and load paths
        ' call it without null checks.
        If oAuth2Object IsNot Nothing Then _OAuth2 = oAuth2Object Else _OAuth2 = New OAuth2Helper(Nothing, -1)
    End Sub

    ''' <summary>
    ''' Returns True and sets KonfiguracjaWgrana only when the row exists and carries the 1974
    ''' marker. On a failed load KonfiguracjaWgrana becomes False, while the properties keep
    ''' whatever values they held before.
    ''' </summary>
    Public Function ZaladujKonfiguracjeEmail(IdKonfiguracji As Integer, Optional transSQL As SqlClient.SqlTransaction = Nothing) As Boolean
        ZaladujKonfiguracjeEmail = False
        Dim ret As Boolean = False
        Dim dt As DataTable = New DataTable
        ' Passing -1 means "use the default account". If no default is found, the function returns
        ' False before touching LKonfEmail.
        If IdKonfiguracji = -1 Then
            IdKonfiguracji = DomyslnyEmailKonfId(transSQL)
            If IdKonfiguracji < 0 Then Exit Function
        End If
        LKonfEmail = New Konfiguracja_RALSAZA(LSqlConn, IdKonfiguracji, LProgramId, transSQL)
        If LKonfEmail.ConfigurationExists(transSQL) Then
            ' Rows without this marker in VInt1 are not treated as e-mail accounts, so ret stays
            ' False.
            If LKonfEmail.VInt1 = 1974 Then
                ' Repairs an out-of-range stored port to 587 and saves it at once. For example, a
                ' stored 70000 is rewritten as 587 before it is read into SMTPPort.
                If LKonfEmail.VInt2 < 0 Or LKonfEmail.VInt2 > 65535 Then
                    LKonfEmail.VInt2 = 587
                    LKonfEmail.WriteConfig(Nothing, Nothing)
                End If
                ' An encryption value outside 0..3 has no RodzajSzyfrowania member, so it is reset
                ' to 0 (Brak) and saved. A stored 7, for example, loads as Brak.
                If LKonfEmail.VInt3 < 0 Or LKonfEmail.VInt3 > 3 Then
                    LKonfEmail.VInt3 = 0
                    LKonfEmail.WriteConfig(Nothing, Nothing)
                End If

                _EmailOd = LKonfEmail.VStr1
                _SMTPLogin = LKonfEmail.VStr2
                _SMTPHaslo = LKonfEmail.VStr3
                _SMTPServer = LKonfEmail.VStr4
                ' Tokens are decrypted with the same key that DodajPowrawKonfiguracjeEmail uses to
                ' encrypt them, so the two calls must stay in step.
                _oAuth2TokenAccess = DecryptAES(LKonfEmail.VStrSL11, PassDeCode("<TOKEN_ENCRYPTION_KEY>"))
                _oAuth2TokenRefresh = DecryptAES(LKonfEmail.VStrSL12, PassDeCode("<TOKEN_ENCRYPTION_KEY>"))
                _oAuth2TokenWaznosc = LKonfEmail.VDateTime4
                _oAuth2TokenRefreshWaznosc = LKonfEmail.VDateTime5
                _oAuth2Rodzaj = LKonfEmail.VInt4
                _EmailDoPotwierdzen = LKonfEmail.VStr5
                _SMTPPort = LKonfEmail.VInt2
                _SMTPSSL = CType(LKonfEmail.VInt3, RodzajSzyfrowania)
                _KontoDomyslne = LKonfEmail.VBool1
                _ObrazkiOsadzone = LKonfEmail.VBool2
                _EmailIdKonfiguracji = IdKonfiguracji
                _EmailKonfId = LKonfEmail.RKonfId
                ' Tokens go to the helper only for a non-zero OAuth2 kind, which leaves
                ' password-only accounts untouched.
                If oAuth2Rodzaj > 0 Then OAuth2.SetTokens(oAuth2Rodzaj, oAuth2TokenAccess, oAuth2TokenRefresh, oAuth2TokenWaznosc, oAuth2TokenRefreshWaznosc, EmailKonfId, LSqlConn, 0, 0)
                ret = True

            End If
        End If
        ZaladujKonfiguracjeEmail = ret
        _KonfiguracjaWgrana = ret
    End Function

    ''' <summary>
    ''' Opens its own transaction when transSQL is Nothing and commits or rolls it back itself. A
    ''' transaction passed in by the caller is only used here, never committed or rolled back.
    ''' </summary>
    Public Function DodajPowrawKonfiguracjeEmail(pIdKonfiguracji As Integer, pKontoEmailDomyslne As Boolean, pEmailOd As String, pSMTPServer As String, pSMTPLogin As String, pSMTPHaslo As String, pSMTPPort As Integer, pSMTPSSL As RodzajSzyfrowania, pObrazkiOsadzone As Boolean, pEmailDoPotwierdzen As String, Optional transSQL As SqlClient.SqlTransaction = Nothing, Optional ioAuth As Integer = 0) As Boolean
        DodajPowrawKonfiguracjeEmail = False
        Dim ret As Boolean = False
        Dim trans As SqlClient.SqlTransaction
        Dim LKonf As Konfiguracja_RALSAZA

        If transSQL Is Nothing Then
            Try
                trans = LSqlConn.BeginTransaction
            Catch ex As Exception
                blad("Błąd rozpoczęcia transakcji SQL", ex, Nothing, Nothing)
                Exit Function
            End Try
        Else
            trans = transSQL
        End If

        ' A negative id asks for a new one, and a zero id reuses the currently loaded account. If
        ' NewKonfId fails it returns -1, which then fails the >99 check below.
        If pIdKonfiguracji < 0 Then pIdKonfiguracji = NewKonfId(trans)
        If pIdKonfiguracji = 0 Then pIdKonfiguracji = EmailIdKonfiguracji

        ' Account ids live above 99, which matches the konf_konfId>99 filter in every query. Any
        ' input that fails these checks returns False without writing.
        If pIdKonfiguracji > 99 Then
            If Not String.IsNullOrEmpty(pEmailOd) Then
                If Not String.IsNullOrEmpty(pSMTPServer) Then
                    If pSMTPPort > 0 AndAlso pSMTPPort < 65535 Then
                        LKonf = New Konfiguracja_RALSAZA(LSqlConn, pIdKonfiguracji, LProgramId, trans)
                        With LKonf
                            .VStr1 = pEmailOd
                            .VStr2 = pSMTPLogin
                            .VStr3 = pSMTPHaslo
                            .VStr4 = pSMTPServer
                            .VStr5 = pEmailDoPotwierdzen
                            .VInt1 = 1974
                            .VInt2 = pSMTPPort
                            .VInt3 = pSMTPSSL
                            .VInt4 = ioAuth
                            .VBool1 = pKontoEmailDomyslne
                            .VBool2 = pObrazkiOsadzone
                        End With
                        ' Token fields are written only for OAuth2 accounts and are encrypted
                        ' before they are stored.
                        If ioAuth > 0 Then
                            LKonf.VStrSL11 = EncryptAES(OAuth2.AccessToken, PassDeCode("<TOKEN_ENCRYPTION_KEY>"))
                            LKonf.VStrSL12 = EncryptAES(OAuth2.RefreshToken, PassDeCode("<TOKEN_ENCRYPTION_KEY>"))
                            LKonf.VDateTime4 = OAuth2.TokenValidUntil
                            LKonf.VDateTime5 = OAuth2.GTokenRefreshValidUntil
                        End If

                        ret = LKonf.WriteConfig(Nothing, trans)
                        If ioAuth > 0 Then
                            ' The helper is bound to the saved row's id before it persists its own
                            ' settings in the same transaction.
                            OAuth2.InitSQL(LSqlConn, LKonf.RKonfId)
                            ret = OAuth2.UpdateSQLConfig(trans)
                        End If


                        If ret = True Then
                            ' Clears the default flag on this program's other accounts, so that
                            ' DomyslnyEmailKonfId finds only one default.
                            If pKontoEmailDomyslne = True Then
                                ret = sql_Exec(LSqlConn, True, "UPDATE [dbo].[ralsaza_konfiguracja] SET konf_bool1=0 WHERE konf_konfId>99 AND konf_konfId<>" + pIdKonfiguracji.ToString + " AND konf_int1=1974 AND konf_bool1=1 AND konf_prgId=" + LProgramId.ToString, Nothing, trans, Nothing, 1500)
                            End If
                        End If
                        Try
                            If ret = True Then
                                If transSQL Is Nothing Then If trans IsNot Nothing Then trans.Commit()
                            Else
                                If transSQL Is Nothing Then If trans IsNot Nothing Then trans.Rollback()
                            End If
                        Catch ex As Exception
                            ret = False
                        End Try

                        ' The row is reloaded so the properties match what was just written. When
                        ' this method owns the transaction, it has already committed, so transSQL
                        ' is Nothing here.
                        If ret = True Then ret = ZaladujKonfiguracjeEmail(pIdKonfiguracji, transSQL)
                    End If
                End If
            End If
        End If

        ' After Commit or Rollback, SqlTransaction.Connection becomes Nothing. This block
        ' therefore only rolls back a transaction of its own that never reached that point, for
        ' example when validation failed.
        If transSQL Is Nothing AndAlso trans IsNot Nothing AndAlso trans.Connection IsNot Nothing Then
            Try
                trans.Rollback()
            Catch ex As Exception
                ret = False
            End Try
        End If

        DodajPowrawKonfiguracjeEmail = ret
    End Function

    ''' <summary>
    ''' Returns -1 when the query fails. The konf_bool1=1 filter selects the account flagged as
    ''' default.
    ''' </summary>
    Public Function DomyslnyEmailKonfId(Optional trans As SqlClient.SqlTransaction = Nothing) As Integer
        DomyslnyEmailKonfId = -1
        If Not sql_Select_Value(LSqlConn, True, DomyslnyEmailKonfId, "SELECT konf_konfId FROM [dbo].[ralsaza_konfiguracja] WHERE konf_konfId>99 AND konf_int1=1974 AND konf_bool1=1 AND konf_prgId=" + LProgramId.ToString, "konf_konfId", Nothing, trans, 1500, Nothing) Then DomyslnyEmailKonfId = -1
    End Function

    ''' <summary>
    ''' Next id is the largest existing id above 99 plus one, or 100 when there are none. With ids
    ''' 100, 101 and 105 the result is 106, and it is -1 if the query fails.
    ''' </summary>
    Private Function NewKonfId(Optional trans As SqlClient.SqlTransaction = Nothing) As Integer
        NewKonfId = 100
        If Not sql_Select_Value(LSqlConn, True, NewKonfId, "SELECT ISNULL (max (konf_konfId),99)+1 as IDP FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" + LProgramId.ToString + " AND konf_konfId>99", "IDP", Nothing, trans, 1500, Nothing) Then NewKonfId = -1
    End Function

    ''' <summary>
    ''' Returns -1 when there is no connection or the program id is not positive. Otherwise it
    ''' counts rows carrying the 1974 marker.
    ''' </summary>
    Public Function LiczbaSkonfigurowanychKontEmail(Optional sqlTrans As SqlClient.SqlTransaction = Nothing) As Integer
        LiczbaSkonfigurowanychKontEmail = -1
        If LSqlConn IsNot Nothing Then
            If LProgramId > 0 Then
                sql_Select_Value(LSqlConn, True, LiczbaSkonfigurowanychKontEmail, "SELECT ISNULL (count (*),0) as IL FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" + LProgramId.ToString + " AND konf_konfId>99 AND konf_int1=1974", "IL", Nothing, sqlTrans, 1500, Nothing)
            End If
        End If
    End Function

    Public Enum RodzajSzyfrowania
        Brak = 0
        Auto = 1
        SSL = 2
        TLS = 3
    End Enum

    ''' <summary>
    ''' Runs synchronously and is shared, so it needs no instance or database.
    ''' </summary>
    Public Shared Function GetEmailProviderFromMxAsync(eMail As String) As Integer
        'Return 0 - brak, 1 - google, 2 - microsoft, -1 - błąd
        GetEmailProviderFromMxAsync = 0
        If Not eMail.Contains("@") Then Return -1 'invalid eMail
        Dim edomain As String = eMail.Split("@"c)(1).ToLower
        Try
            Dim ldns As New DnsClient.LookupClient
            Dim result = ldns.Query(edomain, DnsClient.QueryType.MX, DnsClient.QueryClass.IN)
            ' The loop does not stop at a match, so a later matching MX record overrides an
            ' earlier one. Records matching neither pattern leave the current result unchanged.
            For Each record As DnsClient.Protocol.DnsResourceRecord In result.Answers
                If TypeOf record Is DnsClient.Protocol.MxRecord Then
                    Dim mx = CType(record, DnsClient.Protocol.MxRecord)
                    Dim exch As String = mx.Exchange.Value.ToLower
                    If exch.Contains("google.com") Then
                        GetEmailProviderFromMxAsync = 1
                    ElseIf exch.Contains("outlook.com") OrElse exch.Contains("protection.outlook.com") OrElse exch.Contains("hotmail.com") Then
                        GetEmailProviderFromMxAsync = 2
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any DNS failure, such as a timeout or an unknown domain raising an exception,
            ' reports -1.
            Return -1
        End Try
    End Function

End Class
