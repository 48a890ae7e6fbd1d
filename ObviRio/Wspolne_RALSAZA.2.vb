' Shared helpers for a desktop program, covering date-string parsing, SQL Server connection setup,
' e-mail address extraction and sending, session registration in pd_Sesja, checks on configuration
' controls, filling a combo box and drawing text on a print page. The routines keep no state
' between calls; each one works only on its arguments and on the connection, form or graphics
' objects the caller passes in. The connection routines open the connection first, then run "SET
' LANGUAGE ENGLISH" through sql_Exec, and on failure close it and clear every connection pool.
' SendEmail calls the address extractor on each To, CC and BCC entry before building the message.
' Failures become a False result or an error-text string, mostly after handing a message to blad,
' and are not rethrown.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Drawing
Imports System.Net.Mail

Partial Public Class Wspolne_RALSAZA

#Region "Data.Time"
    'Konweter String na Date
    Public Shared Function Str2Date(ByVal StrDate As String, Optional ByVal RodzajDaty As Str2DateEnum = Str2DateEnum.BrakWyboru) As Date
        ' Returned unchanged when the explicit-format parse fails or the auto-detect split does
        ' not give exactly three parts. Other failures return Nothing, which is Date.MinValue, so
        ' callers can receive either of these two values.
        Dim AD As New Date(1900, 1, 1)
        Dim tempstr As String
        Dim tmpFormat As String
        If RodzajDaty <> Str2DateEnum.BrakWyboru Then
            ' With an explicit format all separators are stripped, so "07.05.23" with ddmmyy
            ' becomes "070523" and is read with "ddMMyy".
            StrDate = StrDate.Replace(".", "").Replace("-", "").Replace("/", "").Replace("\", "")
            Select Case RodzajDaty
                Case Str2DateEnum.yyyymmdd
                    ' Left keeps only the date digits and drops any trailing time text, e.g.
                    ' "20230507 12:00" becomes "20230507".
                    StrDate = Left(StrDate, 8)
                    tmpFormat = "yyyyMMdd"
                Case Str2DateEnum.yymmdd
                    StrDate = Left(StrDate, 6)
                    tmpFormat = "yyMMdd"
                Case Str2DateEnum.ddmmyy
                    StrDate = Left(StrDate, 6)
                    tmpFormat = "ddMMyy"
                Case Str2DateEnum.ddmmyyyy
                    StrDate = Left(StrDate, 8)
                    tmpFormat = "ddMMyyyy"
                Case Str2DateEnum.mmddyy
                    StrDate = Left(StrDate, 6)
                    tmpFormat = "MMddyy"
                Case Str2DateEnum.mmddyyyy
                    StrDate = Left(StrDate, 8)
                    tmpFormat = "MMddyyyy"
                Case Else
                    ' ParseExact rejects an empty format string, so an unlisted enum value falls
                    ' into the Catch and yields 1900-01-01.
                    tmpFormat = ""
            End Select
            Dim InvCulture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Try
                ' The digit count must match the format exactly, and a two-digit year here follows
                ' the invariant calendar's century rule, not the 30 pivot used in the auto-detect
                ' branch.
                AD = Date.ParseExact(StrDate, tmpFormat, InvCulture)
            Catch ex As Exception
                AD = New Date(1900, 1, 1)
            End Try

        Else
            ' Only the first 10 characters are used, so any time part is ignored, and both "." and
            ' "-" are turned into "/" before the split.
            tempstr = Left(StrDate.Trim, 10)
            tempstr = tempstr.Replace(".", "/")
            tempstr = tempstr.Replace("-", "/")
            Dim DateArr(2) As String
            ' The input must have exactly three parts; "2023/05" or "1/2/3/4" leaves AD at
            ' 1900-01-01.
            DateArr = tempstr.Split("/")
            Dim DateArr_v0 As Integer
            Dim DateArr_v1 As Integer
            Dim DateArr_v2 As Integer
            If DateArr.Length = 3 Then
                Try
                    ' Val reads the leading number and gives 0 for text such as "ab". A value too
                    ' large for Integer, like "99999999999", throws on assignment and the function
                    ' returns Nothing.
                    DateArr_v0 = Val(DateArr(0))
                    DateArr_v1 = Val(DateArr(1))
                    DateArr_v2 = Val(DateArr(2))
                Catch ex As Exception
                    Return (Nothing)
                End Try
                Dim rodzaj As Str2DateEnum

                If RodzajDaty = Str2DateEnum.BrakWyboru Then
                    ' The checks run in priority order and the first match wins. A four-digit year
                    ' is looked for first: "2023/05/07" is read as yyyymmdd and "07.05.2023" as
                    ' ddmmyyyy.
                    If (DateArr_v0 >= 1900 And DateArr_v0 <= 2199 And DateArr_v1 > 0 And DateArr_v1 <= 12 And DateArr_v2 > 0 And DateArr_v2 <= 31) Then
                        rodzaj = Str2DateEnum.yyyymmdd
                    ElseIf (DateArr_v2 >= 1900 And DateArr_v2 <= 2199 And DateArr_v1 > 0 And DateArr_v1 <= 12 And DateArr_v0 > 0 And DateArr_v0 <= 31) Then
                        rodzaj = Str2DateEnum.ddmmyyyy
                    ElseIf (DateArr_v0 > 31 And DateArr_v0 < 99 And DateArr_v1 > 0 And DateArr_v1 <= 12 And DateArr_v2 > 0 And DateArr_v2 <= 31) Then
                        rodzaj = Str2DateEnum.yymmdd
                    ElseIf (DateArr_v2 >= 31 And DateArr_v2 <= 99 And DateArr_v1 > 0 And DateArr_v1 <= 12 And DateArr_v0 > 0 And DateArr_v0 <= 31) Then
                        rodzaj = Str2DateEnum.ddmmyy
                    ElseIf (DateArr_v2 >= 0 And DateArr_v2 <= 99 And DateArr_v1 > 0 And DateArr_v1 <= 12 And DateArr_v0 > 12 And DateArr_v0 <= 31) Then
                        rodzaj = Str2DateEnum.ddmmyy
                    ElseIf (DateArr_v0 >= 0 And DateArr_v0 <= 99 And DateArr_v1 > 0 And DateArr_v1 <= 12 And DateArr_v2 > 12 And DateArr_v2 <= 31) Then
                        rodzaj = Str2DateEnum.yymmdd


                    ElseIf (DateArr_v0 > 0 And DateArr_v0 <= 12 And DateArr_v1 > 12 And DateArr_v1 <= 31 And DateArr_v2 >= 0 And DateArr_v2 <= 99) Then
                        rodzaj = Str2DateEnum.mmddyy

                    ElseIf (DateArr_v0 > 0 And DateArr_v0 <= 12 And DateArr_v1 > 12 And DateArr_v1 <= 31 And DateArr_v2 >= 1900 And DateArr_v2 <= 2199) Then
                        rodzaj = Str2DateEnum.mmddyyyy
                    Else
                        ' Fully ambiguous input such as "01/02/03" defaults to year-month-day,
                        ' giving 2001-02-03.
                        rodzaj = Str2DateEnum.yymmdd
                    End If
                Else
                    rodzaj = RodzajDaty
                End If
                Try

                    Select Case rodzaj
                        Case Str2DateEnum.yyyymmdd
                            AD = New Date(DateArr_v0, DateArr_v1, DateArr_v2)
                        Case Str2DateEnum.yymmdd
                            ' Two-digit year pivot: above 30 means the 1900s, otherwise the 2000s,
                            ' so 31 becomes 1931 and 30 becomes 2030.
                            DateArr_v0 = DateArr_v0 + If(DateArr_v0 > 30, 1900, 2000)
                            AD = New Date(DateArr_v0, DateArr_v1, DateArr_v2)
                        Case Str2DateEnum.ddmmyy
                            ' The same 30 pivot is applied to the year held in the last part.
                            DateArr_v2 = DateArr_v2 + If(DateArr_v2 > 30 And DateArr_v2 <= 99, 1900, 2000)
                            AD = New Date(DateArr_v2, DateArr_v1, DateArr_v0)
                        Case Str2DateEnum.ddmmyyyy
                            AD = New Date(DateArr_v2, DateArr_v1, DateArr_v0)
                        Case Str2DateEnum.mmddyy
                            DateArr_v2 = DateArr_v2 + If(DateArr_v2 > 30 And DateArr_v2 <= 99, 1900, 2000)
                            AD = New Date(DateArr_v2, DateArr_v0, DateArr_v1)
                        Case Str2DateEnum.mmddyyyy
                            AD = New Date(DateArr_v2, DateArr_v0, DateArr_v1)
                        Case Else
                    End Select
                Catch ex As Exception
                    ' Impossible dates such as 31/02/2023 make the Date constructor throw, and the
                    ' result becomes Date.MinValue.
                    AD = Nothing
                End Try
            End If
        End If
        Return AD
    End Function
#End Region

#Region "BAZA SQL"
    ''' <summary>
    ''' Opens MyConn if it is not already open, then runs "SET LANGUAGE ENGLISH". It returns True
    ''' only if the open succeeded or was not needed and sql_Exec also returns True.
    ''' </summary>
    Public Shared Function UstawSQL(ByRef MyConn As SqlConnection) As Boolean
        UstawSQL = True
        If MyConn.State <> ConnectionState.Open Then
            Try
                MyConn.Open()
            Catch ex As Exception
                ' Open errors are reported through blad rather than thrown, and the failure is
                ' recorded in the function's return value.
                blad("~Błąd otwarcia połączenia z bazą danych SQL", Nothing, Nothing, Nothing)
                UstawSQL = False
            End Try
        End If
        ' The current success flag is passed as sql_Exec's second argument, with a 15 timeout
        ' value.
        If Not sql_Exec(MyConn, UstawSQL, "SET LANGUAGE ENGLISH", "Błąd otwarcia połączenia z bazą danych SQL", Nothing, Nothing, 15) Then
            Try
                MyConn.Close()
                ' ClearAllPools empties every SqlClient pool in the process, not only the pool for
                ' this connection string.
                SqlConnection.ClearAllPools()
            Catch ex As Exception

            End Try
            Return False
        End If

    End Function

    ''' <summary>
    ''' Replaces MyConn.SqlConn with a new connection built from the fields of MyConn and writes it
    ''' back through ByRef. sBazaSQL overrides MyConn.SqlBaza as the database name, and RegProject
    ''' becomes the Application Name and part of the form caption.
    ''' </summary>
    Public Shared Function UstawSQL(ByRef MyConn As StructBazaSQL_NonCOM _
        , Optional ByVal RegProject As String = "" _
        , Optional ByRef OknoForm As Form = Nothing, Optional ByVal sBazaSQL As String = "") As Boolean
        UstawSQL = True

        ' Any earlier connection is closed and disposed first, with errors ignored, so repeated
        ' calls do not leave the old connection open.
        If Not MyConn.SqlConn Is Nothing Then
            Try
                If MyConn.SqlConn.State <> ConnectionState.Closed Then 'Int32 = 0
                    MyConn.SqlConn.Close()
                End If
            Catch ex As Exception

            End Try
            Try
                MyConn.SqlConn.Dispose()
            Catch ex As Exception

            End Try
        End If
        If Not OknoForm Is Nothing Then
            If Not String.IsNullOrEmpty(RegProject) Then
                ' The caption becomes, for example, "Proj - <GTNazwaPodmiotu>", but only when both
                ' a form and a project name are given.
                OknoForm.Text = RegProject & " - " & MyConn.GTNazwaPodmiotu
            End If
        End If
        ' WinAuth selects integrated Windows security instead of uid/pwd. "Connection Timeout=0"
        ' makes Open wait with no time limit.
        MyConn.SqlConn = New SqlConnection("server=" & MyConn.SqlSrv & ";" & _
                                   If(MyConn.WinAuth = True, "Integrated Security=SSPI", "uid=" & MyConn.SqlLogin & ";pwd=" & MyConn.SqlHaslo) & ";Connection Timeout=0;database=" & If(String.IsNullOrEmpty(sBazaSQL), MyConn.SqlBaza, sBazaSQL) &
                                   If(String.IsNullOrEmpty(RegProject.Trim), "", ";Application Name=" & RegProject.Replace(" ", "").Replace(";", "").Replace("""", "")) & ";")
        If MyConn.SqlConn.State <> ConnectionState.Open Then
            Try
                MyConn.SqlConn.Open()
            Catch ex As Exception
                blad("~Błąd otwarcia połączenia z wybraną bazą danych: " & MyConn.SqlBaza, Nothing, Nothing, Nothing)
                UstawSQL = False
            End Try
        End If
        ' As in the other overload, a failed language switch closes this connection and clears all
        ' pools before returning False.
        If Not sql_Exec(MyConn.SqlConn, UstawSQL, "SET LANGUAGE ENGLISH", "~Błąd otwarcia połączenia z wybraną bazą danych: " & MyConn.SqlBaza, Nothing, Nothing, 15) Then
            Try
                MyConn.SqlConn.Close()
                SqlConnection.ClearAllPools()
            Catch ex As Exception

            End Try
            Return False
        End If
    End Function

#End Region

#Region "E-Mail"

    Public Shared Function EmailAddresOnlyWhitoutDescription(EmailAddress As String) As String
        Dim DescriptionStr As String
        Dim EmailAddresStr As String
        Dim EmailAddresOnlyStr As String = ""
        Dim LTStrPos, GTStrPos As Integer

        Dim FoundSmth As Boolean = False
        ' "mailto:" is removed wherever it appears, not only at the start.
        EmailAddress = EmailAddress.Replace("mailto:", "")
        If EmailAddress.Contains("<") Or EmailAddress.Contains(">") Then
            ' Only the first "<" and the first ">" are used, so any later bracketed parts end up
            ' in the description text.
            LTStrPos = EmailAddress.IndexOf("<")
            GTStrPos = EmailAddress.IndexOf(">")
            If LTStrPos < GTStrPos Then
                EmailAddresStr = EmailAddress.Substring(LTStrPos + 1, GTStrPos - LTStrPos - 1).Replace(" ", "")
                DescriptionStr = EmailAddress.Remove(LTStrPos, GTStrPos - LTStrPos + 1).Replace(" ", "")
                If DescriptionStr.Contains("@") AndAlso Not EmailAddresStr.Contains("@") Then
                    EmailAddresOnlyStr = DescriptionStr
                    FoundSmth = True
                End If
                If FoundSmth = False AndAlso Not DescriptionStr.Contains("@") AndAlso EmailAddresStr.Contains("@") Then
                    EmailAddresOnlyStr = EmailAddresStr
                End If
            End If
        Else
            ' Without brackets the whole string is returned as long as it contains "@"; no further
            ' validation is done.
            If EmailAddress.Contains("@") Then
                EmailAddresOnlyStr = EmailAddress
            End If
        End If
        Return EmailAddresOnlyStr
    End Function
    ''' <summary>
    ''' Rewrites each element of the caller's array in place and returns that same array. An empty
    ''' array comes back unchanged.
    ''' </summary>
    Public Shared Function EmailAddresOnlyWhitoutDescription(EmailAddress() As String) As String()
        Dim NumEmails As Integer = EmailAddress.Length - 1
        For CE As Integer = 0 To NumEmails
            EmailAddress(CE) = EmailAddresOnlyWhitoutDescription(EmailAddress(CE))
        Next
        Return EmailAddress
    End Function

#End Region

#Region "E-Mail"
    ''' <summary>
    ''' Builds a MailMessage and sends it through SmtpClient with explicit credentials. It returns
    ''' "" on success, or Polish error text for a bad From address or any exception. The From
    ''' address keeps its display name, while display names in To, CC and BCC are dropped. Optional
    ''' HTML mode can embed img sources as linked resources.
    ''' </summary>
    Public Shared Function SendEmail(ByVal Email_From As String, _
                               ByVal Email_To As String, _
                               ByVal Email_Login As String, _
                               ByVal Email_Pass As String, _
                               ByVal Email_SMTP As String, _
                               ByVal Email_Subject As String, _
                                ByVal Email_Body As String, _
                               Optional ByVal Port As Integer = 587, _
                               Optional ByVal Attachments As List(Of String) = Nothing _
                               , Optional ByVal HTML As Boolean = Nothing, _
                                Optional ByVal SSL As Boolean = False, _
                                Optional ByVal Email_CC As String = "", _
                                Optional ByVal Email_BCC As String = "", _
                                Optional ByVal Email_ReadConfirmation As String = "", _
                               Optional ByVal Email_EmbeddedImagesHTML As Boolean = False, _
                               Optional ByVal Email_HighPriority As Boolean = False, _
                               Optional ByVal Email_Xmailer As String = "") As String

        SendEmail = ""
        Dim msg As New System.Net.Mail.MailMessage
        Dim MyClient As New SmtpClient
        Dim SenderFromName As String = ""

        Try
            If Email_From.Contains("<") And Email_From.Contains(">") Then
                Dim FoundSmth As Boolean = False
                Dim LTStrPos, GTStrPos As Integer
                Dim DescriptionStr As String
                Dim EmailAddresStr As String

                LTStrPos = Email_From.IndexOf("<")
                GTStrPos = Email_From.IndexOf(">")

                If LTStrPos < GTStrPos Then
                    EmailAddresStr = Email_From.Substring(LTStrPos + 1, GTStrPos - LTStrPos - 1)
                    DescriptionStr = Email_From.Remove(LTStrPos, GTStrPos - LTStrPos + 1)
                    If DescriptionStr.Contains("@") AndAlso Not EmailAddresStr.Contains("@") Then
                        Email_From = DescriptionStr.Replace(" ", "")
                        SenderFromName = EmailAddresStr.Trim
                        FoundSmth = True
                    End If
                    If FoundSmth = False AndAlso Not DescriptionStr.Contains("@") AndAlso EmailAddresStr.Contains("@") Then
                        Email_From = EmailAddresStr.Replace(" ", "")
                        SenderFromName = DescriptionStr.Trim
                        FoundSmth = True
                    End If
                End If
                ' Brackets where neither side, or both sides, contain exactly the address make the
                ' function return an error instead of sending.
                If FoundSmth = False Then
                    Return "Błedny adres Email wysyłki od kogo: " & Email_From
                End If
            End If
            Dim ListOfEmailAddress As String()
            Dim ListOfEmailAddressCC As String()
            Dim ListOfEmailAddressBCC As String()
            ListOfEmailAddress = EmailAddresOnlyWhitoutDescription(Email_To.Replace(";", ",").Replace(" ", "").Split(","))
            If String.IsNullOrEmpty(Email_CC) Then
                ListOfEmailAddressCC = Nothing
            Else
                ListOfEmailAddressCC = EmailAddresOnlyWhitoutDescription(Email_CC.Replace(";", ",").Replace(" ", "").Split(","))
            End If
            If String.IsNullOrEmpty(Email_BCC) Then
                ListOfEmailAddressBCC = Nothing
            Else
                ListOfEmailAddressBCC = EmailAddresOnlyWhitoutDescription(Email_BCC.Replace(";", ",").Replace(" ", "").Split(","))
            End If

            If Not Attachments Is Nothing Then
                For Each AttachmentPath As String In Attachments
                    ' Attachments are read from file paths; a missing file throws and is returned
                    ' as the send-error text.
                    msg.Attachments.Add(New Attachment(AttachmentPath))
                Next
            End If
            If SenderFromName.Length > 0 Then
                msg.From = New MailAddress(Email_From, SenderFromName)
            Else
                msg.From = New MailAddress(Email_From)
            End If
            ' Entries that end up empty or without "@" are skipped silently, so a bad recipient
            ' does not stop the send.
            For Each EmailAdres As String In ListOfEmailAddress
                If Not String.IsNullOrEmpty(EmailAdres) Then
                    If EmailAdres.Contains("@") Then
                        msg.To.Add(EmailAdres.Trim)
                    End If
                End If
            Next
            If Not ListOfEmailAddressCC Is Nothing Then
                For Each EmailAdresCC As String In ListOfEmailAddressCC
                    If Not String.IsNullOrEmpty(EmailAdresCC) Then
                        If EmailAdresCC.Contains("@") Then
                            msg.CC.Add(EmailAdresCC.Trim)
                        End If
                    End If
                Next
            End If

            If Not ListOfEmailAddressBCC Is Nothing Then
                For Each EmailAdresBCC As String In ListOfEmailAddressBCC
                    If Not String.IsNullOrEmpty(EmailAdresBCC) Then
                        If EmailAdresBCC.Contains("@") Then
                            msg.Bcc.Add(EmailAdresBCC.Trim)
                        End If
                    End If
                Next
            End If

            If Email_HighPriority Then
                msg.Priority = MailPriority.High
            End If

            msg.Subject = Email_Subject
            ' HTML has no explicit default, so an omitted argument means a plain-text body.
            msg.IsBodyHtml = HTML

            '//////////////////      IMAGE   /////////////////////////////////////////////            

            If HTML And Email_EmbeddedImagesHTML Then
                Dim LinkedResources As New List(Of System.Net.Mail.LinkedResource)
                ' Group 1 captures a src value that ends in a quote, e.g. src="logo.png" gives
                ' "\"logo.png\"". The Trim on the next lines removes the quotes.
                Dim RegexImg As MatchCollection = Regex.Matches(Email_Body, "<img[^>]*?src\s*=\s*([""']?[^'"">]+?['""])[^>]*?>", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.IgnorePatternWhitespace)
                Dim sURL As String
                Dim lrImagine As LinkedResource
                Dim Index As Integer = 1
                Dim alternate As AlternateView

                For Each ImgMatch As Match In RegexImg
                    Try
                        lrImagine = Nothing

                        If ImgMatch.Groups.Count > 1 Then
                            sURL = ImgMatch.Groups(1).Value
                            sURL = sURL.Trim(""""c, "'"c)

                            ' Sources starting with "http" are downloaded, and the server's
                            ' Content-Type header becomes the resource's type.
                            If sURL.Length > 4 AndAlso Left$(sURL, 4).ToLower = "http" Then
                                'Internet Image 
                                Using wrImagine As Net.WebClient = New Net.WebClient
                                    Dim bImage() As Byte
                                    bImage = wrImagine.DownloadData(sURL)
                                    Dim sContentType As String = wrImagine.ResponseHeaders("Content-Type")
                                    Dim msImagine As IO.MemoryStream


                                    msImagine = New IO.MemoryStream(bImage)
                                    lrImagine = New LinkedResource(msImagine, sContentType)
                                End Using
                            ElseIf System.IO.File.Exists(sURL) Then
                                'Local Client Image 
                                Dim extension As String = IO.Path.GetExtension(sURL)

                                If extension.Length > 0 Then
                                    extension = extension.Substring(1)
                                    ' Local files get content IDs numbered in order, such as
                                    ' "img1.png" or "img2.jpg", and their media type is "image/"
                                    ' plus the extension.
                                    lrImagine = New LinkedResource(sURL) With {.ContentId = String.Format("img{0}.{1}", Index, extension), .TransferEncoding = System.Net.Mime.TransferEncoding.Base64}

                                    lrImagine.ContentType.MediaType = String.Format("image/{0}", extension)
                                    lrImagine.ContentType.Name = lrImagine.ContentId
                                    '.ContentType This property will identify the type of an attachment allowing the relevant "actions" to be taken on it according to the way a piece of software and it's User wants.
                                    'MEDIA TYPE 	EXTENSION
                                    'image/gif	Graphics Interchange Format
                                    'image/jpeg	.jpe JPE, .jpeg JPEG, .jpg JPG
                                    'image/pipeg	.jfif Joint Photographic Experts Group (JFIF)
                                    'image/pjpeg	.jfif Progressive JPEG (PJPEG)
                                    'image/png	Portable Network Graphics
                                    'image/tiff	.tif TIFF, .tiff TIFF
                                    'image/vnd.djvu	.djv DjVu, .djvu DjVu
                                    'image/x-jb2	.jb2 JBIG Type 2, .jb2image
                                    'image/x-xbitmap	.xbm  XBM (X Bitmap)
                                End If
                            End If


                            If lrImagine IsNot Nothing Then
                                LinkedResources.Add(lrImagine)
                                sURL = String.Format("'cid:{0}'", lrImagine.ContentId)
                                ' Every occurrence of the original quoted src text in the body is
                                ' replaced by 'cid:<id>', so the HTML points at the linked
                                ' resource.
                                Email_Body = Email_Body.Replace(ImgMatch.Groups(1).Value, sURL)
                                ' Index only advances when a resource was created, so numbering
                                ' stays consecutive across skipped images.
                                Index = Index + 1
                            End If
                        End If


                    Catch ex2 As Exception
                    End Try

                Next

                ' In this branch the body exists only in the HTML alternate view together with its
                ' linked images; msg.Body is left unset.
                alternate = AlternateView.CreateAlternateViewFromString(Email_Body, Nothing, System.Net.Mime.MediaTypeNames.Text.Html)

                For Each img In LinkedResources
                    alternate.LinkedResources.Add(img)
                Next

                msg.AlternateViews.Add(alternate)
            Else
                msg.Body = Email_Body
            End If

            If Not String.IsNullOrEmpty(Email_ReadConfirmation.Trim) Then
                ' Asks the recipient's mail client to send a read receipt to the given address.
                msg.Headers.Add("Disposition-Notification-To", Email_ReadConfirmation.Trim)
            End If

            If Not String.IsNullOrEmpty(Email_Xmailer.Trim) Then
                msg.Headers.Add("X-Mailer", Email_Xmailer.Trim)
            End If

            MyClient.Host = Email_SMTP
            MyClient.Port = Port
            MyClient.UseDefaultCredentials = False
            MyClient.Credentials = New System.Net.NetworkCredential(Email_Login, Email_Pass)
            ' SSL switches on SmtpClient's encrypted session on the chosen port, which defaults to
            ' 587.
            MyClient.EnableSsl = SSL
            MyClient.Send(msg)
        Catch ex As Exception
            Return "Błąd wysłania Emaila. Opis błędu: " & ex.Message
        Finally
            ' Finally also runs after the early return for a bad From address, so the message, its
            ' attachments and the client are always disposed.
            msg.Dispose()
            MyClient.Dispose()
        End Try
    End Function
#End Region

#Region "PodepnijSqlInsert"
    Public Shared Function SetInsertGT_pd_Sesja(ByVal UserId As Integer, ByVal ApplicationId As pdSesjaApplicationId, ByVal SqlConn As SqlConnection) As Boolean
        Dim DataTable As New DataTable
        Dim QueryPodepnijSqlInsert As String
        Dim SqlParameters(4) As SqlParameter
        If SqlConn.State <> ConnectionState.Open Then
            Try
                SqlConn.Open()
            Catch ex As Exception
                blad("Błąd otwarcia połączenia SQL", ex, Nothing, Nothing)
                Return False
            End Try
        End If
        ' OrElse skips the row count when the select fails. Exactly one pd_Blokada row with
        ' bl_id=1 is required, otherwise nothing is written and the result is False.
        If Not sql_Select(SqlConn, True, DataTable, "SELECT bl_BlokadaSubiekt, bl_BlokadaRew FROM dbo.pd_Blokada WHERE bl_id=1", "Błąd odczytu informacji o blokadzie Subiekt/Rewizor", Nothing, 1500, Nothing) OrElse Not DataTable.Rows.Count = 1 Then Return False

        QueryPodepnijSqlInsert = "DECLARE @uid		AS INT" & NewLine(1)
        QueryPodepnijSqlInsert &= "DECLARE @hid		AS TNazwa" & NewLine(1)
        QueryPodepnijSqlInsert &= "DECLARE @apid		AS INT" & NewLine(1)
        QueryPodepnijSqlInsert &= "DECLARE @dataRew 	AS datetime" & NewLine(1)
        QueryPodepnijSqlInsert &= "DECLARE @dataSub 	AS datetime" & NewLine(1)
        QueryPodepnijSqlInsert &= "SET @uid =		@P1" & NewLine(1)
        QueryPodepnijSqlInsert &= "SET @hid =		@P2" & NewLine(1)
        QueryPodepnijSqlInsert &= "SET @apid =		@P3" & NewLine(1)
        QueryPodepnijSqlInsert &= "SET @dataRew =	@P4" & NewLine(1)
        QueryPodepnijSqlInsert &= "SET @dataSub =	@P5" & NewLine(1)
        ' This connection's earlier pd_Sesja and dok_MagDysp rows are removed first, so the spid
        ' is not left with rows from a previous use of the connection.
        QueryPodepnijSqlInsert &= "DELETE FROM dbo.pd_Sesja WHERE ss_spid = @@SPID" & NewLine(1)
        QueryPodepnijSqlInsert &= "DELETE FROM dbo.dok_MagDysp WHERE md_spid = @@SPID" & NewLine(1)
        QueryPodepnijSqlInsert &= "UPDATE dbo.pd_Sesja SET ss_uid = @uid, ss_hid = @hid, ss_apid = @apid, ss_data = getdate(), ss_ignore = 0 , ss_data_zamkniecia = @dataSub, ss_data_blokady_rach = @dataRew WHERE ss_spid = @@spid" & NewLine(1)
        ' @@ROWCOUNT from the UPDATE decides whether the INSERT runs, so the spid ends up with
        ' exactly one session row.
        QueryPodepnijSqlInsert &= "IF @@ROWCOUNT<=0" & NewLine(1)
        QueryPodepnijSqlInsert &= "BEGIN" & NewLine(1)
        QueryPodepnijSqlInsert &= "	INSERT INTO pd_Sesja (ss_spid, ss_uid, ss_hid, ss_apid, ss_data_zamkniecia, ss_data_blokady_rach) VALUES (@@spid, @uid, @hid, @apid, @dataSub, @dataRew)" & NewLine(1)
        QueryPodepnijSqlInsert &= "END" & NewLine(1)
        SqlParameters(0) = New SqlParameter("@P1", UserId) With {.SqlDbType = SqlDbType.Int}
        ' The machine name fills @hid, which the batch declares with the database type TNazwa.
        SqlParameters(1) = New SqlParameter("@P2", Environment.MachineName) With {.SqlDbType = SqlDbType.VarChar}
        SqlParameters(2) = New SqlParameter("@P3", ApplicationId) With {.SqlDbType = SqlDbType.Int}
        SqlParameters(3) = New SqlParameter("@P4", DataTable.Rows(0)("bl_BlokadaSubiekt")) With {.SqlDbType = SqlDbType.DateTime}
        SqlParameters(4) = New SqlParameter("@P5", DataTable.Rows(0)("bl_BlokadaRew")) With {.SqlDbType = SqlDbType.DateTime}
        Return sql_Exec(SqlConn, True, QueryPodepnijSqlInsert, "Błąd ustawienia sesji połączenia z Insert GT", Nothing, SqlParameters, 1500)
    End Function

#End Region

#Region "Konfiguracja"
    ''' <summary>
    ''' Treats text that is empty or only spaces as missing. It shows blad_opis through TipShowUni
    ''' with 1.5D, moves focus to the box and returns False; otherwise it returns True.
    ''' </summary>
    Public Shared Function konfig_check(ByVal obj As TextBox, ByVal tooltp As ToolTip, Optional ByVal blad_opis As String = "Parametr musi być wpisany") As Boolean
        konfig_check = True
        If String.IsNullOrEmpty(obj.Text.Trim) Then
            TipShowUni(obj, tooltp, blad_opis, True, 1.5D)
            obj.Focus()
            Return False
        End If
    End Function
    Public Shared Function konfig_check(ByVal obj As ComboBox, ByVal tooltp As ToolTip, Optional ByVal blad_opis As String = "Parametr musi być wybrany") As Boolean
        konfig_check = True
        ' SelectedIndex -1 means nothing is chosen, whether the list is empty or the user has made
        ' no choice.
        If obj.SelectedIndex = -1 Then
            TipShowUni(obj, tooltp, blad_opis, True, 1.5D)
            obj.Focus()
            Return False
        End If
    End Function

#End Region

#Region "KonfigBoxy"
    ''' <summary>
    ''' Wraps CmbBox in ComboBoxData and adds each name/ID pair in list order before selecting
    ''' DomyslnyId. An empty list just selects the default ID in an empty wrapper.
    ''' </summary>
    Friend Shared Function WypelnijComboBoxPoleWlasne(ByRef CmbBox As ComboBox, ByVal ListPoleWlasne As List(Of PolaWlasne), Optional ByVal DomyslnyId As Integer = -1999999999) As ComboBoxData
        Dim CmbBoxData = New ComboBoxData(CmbBox)
        Dim NumPola As Integer = ListPoleWlasne.Count - 1
        For Licznik As Integer = 0 To NumPola
            CmbBoxData.Add(ListPoleWlasne(Licznik).NazwaPola, ListPoleWlasne(Licznik).IDPola)
        Next
        CmbBoxData.SetSelectedID(DomyslnyId)
        Return CmbBoxData
    End Function
#End Region

#Region "Print"
    ''' <summary>
    ''' The declaration has no return type, so the Boolean result comes back as Object. Failures are
    ''' reported through blad and yield False.
    ''' </summary>
    Friend Shared Function PrintStringMaxWidth(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal StringToPring As String, ByVal PBrush As System.Drawing.Brush, ByVal FontToPrint As System.Drawing.Font, ByVal PosX As Integer, ByVal PosY As Integer, ByVal MaxWidth As Integer, ByVal ShrinkFont As Boolean, ByVal CenterString As Boolean)
        Try
            Dim ShrinkedFontToPring As Font = FontToPrint
            If ShrinkFont Then
                ' Each pass lowers the font size by 0.25 units until the measured width fits. Text
                ' too wide for any positive size makes the Font constructor throw, which leads to
                ' the False return.
                While ev.Graphics.MeasureString(StringToPring, ShrinkedFontToPring).Width > MaxWidth
                    Dim PrevFont As Font = ShrinkedFontToPring
                    ShrinkedFontToPring = New Font(FontToPrint.FontFamily, CSng(ShrinkedFontToPring.Size - 0.25F), FontToPrint.Style, FontToPrint.Unit, FontToPrint.GdiCharSet)
                    ' Intermediate fonts are disposed, but the caller's FontToPrint never is.
                    If PrevFont IsNot FontToPrint Then PrevFont.Dispose()
                End While
            End If
            ' The centering offset is half the unused width: MaxWidth 400 and text width 300 give
            ' PosX + 50. Wider text that is not shrunk gets a negative offset and moves left.
            ev.Graphics.DrawString(StringToPring, ShrinkedFontToPring, PBrush, PosX + If(CenterString, ((MaxWidth - ev.Graphics.MeasureString(StringToPring, ShrinkedFontToPring).Width) / 2), 0), PosY, New StringFormat)
            If ShrinkedFontToPring IsNot FontToPrint Then ShrinkedFontToPring.Dispose()
            Return True
        Catch ex As Exception
            blad("Błąd drukowania", ex, Nothing, Nothing)
            Return False
        End Try
    End Function

#End Region


End Class
