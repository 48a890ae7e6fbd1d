Namespace JR.Utils.GUI.Forms                           ' = ObviRio.JR.Utils.GUI.Forms (project source file)
    ''' <summary>
    ''' The program's message box for long texts with simple markup: &lt;b&gt;…&lt;/b&gt; bold,
    ''' &lt;c&gt;…&lt;/c&gt; centred, &lt;red&gt;…&lt;/red&gt; red, &lt;cr&gt; a line break. A tag that is
    ''' not closed runs to the end. Any other text in angle brackets is shown as typed. The text
    ''' scrolls when it does not fit on the screen.
    ''' </summary>
    Public Class FlexibleMessageBox
        ''' <summary>A run of text with one formatting.</summary>
        Public Class Fragment
            Public Tekst As String
            Public Pogrubiony As Boolean
            Public Wysrodkowany As Boolean
            Public Czerwony As Boolean
        End Class

        Public Shared Function Show(text As String) As DialogResult
            Return Show(text, "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return Show(text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
        End Function
        ''' <summary>
        ''' The three overloads end here. The form is disposed by Using once ShowDialog returns, and
        ''' the result comes from the clicked button or from the FormClosing handler set up in
        ''' UtworzOkno.
        ''' </summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Using fm As Form = UtworzOkno(text, caption, buttons, icon, defaultButton)
                Return fm.ShowDialog()
            End Using
        End Function

        ''' <summary>Splits the marked-up text into runs; &lt;cr&gt; becomes a line break inside the runs.</summary>
        Public Shared Function PodzielZnaczniki(text As String) As List(Of Fragment)
            Dim Wynik As New List(Of Fragment)
            Dim b, c, r As Boolean
            Dim sb As New Text.StringBuilder
            ' Zapisz closes the current run with the flags in force before a tag changes them. An
            ' empty buffer adds nothing, so adjacent tags such as "</b><red>" make no empty
            ' fragments.
            Dim Zapisz = Sub()
                             If sb.Length > 0 Then Wynik.Add(New Fragment With {.Tekst = sb.ToString, .Pogrubiony = b, .Wysrodkowany = c, .Czerwony = r})
                             sb.Clear()
                         End Sub
            Dim t As String = If(text, "")
            Dim i As Integer = 0
            Do While i < t.Length
                Dim Znacznik As String = Nothing
                If t(i) = "<"c Then
                    ' Because t(i) is "<", IndexOf returns either -1 or an index above i. "<>"
                    ' gives an empty name, which is not in the list, so it stays literal text.
                    Dim k As Integer = t.IndexOf(">"c, i)
                    If k > i Then
                        ' The name is lowercased, so "<B>" and "<Red>" count as tags; "< b>" does
                        ' not and is kept as typed.
                        Znacznik = t.Substring(i + 1, k - i - 1).ToLowerInvariant
                        If Array.IndexOf({"b", "/b", "c", "/c", "red", "/red", "cr"}, Znacznik) < 0 Then Znacznik = Nothing
                    End If
                End If
                If Znacznik Is Nothing Then
                    sb.Append(t(i))
                    i += 1
                    Continue Do
                End If
                ' <cr> does not close the run, so the line break carries the current bold, centre
                ' and red flags.
                If Znacznik = "cr" Then
                    sb.Append(vbLf)
                Else
                    Zapisz()
                    Select Case Znacznik
                        Case "b" : b = True
                        Case "/b" : b = False
                        Case "c" : c = True
                        Case "/c" : c = False
                        Case "red" : r = True
                        Case "/red" : r = False
                    End Select
                End If
                ' This skips the name plus both brackets, e.g. "<red>" advances 3 + 2 = 5
                ' characters. The listed names are ASCII, so lowercasing keeps their length.
                i += Znacznik.Length + 2
            Loop
            ' Trailing text is flushed here; a tag left open keeps its flag for this last run.
            Zapisz()
            Return Wynik
        End Function

        Private Shared Function UtworzOkno(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As Form
            Dim fm As New Form With {.Text = If(caption, ""), .FormBorderStyle = FormBorderStyle.Sizable, .MinimizeBox = False, .MaximizeBox = False,
                                     .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterScreen, .TopMost = True, .KeyPreview = True}
            Dim Tekst As New RichTextBox With {.ReadOnly = True, .BorderStyle = BorderStyle.None, .BackColor = SystemColors.Control, .Dock = DockStyle.Fill,
                                                .ScrollBars = RichTextBoxScrollBars.Vertical, .TabStop = False, .DetectUrls = False, .WordWrap = False}
            ' Zwykla is the box's default font. The bold variant and the height used for sizing
            ' are both taken from it.
            Dim Zwykla As Font = Tekst.Font
            ' The handle is created before any text goes in, so the selection-based formatting
            ' below acts on a live control.
            Tekst.CreateControl()
            ' CRLF becomes LF before parsing, so every line break in the box is a single vbLf, and
            ' the Split below counts lines correctly.
            For Each f In PodzielZnaczniki(If(text, "").Replace(vbCrLf, vbLf))
                ' The run is appended first and formatted as a selection (this also works on Mono).
                Dim Poczatek As Integer = Tekst.TextLength
                Tekst.AppendText(f.Tekst)
                Tekst.Select(Poczatek, Tekst.TextLength - Poczatek)
                Tekst.SelectionFont = New Font(Zwykla, If(f.Pogrubiony, FontStyle.Bold, FontStyle.Regular))
                Tekst.SelectionColor = If(f.Czerwony, Color.Red, SystemColors.ControlText)
                ' RichTextBox alignment belongs to paragraphs, so a centred run centres the whole
                ' line it sits on.
                Tekst.SelectionAlignment = If(f.Wysrodkowany, HorizontalAlignment.Center, HorizontalAlignment.Left)
            Next
            ' Wrapping is turned on only now: Mono fails to align a line wrapped in the unsized box.
            Tekst.WordWrap = True
            ' Clearing the selection puts the caret at the start, so the box opens at the top with
            ' nothing highlighted.
            Tekst.Select(0, 0)

            ' Size from the longest line and the number of lines, within most of the screen.
            Dim Ekran As Rectangle = Screen.PrimaryScreen.WorkingArea
            Dim Linie() As String = Tekst.Text.Split(CChar(vbLf))
            Dim Szer As Integer = 300, Wys As Integer
            ' Every line is measured in bold, so a line with bold runs still fits. Each line gets
            ' 30 pixels of margin, and the width never drops below 300: a 250-pixel line gives
            ' 280, which stays 300.
            Using g As Graphics = fm.CreateGraphics()
                For Each l In Linie
                    Szer = Math.Max(Szer, CInt(g.MeasureString(l, New Font(Zwykla, FontStyle.Bold)).Width) + 30)
                Next
            End Using
            ' The width is capped at 70% of the working area. The height gives one extra line,
            ' e.g. 5 lines with a 13-pixel font make 6 × 15 = 90, capped at 60% of the height;
            ' beyond that the box scrolls.
            Szer = Math.Min(Szer, Ekran.Width * 7 \ 10)
            Wys = Math.Min((Linie.Length + 1) * (Zwykla.Height + 2), Ekran.Height * 6 \ 10)

            Dim Ikona As Icon = Nothing
            Select Case icon
                Case MessageBoxIcon.Error : Ikona = SystemIcons.Error
                Case MessageBoxIcon.Warning : Ikona = SystemIcons.Warning
                Case MessageBoxIcon.Question : Ikona = SystemIcons.Question
                Case MessageBoxIcon.Information : Ikona = SystemIcons.Information
            End Select
            Dim Srodek As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(10)}
            Srodek.Controls.Add(Tekst)
            ' Only Error, Warning, Question and Information get a picture. Other values leave the
            ' client area 50 pixels narrower.
            If Ikona IsNot Nothing Then
                Srodek.Controls.Add(New PictureBox With {.Image = Ikona.ToBitmap, .Dock = DockStyle.Left, .Width = 48, .SizeMode = PictureBoxSizeMode.CenterImage})
            End If

            ' With RightToLeft flow, the first control added sits rightmost. The buttons are added
            ' in reverse, so they read left to right in Wyniki order, e.g. Tak, Nie, Anuluj,
            ' grouped at the right.
            Dim Przyciski As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40, .Padding = New Padding(5)}
            Dim Wyniki As DialogResult()
            Select Case buttons
                Case MessageBoxButtons.OKCancel : Wyniki = {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : Wyniki = {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : Wyniki = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.RetryCancel : Wyniki = {DialogResult.Retry, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : Wyniki = {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                ' OK, and any value not listed, gives a single OK button.
                Case Else : Wyniki = {DialogResult.OK}
            End Select
            Dim Napisy As New Dictionary(Of DialogResult, String) From {{DialogResult.OK, "OK"}, {DialogResult.Cancel, "Anuluj"}, {DialogResult.Yes, "Tak"},
                {DialogResult.No, "Nie"}, {DialogResult.Retry, "Ponów"}, {DialogResult.Abort, "Przerwij"}, {DialogResult.Ignore, "Ignoruj"}}
            Dim Lista As New List(Of Button)
            For Each w In Wyniki
                Lista.Add(New Button With {.Text = Napisy(w), .DialogResult = w, .Width = 90})
            Next
            For i As Integer = Lista.Count - 1 To 0 Step -1
                Przyciski.Controls.Add(Lista(i))
            Next
            ' MessageBoxDefaultButton values step by &H100 (Button1 = 0, Button2 = &H100, Button3
            ' = &H200), so the division gives a list index. It is clamped to the last button:
            ' Button3 with YesNo picks Nie.
            Dim Domyslny As Integer = Math.Min(CInt(defaultButton) \ &H100, Lista.Count - 1)
            fm.AcceptButton = Lista(Domyslny)
            ' Esc and the close box give Cancel (or the only button); with Yes/No they give No.
            Dim Anuluj As Button = If(Lista.FirstOrDefault(Function(p) p.DialogResult = DialogResult.Cancel),
                                      If(Lista.FirstOrDefault(Function(p) p.DialogResult = DialogResult.No), Lista(Lista.Count - 1)))
            ' With AbortRetryIgnore there is neither Cancel nor No, so Esc gives Ignore, the last
            ' button.
            fm.CancelButton = Anuluj
            AddHandler fm.FormClosing, Sub(s, e)
                                           ' The close box leaves DialogResult Cancel and Close()
                                           ' leaves None. Both are mapped to Anuluj's result, e.g.
                                           ' No for Yes/No or OK for OK alone. A real Cancel
                                           ' button keeps Cancel.
                                           If fm.DialogResult = DialogResult.None OrElse (fm.DialogResult = DialogResult.Cancel AndAlso Anuluj.DialogResult <> DialogResult.Cancel) Then fm.DialogResult = Anuluj.DialogResult
                                       End Sub
            ' Focus is set once the form is shown, so the default button holds it from the start.
            AddHandler fm.Shown, Sub(s, e) Lista(Domyslny).Focus()

            ' WinForms docks later-added controls first. The button strip therefore takes the
            ' bottom before the panel fills the rest, as the icon takes the left before the text
            ' box fills.
            fm.Controls.Add(Srodek)
            fm.Controls.Add(Przyciski)
            ' The text area gets 10 pixels of panel padding on each side, or 48 more for the icon.
            ' Another 20 on each axis leaves room for the margins, and the 40-pixel button strip
            ' is added to the height.
            fm.ClientSize = New Size(Szer + If(Ikona Is Nothing, 20, 70) + 20, Wys + Przyciski.Height + 20)
            Return fm
        End Function
    End Class
End Namespace
