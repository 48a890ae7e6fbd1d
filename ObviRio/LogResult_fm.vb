' Shows a log window whose rich text box collects messages from a long-running operation,
' optionally with inline markup for bold, italic and colour. DodajTekstRTF splits the markup into
' styled runs and hands each one to DodajTxtRtf, while DodajTekst appends raw text. Both then
' scroll to the end, repaint, optionally raise the window, and pump messages with
' Application.DoEvents so that repaints and button clicks are handled while the caller holds the
' UI thread. The abort button only sets the public Przerwij flag, and PokazPrzyciski swaps it for
' the close button once the work is done.
Imports System.Drawing
Imports System.Runtime.InteropServices

Friend Class LogResult_fm
    ''' <summary>
    ''' Set True by the abort button and never cleared in this class. It is public so the running
    ''' operation can check it.
    ''' </summary>
    Public Przerwij As Boolean = False
    ''' <summary>
    ''' Becomes True only at the end of the Shown handler, so a caller can tell that the window is
    ''' already on screen.
    ''' </summary>
    Public InitOK As Boolean = False
    Private Const WM_VSCROLL As Integer = &H115
    Private Const SB_BOTTOM As Integer = 7

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer

    End Function

    Private Sub bt_zamknij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_zamknij.Click
        Me.Close()
    End Sub

    Private Sub bt_przerwij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_przerwij.Click
        Przerwij = True
    End Sub

    ''' <summary>
    ''' Asks the box to scroll its vertical bar to the end through user32. On Unix (Mono) user32.dll
    ''' does not exist, so no explicit scroll happens there.
    ''' </summary>
    Public Shared Sub ScrollToBottom(ByVal tb As RichTextBox)
        If Environment.OSVersion.Platform <> PlatformID.Unix Then
            SendMessage(tb.Handle, WM_VSCROLL, CType(SB_BOTTOM, IntPtr), IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' TopMost is raised only briefly, to lift the window above others, and then reset so the
    ''' window does not stay on top.
    ''' </summary>
    Public Sub BringLogToFront()
        Me.TopMost = True
        Me.BringToFront()
        Me.Refresh()
        Me.TopMost = False
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Appends one run and styles exactly that run. The text length before and after AppendText
    ''' bounds the new characters, which are selected and given the colour and a font in the current
    ''' family and size.
    ''' </summary>
    Private Sub DodajTxtRtf(ByVal sTekst As String, ByVal bBold As Boolean, ByVal bItalic As Boolean, ByVal txColor As Color)
        Dim tpsRegular As FontStyle = FontStyle.Regular
        Dim ods, domy As Integer

        ' FontStyle is a flag enum with Regular = 0, Bold = 1 and Italic = 2, so adding acts like
        ' Or here; bold plus italic gives 3.
        If bBold = True Then
            tpsRegular = tpsRegular + FontStyle.Bold
        End If
        If bItalic = True Then
            tpsRegular = tpsRegular + FontStyle.Italic
        End If

        ods = tx_Opis.TextLength
        tx_Opis.AppendText(sTekst)
        domy = tx_Opis.TextLength

        tx_Opis.Select(ods, domy - ods)
        tx_Opis.SelectionColor = txColor
        tx_Opis.SelectionFont = New Font(tx_Opis.SelectionFont.FontFamily, tx_Opis.SelectionFont.Size, tpsRegular)
        tx_Opis.SelectionLength = 0
    End Sub
    ''' <summary>
    ''' Parses case-insensitive tags: &lt;B&gt; &lt;/B&gt; and &lt;I&gt; &lt;/I&gt; toggle bold and
    ''' italic, and &lt;RED&gt;/&lt;R&gt;, &lt;GREEN&gt;/&lt;G&gt;, &lt;BLUE&gt; and
    ''' &lt;YELLOW&gt;/&lt;Y&gt; set a colour until a closing colour tag restores the system text
    ''' colour. div marks where the pending run starts. Each recognized tag flushes div..idx with
    ''' the current style and then moves idx onto the tag's '&gt;'. Unknown tags stay in the text as
    ''' ordinary characters.
    ''' </summary>
    Public Sub DodajTekstRTF(ByVal Opis As String, ByVal ToFront As Boolean)
        Dim idx As Integer = 0
        Dim dl As Integer
        Dim div As Integer = 0
        Dim z As Integer
        Dim mainTxColor As Color

        Dim bold As Boolean = False
        Dim itakic As Boolean = False

        ' This replacement runs before parsing, so <cr> never reaches the tag switch.
        Opis = Opis.Replace("<cr>", Environment.NewLine)
        dl = Opis.Length

        While idx < dl
            ' A '<' in the last position cannot open a tag, and z > 0 requires a later '>'.
            ' Otherwise the '<' is kept as text.
            If Opis.Substring(idx, 1) = "<" AndAlso Opis.Length > idx + 1 Then
                z = Opis.IndexOf(">", idx + 1)
                If z > 0 Then
                    ' Example "a<b>bc</b>": at idx 1, "<B>" flushes "a" unstyled, and idx becomes
                    ' 3 and div 4. At idx 6, "</B>" flushes "bc" in bold, and idx becomes 9 and
                    ' div 10.
                    Select Case Opis.Substring(idx, z - idx + 1).ToUpper()
                        Case "<B>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + 2
                            div = idx + 1
                            bold = True
                        Case "</B>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + 3
                            div = idx + 1
                            bold = False
                        Case "<I>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + 2
                            div = idx + 1
                            itakic = True
                        Case "</I>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + 3
                            div = idx + 1
                            itakic = False

                        Case "<RED>", "<R>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            ' Equivalent to idx = z, which puts idx on the closing '>' whatever
                            ' the tag's length.
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Color.Red

                        Case "</RED>", "</R>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Drawing.Color.FromArgb(SystemColors.ControlText.ToArgb)

                        Case "<GREEN>", "<G>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Color.Green

                        Case "</GREEN>", "</G>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Drawing.Color.FromArgb(SystemColors.ControlText.ToArgb)

                        Case "<BLUE>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Color.Blue

                        Case "</BLUE>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Drawing.Color.FromArgb(SystemColors.ControlText.ToArgb)

                        Case "<YELLOW>", "<Y>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Color.Yellow

                        Case "</YELLOW>", "</Y>"
                            If idx - div > 0 Then
                                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
                            End If
                            idx = idx + (z - idx)
                            div = idx + 1
                            mainTxColor = Drawing.Color.FromArgb(SystemColors.ControlText.ToArgb)
                    End Select
                End If
            End If
            ' This step moves past the current character or past a tag's '>'. At the end the rest
            ' from div is flushed; in the example that is Substring(10, 0), an empty append.
            idx = idx + 1
            If idx >= dl Then
                DodajTxtRtf(Opis.Substring(div, idx - div), bold, itakic, mainTxColor)
            End If

        End While
        ' With ToFront, the window is topmost only while DoEvents processes the raise, and is then
        ' released.
        ScrollToBottom(tx_Opis)
        tx_Opis.Refresh()
        If ToFront = True Then
            Me.TopMost = True
            Me.BringToFront()
        End If
        Me.Refresh()
        If ToFront = True Then
            Application.DoEvents()
            Me.TopMost = False
        End If
        Application.DoEvents()
    End Sub

    Public Sub DodajTekst(ByVal Opis As String, ByVal ToFront As Boolean)
        tx_Opis.AppendText(Opis)
        ScrollToBottom(tx_Opis)
        tx_Opis.Refresh()
        If ToFront = True Then
            Me.TopMost = True
            Me.BringToFront()
        End If
        Me.Refresh()
        If ToFront = True Then
            Application.DoEvents()
            Me.TopMost = False
        End If
        Application.DoEvents()
    End Sub
    Public Sub DodajInfoStatus(ByVal Opis As String)
        ss_lbStatus.Text = Opis
        SS1.Refresh()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Switches to the finished state: the window can now be closed by the close button or the
    ''' title-bar box, the abort button disappears, the progress bar is filled and then hidden, and
    ''' focus moves to the close button.
    ''' </summary>
    Public Sub PokazPrzyciski()
        '**** po zakonczeniu wysylania
        bt_zamknij.Visible = True
        Me.ControlBox = True
        bt_przerwij.Visible = False
        ss_pg1.Value = 100
        ss_pg1.Visible = False
        Me.Refresh()
        Me.TopMost = True
        Me.BringToFront()
        Application.DoEvents()
        Me.TopMost = False
        Application.DoEvents()

        bt_zamknij.Focus()
        Application.DoEvents()

        Me.BringToFront()
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Runs when the window first appears. The window is raised and activated, TopMost is dropped,
    ''' and only then is InitOK set.
    ''' </summary>
    Private Sub result_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If tx_Opis.Text.Length > 0 Then
            tx_Opis.AppendText(" ")
        End If
        Me.TopMost = True
        Me.Activate()
        Me.BringToFront()
        Application.DoEvents()
        Me.TopMost = False
        Application.DoEvents()
        InitOK = True
    End Sub
End Class
