Imports System.Data.SqlClient
Imports System.Windows.Forms.Design

Public Class RALSAZADemoInfo

    ''' <summary>
    ''' Result returned by DemoInfoMsgBox. OK sets 0. A successful license load from the network or
    ''' from a file sets 1. An accepted extension code sets 2, and it does so even when writing the
    ''' configuration failed.
    ''' </summary>
    Dim LWynik As Integer = 0   ' 0 - NIERB(NUTE, 1 - Nowa licencja, 2 - przedluzenie licencji
    ''' <summary>
    ''' Connection supplied by the caller. It is passed to both license loaders, to SprawdzNip and
    ''' to the configuration writer, and this class never opens or disposes it.
    ''' </summary>
    Dim LMsSql As SqlConnection = Nothing
    ''' <summary>
    ''' Set by DemoInfoMsgBox. An extension code is accepted only when its embedded program id
    ''' equals this value, and this value also keys the configuration record that gets written.
    ''' </summary>
    Dim LProgramId As Integer = 0
    ''' <summary>
    ''' Passed unchanged to Wspolne_RALSAZA.SprawdzNip when the BR field of an extension code is
    ''' checked.
    ''' </summary>
    Dim LLicencjaBR As Boolean = False

    Private Sub Form1_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Wspolne_RALSAZA.MeTopMost(Me)
    End Sub

    Private Sub bt_OK_Click(sender As System.Object, e As System.EventArgs) Handles bt_OK.Click
        LWynik = 0
        Me.Close()
    End Sub

    Private Sub bt_SerialNet_Click(sender As System.Object, e As System.EventArgs) Handles bt_SerialNet.Click
        ' Only the program id is given to RALSAZALicense. The dialog closes with result 1 only if
        ' loading succeeds; otherwise it stays open so another option can be tried.
        Dim X As New RALSAZALicense(LProgramId, 0, Nothing, Nothing, -1, False, Nothing)
        If X.WczytajInternetLicenseDB(LMsSql, True) Then
            LWynik = 1
            Me.Close()
        End If
    End Sub

    Private Sub bt_SerialFile_Click(sender As System.Object, e As System.EventArgs) Handles bt_SerialFile.Click
        Dim X As New RALSAZALicense(LProgramId, 0, Nothing, Nothing, -1, False, Nothing)
        ' Works like the network button, but the license is chosen and loaded through
        ' WybierzWczytajLicenseDB.
        If X.WybierzWczytajLicenseDB(LMsSql) Then
            LWynik = 1
            Me.Close()
        End If
    End Sub

    Private Sub bt_PrzedluzenieDEMO_Click(sender As System.Object, e As System.EventArgs) Handles bt_PrzedluzenieDEMO.Click

        Dim CodePrzedluz As String
        Dim CheckSumB As Integer = 0
        Dim DaneTab() As String
        Dim SDPrzedluz, BRPrzedluz, ProgramIdPrzedluz As String
        Dim ProgramId As Integer = 0
        Dim DataPrzedluz As Date = #1/1/1980#
        Dim DataAktualna As Date = #1/1/1980#
        Dim BladPrzedluzenia As Boolean = False

        Try
            CodePrzedluz = InputBox("Podaj otrzymany kod przedłużenia licencji: ", "Przedłużenie wersji DEMO")
            ' Separators, line breaks and '>' are removed so that a code pasted with formatting
            ' still parses. A cancelled InputBox gives an empty string, which ends the method
            ' without any message.
            CodePrzedluz = CodePrzedluz.Replace(vbLf, "").Replace(vbCr, "").Replace(" ", "").Replace("-", "").Replace(">", "").Trim()
            If CodePrzedluz.Length > 10 Then

                Try
                    ' The last two characters are read as a hex checksum byte, e.g. "3F" gives 63.
                    ' Invalid hex is swallowed and CheckSumB stays 0.
                    CheckSumB = Convert.ToByte(Strings.Right(CodePrzedluz, 2), 16)
                Catch ex As Exception
                End Try
                CodePrzedluz = CodePrzedluz.Substring(0, CodePrzedluz.Length - 2)

                If CheckSumB >= 0 AndAlso CheckSumB < &H101 Then
                    CodePrzedluz = Wspolne_RALSAZA.Hex2Str(CodePrzedluz)
                    ' The decoded text must be non-blank and shorter than 255 characters;
                    ' otherwise the method ends without the failure message.
                    If CodePrzedluz.Trim.Length > 0 AndAlso CodePrzedluz.Length < &HFF Then
                        DaneTab = Wspolne_RALSAZA.PassDeCode(CodePrzedluz).Split(Chr(253))
                        ' Fields are separated by Chr(253). There must be exactly four, field 0
                        ' must be the literal "TrD", and the rest are the date, the program id and
                        ' the BR value.
                        If DaneTab.Length = 4 AndAlso DaneTab(0) = "TrD" Then
                            SDPrzedluz = DaneTab(1)
                            ProgramIdPrzedluz = DaneTab(2)
                            BRPrzedluz = DaneTab(3)

                            ' Only a 10-character parseable date is kept. Anything else becomes 1
                            ' Jan 1980, which the today-or-later test below rejects.
                            If Not (SDPrzedluz.Length = 10 AndAlso IsDate(SDPrzedluz) AndAlso Date.TryParse(SDPrzedluz, DataPrzedluz)) Then
                                DataPrzedluz = #1/1/1980#
                            End If
                            ' A non-numeric id becomes 0, which then matches LProgramId only if
                            ' that is also 0.
                            If Not (ProgramIdPrzedluz.Length > 0 AndAlso IsNumeric(ProgramIdPrzedluz) AndAlso Int32.TryParse(ProgramIdPrzedluz, ProgramId)) Then
                                ProgramId = 0
                            End If

                            ' The checksum is recomputed over the three payload fields joined by
                            ' Chr(253), without the "TrD" field. AndAlso stops at the first
                            ' failure, so SprawdzNip runs only after the checksum matches. The
                            ' date is compared with today at midnight, so an expiry equal to today
                            ' passes.
                            If CheckSum(SDPrzedluz & CStr(Chr(253)) & ProgramIdPrzedluz & CStr(Chr(253)) & BRPrzedluz) = CheckSumB AndAlso
                                    Wspolne_RALSAZA.SprawdzNip(LMsSql, BRPrzedluz.Replace(" ", "").Replace("-", "").Replace("PL", ""), LLicencjaBR, Nothing) AndAlso
                                    (LProgramId = ProgramId) AndAlso
                                    Not (Date.Compare(DataPrzedluz, New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)) < 0) Then
                                ' VStr7 receives two PassCode-encoded Dt2StrPolska dates joined by
                                ' Chr(253): the new expiry date first, then the current date.
                                SDPrzedluz = Wspolne_RALSAZA.PassCode(Wspolne_RALSAZA.dt2str(DataPrzedluz, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska)) & CStr(Chr(253)) & Wspolne_RALSAZA.PassCode(Wspolne_RALSAZA.dt2str(Date.Now, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska))

                                Dim Konfig As New Konfiguracja_RALSAZA(LMsSql, 6, LProgramId, Nothing) With {
                                    .VStr7 = SDPrzedluz
                                }

                                ' A False from WriteConfig marks the attempt failed. The failure
                                ' message then appears after the dialog has already been closed
                                ' with result 2.
                                BladPrzedluzenia = Not Konfig.WriteConfig(Nothing, Nothing)

                                If Not BladPrzedluzenia Then
                                    Wspolne_RALSAZA.info("Wersja DEMO Przedłużona. Proszę uruchomić program ponownie.")
                                End If
                                LWynik = 2
                                Me.Close()
                            Else
                                BladPrzedluzenia = True
                            End If

                        Else
                            BladPrzedluzenia = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception details are reported here, and the flag is cleared so the generic
            ' failure message is not shown as well.
            Wspolne_RALSAZA.blad("Błąd przedłużania wersji DEMO.", ex, Nothing, Nothing)
            BladPrzedluzenia = False
        End Try

        If BladPrzedluzenia Then
            Wspolne_RALSAZA.blad("Nie udało się przedłużyć wersji DEMO", Nothing, Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Builds a fresh dialog, shows the requested buttons, renders InfoTxt and sizes the form to
    ''' it, then shows it modally and returns LWynik. InfoTxt markup: &lt;cr&gt; is a line break,
    ''' &lt;b&gt;/&lt;i&gt; are bold and italic, &lt;c&gt;/&lt;l&gt;/&lt;r&gt; set alignment,
    ''' &lt;d&gt; resets the paragraph, and \&gt; becomes &gt;.
    ''' </summary>
    Public Shared Function DemoInfoMsgBox(SqlCon As SqlConnection, ProgramId As Integer, Optional InfoTxt As String = "", Optional BtPrzedluzDEMO As Boolean = False, Optional BtPobierzLicencje As Boolean = False, Optional LicencjaBR As Boolean = False, Optional OpcjaPobierzLicencjeMenu As Boolean = False) As Integer
        Dim LicForm As New RALSAZADemoInfo
        Dim InfoTxtBold As String = ""
        Dim LineBold As Boolean = False

        LicForm.InitializeComponent()

        LicForm.LProgramId = ProgramId
        LicForm.LMsSql = SqlCon

        LicForm.bt_PrzedluzenieDEMO.Visible = BtPrzedluzDEMO
        ' Both license buttons need a connection, so without one they keep their designer
        ' visibility.
        If BtPobierzLicencje AndAlso SqlCon IsNot Nothing Then
            LicForm.bt_SerialNet.Visible = BtPobierzLicencje
            LicForm.bt_SerialFile.Visible = BtPobierzLicencje
        End If

        LicForm.LLicencjaBR = LicencjaBR

        InfoTxt = InfoTxt.Replace("<cr>", Environment.NewLine)

        ' sprawdzanie czy jest wyswietlanie pogrubione
        LineBold = If(InfoTxt.Contains("<b>"), True, False)

        ' The formatted path is taken when any of <b>, <i>, <c>, <l>, <r> or <d> is present.
        ' InfoTxtBold keeps the tagged text, while InfoTxt gets a stripped copy that serves as the
        ' plain fallback.
        If Not (Not InfoTxt.Contains("<b>") AndAlso Not InfoTxt.Contains("<i>") AndAlso Not InfoTxt.Contains("<c>") AndAlso Not InfoTxt.Contains("<l>") AndAlso Not InfoTxt.Contains("<r>")) OrElse InfoTxt.Contains("<d>") Then
            InfoTxtBold = InfoTxt

            InfoTxt = InfoTxt.Replace("<b>", "").Replace("</b>", "").Replace("<i>", "").Replace("</i>", "").Replace("<c>", "").Replace("<d>", "").Replace("<l>", "").Replace("<r>", "")
        End If

        InfoTxt = InfoTxt.Replace("\>", ">")
        InfoTxt = InfoTxt.Replace("\>", ">")

        ' ### nowe
        If InfoTxtBold.Length > 0 Then
            ' non-ASCII letters go through the RTF as \uN? (Mono's RTF writer garbles them)
            LicForm.tx_info.Text = System.Text.RegularExpressions.Regex.Replace(InfoTxtBold, "[^\x00-\x7F]", Function(m) "<u" & AscW(m.Value) & ">")
            Application.DoEvents()

            InfoTxtBold = System.Text.RegularExpressions.Regex.Replace(LicForm.tx_info.Rtf, "<u(-?\d+)>", "\u$1?").Replace("<b>", "\b ").Replace("</b>", "\b0 ").Replace("<i>", "\i ").Replace("</i>", "\i0 ").Replace("<c>", "\qc ").Replace("</c>", "\pard ").Replace("<l>", "\ql ").Replace("<d>", "\pard ").Replace("<r>", "\qr")
            Try
                ' If the rebuilt RTF is rejected, the stripped plain text is shown instead.
                LicForm.tx_info.Rtf = InfoTxtBold
            Catch ex As Exception
                LicForm.tx_info.Text = InfoTxt
            End Try
        Else
            LicForm.tx_info.Text = InfoTxt
        End If
        ' ### nowe zakonczone

        SetDialogSizes(LicForm, LicForm.tx_info.Text, "Informacja o wersji DEMO", LineBold)

        LicForm.TopMost = True
        ' The menu variant places three buttons of equal width in a row, 100 px apart and centred.
        ' For a 600 px form and 100 px buttons: (600−300−200)/2 = 50, then 250 and 450. OK also
        ' becomes a cancel button.
        If OpcjaPobierzLicencjeMenu Then
            Dim Pos As Point
            Pos = LicForm.bt_SerialFile.Location
            LicForm.bt_SerialFile.Location = New Point(CInt((LicForm.Width - 3 * LicForm.bt_SerialFile.Width - 200) / 2), Pos.Y)
            LicForm.bt_SerialNet.Location = New Point(LicForm.bt_SerialFile.Location.X + LicForm.bt_SerialFile.Width + 100, Pos.Y)
            LicForm.bt_OK.Location = New Point(LicForm.bt_SerialNet.Location.X + LicForm.bt_SerialFile.Width + 100, Pos.Y)
            LicForm.bt_OK.Size = LicForm.bt_SerialFile.Size

            LicForm.bt_OK.Text = "&Anuluj"
        End If

        Application.DoEvents()
        LicForm.TopMost = False
        LicForm.ShowDialog()

        ' The result is read after the modal loop returns, and the form is then disposed, so each
        ' call starts with a new instance.
        DemoInfoMsgBox = LicForm.LWynik

        LicForm.Close()
        LicForm.Dispose()

    End Function

    ''' <summary>
    ''' Width is the widest line ×1.1 (×1.2 again when bold), plus 15, but at least the caption
    ''' width, plus the form border (form width minus text box width). Height is the full-text
    ''' height plus the border. Neither goes below the designer size, and MaximumSize caps them at
    ''' 70%/90% of the working area. For example, 300 px bold gives 330 → 396 → 411.
    ''' </summary>
    Private Shared Sub SetDialogSizes(LicForm As RALSAZADemoInfo, text As String, caption As String, textWithBold As Boolean)

        Dim Defaultfont As Font = LicForm.tx_info.Font
        Dim maxX As Integer = 0
        Dim minX As Integer = LicForm.Width
        Dim minY As Integer = LicForm.Height

        Dim fX As Integer
        Dim fY As Integer
        Dim Rows() As String = GetStringRows(text)

        ' Empty text returns before anything changes, so the form keeps its designer size and
        ' position.
        If Rows Is Nothing OrElse Rows.Length = 0 Then Return
        LicForm.MaximumSize = New Size(Convert.ToInt32(SystemInformation.WorkingArea.Width * 0.7), Convert.ToInt32(SystemInformation.WorkingArea.Height * 0.9))

        Dim textHeight As Double = TextRenderer.MeasureText(text, Defaultfont).Height * If(textWithBold, 1.2, 1.0)

        For Each rs As String In Rows
            If TextRenderer.MeasureText(rs, Defaultfont).Width * 1.1 > maxX Then maxX = CInt(TextRenderer.MeasureText(rs, Defaultfont).Width * 1.1)
        Next
        maxX = CInt(maxX * If(textWithBold, 1.2, 1.0))

        Dim CaptionTextX As Integer = TextRenderer.MeasureText(caption, SystemFonts.CaptionFont).Width

        Dim xX As Integer = Math.Max(maxX + 15, CaptionTextX)

        fX = CInt(xX + (LicForm.Width - LicForm.tx_info.Width))
        fY = CInt(textHeight + (LicForm.Height - LicForm.tx_info.Height))

        If fX < minX Then fX = minX
        If fY < minY Then fY = minY

        LicForm.Size = New Size(fX, fY)
        LicForm.tx_info.Size = New Size(LicForm.tx_info.Width, CInt(textHeight))

        ' Uses the screen under the mouse pointer, so on multiple monitors the dialog centres
        ' where the user is.
        Dim Ekran As Screen = Screen.FromPoint(Cursor.Position)

        LicForm.StartPosition = FormStartPosition.Manual

        LicForm.Left = CInt(Ekran.Bounds.Left + Ekran.Bounds.Width / 2 - LicForm.Width / 2)
        LicForm.Top = CInt(Ekran.Bounds.Top + Ekran.Bounds.Height / 2 - LicForm.Height / 2)

    End Sub

    Private Shared Function GetStringRows(message As String) As String()

        If String.IsNullOrEmpty(message) Then Return Nothing
        ' Splits only on LF, so each row keeps the trailing CR from Environment.NewLine, and that
        ' CR is included in the width measurement.
        Dim rows As String() = message.Split(New [Char]() {ControlChars.Lf}, StringSplitOptions.None)
        Return rows

    End Function

    ''' <summary>
    ''' Returns the sum of the UTF-8 bytes modulo 256, e.g. "AB" gives 65+66 = 131. Non-ASCII
    ''' characters add more than one byte each.
    ''' </summary>
    Public Shared Function CheckSum(InpString As String) As Byte
        Dim Bajty() As Byte = System.Text.Encoding.UTF8.GetBytes(InpString)
        Dim Suma As Integer = 0
        For Each Bajt As Byte In Bajty
            Suma += Bajt
            Suma = Suma Mod 256
        Next
        Return CByte(Suma)
    End Function

End Class
