' Shows an HTML message body in a WebBrowser for preview or editing, together with a grid of
' attachment file paths, and hands both back through public fields. Callers set sOpis, sFileList,
' Edit, DodajTagi and TylkoPliki before the form loads. Load fills the grid from sFileList, then
' either shows only the file grid (TylkoPliki) or writes sOpis into the browser with design mode
' on or off. Toolbar buttons, shortcuts and context menus run MSHTML editing commands, each gated
' by ReadyState, while a timer keeps the toolbar's checked states and font boxes in step with the
' selection. Koniec checks that the listed files exist, writes the HTML and the joined file list
' back, and sets OKWynik before closing.
Imports System.ComponentModel
Imports System.IO
Imports ObviRio.Form1

Public Class fm_PodgladHTML
    ''' <summary>
    ''' Set only when the browser has a document and stays Nothing otherwise; ReadyState then
    ''' returns False, so the command handlers and the timer's sync exit early.
    ''' </summary>
    Public doc As mshtml.IHTMLDocument2
    ''' <summary>
    ''' HTML in when the form opens; after Koniec, the edited text out. Files-only mode leaves it
    ''' unchanged.
    ''' </summary>
    Public sOpis As String = ""
    ''' <summary>
    ''' Attachment paths joined by Chr(253). Load splits it into grid rows; Koniec rebuilds it from
    ''' the grid, or empties it when attachments are unchecked.
    ''' </summary>
    Public sFileList As String = ""
    ''' <summary>
    ''' Raised while the timer writes the document's font size into the combo, so cmb_Size_Click
    ''' does not send that same value back as a command.
    ''' </summary>
    Public updatingFontSize As Boolean
    ''' <summary>
    ''' Raised while the document's font name is written into the combo, so cmb_FontName_Click
    ''' ignores the selection change this causes.
    ''' </summary>
    Public updatingFontName As Boolean
    Public Edit As Boolean = False
    ''' <summary>
    ''' In edit mode, chooses the browser's context menu: the tag menu built from
    ''' fm_konfiguracja.TagLista when True, MenuTagRALSAZA when False.
    ''' </summary>
    Public DodajTagi As Boolean = True
    ''' <summary>
    ''' Stays False unless Koniec completes its validation; the cancel path sets it False
    ''' explicitly.
    ''' </summary>
    Public OKWynik As Boolean = False
    ''' <summary>
    ''' Files-only mode: Load hides the preview and returns before the browser setup, so doc and
    ''' txOpis stay Nothing.
    ''' </summary>
    Public TylkoPliki As Boolean = False
    ''' <summary>
    ''' Collects the menu items LoadTagMnu creates; each item's Tag is its index in TagLista.
    ''' </summary>
    Friend LMnuTagPoz As New List(Of ToolStripMenuItem)
    ''' <summary>
    ''' Backs dgvFile with an Id column, used to find the rows to delete, and a File column holding
    ''' one path per row.
    ''' </summary>
    Private ReadOnly DtFl As New DataTable
    ''' <summary>Takes the browser's place when it has no HTML engine (Mono): the HTML as text.</summary>
    Private txOpis As TextBox
    ''' <summary>
    ''' Appends one item per configured tag and stores the tag's position in TagLista as the item's
    ''' Tag, so MnuPoz_Click can look the tag up again. Removing the handler before adding it keeps
    ''' a single Click subscription on each item.
    ''' </summary>
    Private Sub LoadTagMnu()
        Dim iLp As Integer = 0
        For Each oTag As fm_konfiguracja.STag In fm_konfiguracja.TagLista
            Dim MnuPoz1 As New ToolStripMenuItem
            Dim MnuPoz As ToolStripMenuItem = MnuPoz1
            MnuPoz.Name = oTag.Nazwa
            MnuPoz.Size = New System.Drawing.Size(163, 22)
            MnuPoz.Text = oTag.Nazwa & " - " & oTag.Opis
            MnuPoz.Tag = iLp
            MnuTag.Items.AddRange(New ToolStripItem() {MnuPoz})
            LMnuTagPoz.Add(MnuPoz)
            RemoveHandler MnuPoz.Click, AddressOf MnuPoz_Click
            AddHandler MnuPoz.Click, AddressOf MnuPoz_Click
            iLp += 1
        Next
    End Sub
    ''' <summary>
    ''' Strips outer page markup so only body content remains: literal html and body tags in upper
    ''' or lower case, the first DOCTYPE declaration, the head block, then leading CR/LF characters.
    ''' Example: "&lt;HTML&gt;&lt;HEAD&gt;&lt;title&gt;x&lt;/title&gt;&lt;/HEAD&gt;&lt;BODY&gt;" +
    ''' CRLF + "Hi&lt;/BODY&gt;&lt;/HTML&gt;" loses its html/body tags, then the head through its
    ''' closing &gt;, then the leading CRLF, giving "Hi". Null or empty input returns an empty
    ''' string.
    ''' </summary>
    Friend Shared Function UsunTagi(ByVal tx As String) As String

        If String.IsNullOrEmpty(tx) Then
            Return ""
        End If
        Dim txt As String = tx
        ' Only these exact spellings are replaced; mixed case such as <Html>, or tags carrying
        ' attributes, are left in the text.
        txt = txt.Replace("<HTML>", "").Replace("</HTML>", "").Replace("<html>", "").Replace("</html>", "").Replace("<BODY>", "").Replace("</BODY>", "").Replace("<body>", "").Replace("</body>", "")
        Dim i As Integer
        Dim ii As Integer

        ' The Contains guard is case-sensitive, so the case-insensitive search below runs only
        ' when the upper-case form is present; the removal spans from the declaration to its first
        ' closing >.
        If txt.Contains("<!DOCTYPE") Then
            ii = -1

            i = txt.IndexOf("<!DOCTYPE", StringComparison.CurrentCultureIgnoreCase)
            If i >= 0 Then
                ii = txt.IndexOf(">", i, StringComparison.CurrentCultureIgnoreCase)
            End If
            If i >= 0 AndAlso ii >= 0 Then
                txt = txt.Remove(i, ii - i + 1)
            End If
        End If

        ' Removes everything from the opening head tag through the > that ends </HEAD>, dropping
        ' the title, style and meta content along with it.
        If (txt.Contains("<HEAD>") Or txt.Contains("<head>")) Then
            i = txt.IndexOf("<HEAD>", StringComparison.CurrentCultureIgnoreCase)
            ii = txt.IndexOf("</HEAD>", i, StringComparison.CurrentCultureIgnoreCase)
            If ii >= 0 Then
                Dim ie As Integer = txt.IndexOf(">", ii, StringComparison.CurrentCultureIgnoreCase)
                If i >= 0 AndAlso ie >= 0 Then
                    txt = txt.Remove(i, ie - i + 1)
                End If
            End If
        End If


        ' Trims blank lines left at the start where removed tags stood; Asc 10 is LF and 13 is CR.
        While txt.Length > 0 AndAlso (Asc(Strings.Left(txt, 1)) = 10 Or Asc(Strings.Left(txt, 1)) = 13)
            txt = txt.Substring(1)
        End While
        Return txt
    End Function
    ''' <summary>
    ''' Inserts the tag's name (Nazwa) as HTML at the caret. Any failure, including a Tag that is
    ''' not a valid index, is swallowed.
    ''' </summary>
    Private Sub MnuPoz_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim MnuPoz As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            WstawTekstHTML(fm_konfiguracja.TagLista(CInt(MnuPoz.Tag)).Nazwa, sender)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When the preview panel is hidden (files-only mode) this button reads Zamknij and saves
    ''' through Koniec, so the file list is validated and returned. Otherwise it cancels and closes
    ''' with OKWynik False.
    ''' </summary>
    Private Sub bt_Zamknij_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        If PanelPodglad.Visible = False Then
            Koniec()
        Else
            OKWynik = False
            Close()
        End If
    End Sub

    Private Sub fm_PodgladHTML_FormClosed(sender As Object, e As EventArgs) Handles Me.FormClosed
        ' Stops the sync timer so its ticks no longer touch the document once the form has closed.
        Timer.Stop()
    End Sub


    Private Sub fm_PodgladHTML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Row ids start at 1 and follow the order of the paths in sFileList.
        Dim ps As Integer = 1
        DtFl.Rows.Clear()
        DtFl.Columns.Clear()
        DtFl.Columns.Add("Id", GetType(Integer))
        DtFl.Columns.Add("File", GetType(String))
        ' A non-blank list also checks the attachments box, which shows the file panel through
        ' ch_ZalczPliki_CheckedChanged.
        If Not String.IsNullOrEmpty(sFileList.Trim) Then
            Dim ListaOrygFile() As String = sFileList.Split(Chr(253))
            ch_ZalczPliki.Checked = True
            For Each s As String In ListaOrygFile
                Dim nr As DataRow = DtFl.NewRow
                nr.Item("File") = s
                nr.Item("ID") = ps
                DtFl.Rows.Add(nr)
                ps += 1
            Next
        End If
        dgvFile.DataSource = DtFl
        ' Id stays hidden; bt_PlikUsun_Click reads it from the selected grid rows to find the
        ' matching DataRow.
        dgvFile.Columns("Id").Visible = False
        dgvFile.Columns("File").Visible = True

        ' Files-only mode shows a small fixed window holding just the grid. Clearing CancelButton,
        ' AcceptButton and the button's DialogResult stops Esc, Enter or the button from closing
        ' the form without passing through Koniec.
        If TylkoPliki Then
            PanelPodglad.Visible = False
            PanelFileCh.Visible = False
            ch_ZalczPliki.Checked = True
            CancelButton = Nothing
            AcceptButton = Nothing
            bt_Anuluj.DialogResult = DialogResult.None
            Me.Size = New Size(1093, 177)
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.ToolStrip1.Enabled = False
            Me.lb_txt.Visible = False
            Me.lb_txt2.Visible = False
            Me.Text = "Dodatkowe pliki do wiadomości"
            Me.bt_OK.Visible = False
            Me.bt_Anuluj.Text = "&Zamknij"
            Me.bt_Anuluj.Visible = True
            Me.bt_Anuluj.Image = Nothing
            Exit Sub
        End If
        fm_PodgladHTML_WebKeyLoad()


    End Sub
    Private Sub fm_PodgladHTML_WebKeyLoad()
        ' Placeholder text is loaded first; OpenNew(True) then discards it, and Write puts sOpis
        ' in its place unchanged.
        ie_web.DocumentText = "0"
        ' A WebBrowser without an HTML engine (Mono) gives no document: doc stays Nothing, the
        ' editing commands find nothing to act on, and a text box in the browser's place shows
        ' sOpis as text (read-only in preview).
        If ie_web.Document IsNot Nothing Then
            ie_web.Document.OpenNew(True)
            ie_web.Document.Write(sOpis)

            ' The MSHTML interface is what the design-mode switch and the query calls elsewhere
            ' act on.
            doc = CType(ie_web.Document.DomDocument, mshtml.IHTMLDocument2)
        Else
            txOpis = New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .Text = sOpis, .ReadOnly = Not Edit, .Bounds = ie_web.Bounds, .Anchor = ie_web.Anchor, .Dock = ie_web.Dock}
            ie_web.Parent.Controls.Add(txOpis)
            txOpis.BringToFront()
        End If
        ' Edit mode turns design mode on so the text can be typed into, and it shows the toolbar,
        ' the OK button and the chosen context menu.
        If Edit Then
            Me.lb_txt.Visible = True
            Me.lb_txt2.Visible = True
            AcceptButton = Nothing
            Me.ToolStrip1.Visible = True
            Me.bt_OK.Visible = True
            Me.bt_Anuluj.Visible = True
            Me.bt_Anuluj.Text = "&Anuluj"
            If doc IsNot Nothing Then doc.designMode = "On"
            If DodajTagi Then
                LoadTagMnu()
                ie_web.ContextMenuStrip = MnuTag
            Else
                ie_web.ContextMenuStrip = MenuTagRALSAZA
            End If
            Me.Text = "Edycja Wiadomości"
        Else
            ' Preview mode removes the context menus, hides OK and the file buttons, and switches
            ' design mode off, so the message can only be read.
            ie_web.ContextMenuStrip = Nothing
            Me.PanelFileCh.Visible = False
            Me.lb_txt.Visible = False
            Me.lb_txt2.Visible = False
            Me.bt_OK.Visible = False
            Me.bt_Anuluj.Visible = True
            Me.bt_Anuluj.Text = "&Zamknij"
            ie_web.ContextMenu = Nothing
            If doc IsNot Nothing Then doc.designMode = "Off"
            Me.Text = "Podgląd Wiadomości"
            bt_PlikDodaj.Visible = False
            bt_PlikUsun.Visible = False
        End If


        ' The timer drives SycButtons in both modes, but the sync acts only once the document
        ' reports complete.
        Timer.Start()

        ' Installed font families fill both the drop-down list and its autocomplete suggestion
        ' source.
        Dim myCol As New AutoCompleteStringCollection
        For Each Fami As FontFamily In FontFamily.Families
            cmb_FontName.Items.Add(Fami.Name)
            myCol.Add(Fami.Name)
        Next

        cmb_FontName.AutoCompleteMode = AutoCompleteMode.Suggest
        cmb_FontName.AutoCompleteSource = AutoCompleteSource.CustomSource
        cmb_FontName.AutoCompleteCustomSource = myCol

        ie_web.Focus()
    End Sub
    Private Sub UpdateFontSize()
        ' Skipped while the user is in the combo, so text being typed is not overwritten by the
        ' next tick.
        If cmb_FontSize.Focused Then
            Exit Sub
        End If
        If Not ReadyState() Then
            Exit Sub
        End If
        Dim newFontSize As String = doc.queryCommandValue("FontSize").ToString
        If String.IsNullOrEmpty(newFontSize) = False Then
            If newFontSize <> cmb_FontSize.Text Then
                ' The flag stops the resulting selection change from being applied back to the
                ' document as a FontSize command.
                updatingFontSize = True
                cmb_FontSize.Text = newFontSize
                updatingFontSize = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each tick mirrors the formatting at the current selection onto the toolbar. The Is* queries
    ''' return False on any error, so an unreadable state simply unchecks the buttons.
    ''' </summary>
    Private Sub SycButtons(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        If Not ReadyState() Then
            Exit Sub
        End If
        bt_Bold.Checked = IsBold()
        bt_Underline.Checked = IsUnderline()
        bt_Italic.Checked = IsItalic()
        bt_left.Checked = IsJLeft()
        bt_Right.Checked = IsJRight()
        bt_Center.Checked = IsJCenter()
        bt_JustFull.Checked = IsJFull()
        UpdateFontSize()
        UpdateFontName()
    End Sub

    Private Sub fm_PodgladHTML_PKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ie_web.PreviewKeyDown
        Try
            ' Delete is sent as an editing command. Ctrl shortcuts (without Alt) call the same
            ' handlers as the toolbar and menu, which re-check ReadyState themselves. Errors, such
            ' as a missing document, are swallowed.
            If e.KeyCode = Keys.Delete Then
                ie_web.Document.ExecCommand("Delete", False, Nothing)
            End If


            If e.Control = True And e.Alt = False Then
                If e.KeyCode = Keys.C Then
                    MenuTagKopiuj_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.V Then
                    MenuTagWklej_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.B Then
                    bt_Bold_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.I Then
                    bt_Italic_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.U Then
                    bt_Underline_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.L Then
                    bt_left_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.R Then
                    bt_Right_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.E Then
                    bt_Center_Click(Nothing, Nothing)
                End If
                If e.KeyCode = Keys.J Then
                    bt_JustFull_Click(Nothing, Nothing)
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The formatting handlers share one pattern: do nothing until the document is complete, run
    ''' the MSHTML command on the selection, and swallow errors. The timer shows the resulting state
    ''' on the button at its next tick.
    ''' </summary>
    Private Sub bt_Bold_Click(sender As Object, e As EventArgs) Handles bt_Bold.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("Bold", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_Italic_Click(sender As Object, e As EventArgs) Handles bt_Italic.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("Italic", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_Underline_Click(sender As Object, e As EventArgs) Handles bt_Underline.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("Underline", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_left_Click(sender As Object, e As EventArgs) Handles bt_left.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("JustifyLeft", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_Center_Click(sender As Object, e As EventArgs) Handles bt_Center.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("JustifyCenter", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_Right_Click(sender As Object, e As EventArgs) Handles bt_Right.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("JustifyRight", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_JustFull_Click(sender As Object, e As EventArgs) Handles bt_JustFull.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("JustifyFull", False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bt_InsertLink_Click(sender As Object, e As EventArgs) Handles bt_InsertLink.Click
        Try

            If Not ReadyState() Then
                Exit Sub
            End If
            ' Passing True lets the browser show its own link dialog, so no URL is supplied here;
            ' failures are reported through blad.
            ie_web.Document.ExecCommand("CreateLink", True, Nothing)
        Catch ex As Exception
            blad("~Błąd tworzenia linka", ex, Nothing, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Each Is* function reads the command state at the selection; any exception, including doc
    ''' being Nothing, yields False.
    ''' </summary>
    Private Function IsBold() As Boolean
        Try
            Return (doc.queryCommandState("Bold"))
        Catch
            Return False
        End Try
    End Function
    Private Function IsItalic() As Boolean
        Try
            Return (doc.queryCommandState("Italic"))
        Catch
            Return False
        End Try
    End Function
    Private Function IsUnderline() As Boolean
        Try
            Return (doc.queryCommandState("Underline"))
        Catch
            Return False
        End Try
    End Function
    Private Function IsJLeft() As Boolean
        Try
            Return (doc.queryCommandState("JustifyLeft"))
        Catch
            Return False
        End Try
    End Function
    Private Function IsJRight() As Boolean
        Try
            Return (doc.queryCommandState("JustifyRight"))
        Catch
            Return False
        End Try
    End Function
    Private Function IsJCenter() As Boolean
        Try
            Return (doc.queryCommandState("JustifyCenter"))
        Catch
            Return False
        End Try
    End Function
    Private Function IsJFull() As Boolean
        Try
            Return (doc.queryCommandState("JustifyFull"))
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Gate for the editing commands: True only once doc reports a readyState containing
    ''' "complete". With doc Nothing, the exception is caught and the result is False.
    ''' </summary>
    Public Function ReadyState() As Boolean
        Try
            Return doc.readyState.ToLower.Contains("complete")
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies a size only when a list item is selected (index 0 or above) and the change did not
    ''' come from the timer's update.
    ''' </summary>
    Private Sub cmb_Size_Click(sender As Object, e As EventArgs) Handles cmb_FontSize.SelectedIndexChanged
        Try

            If updatingFontSize OrElse Not ReadyState() Then
                Exit Sub
            End If
            If cmb_FontSize.SelectedIndex < 0 Then
                Exit Sub
            End If
            ie_web.Document.ExecCommand("FontSize", False, cmb_FontSize.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateFontName()
        Try
            If cmb_FontName.Focused Then
                Exit Sub
            End If
            If Not ReadyState() Then
                Exit Sub
            End If
            Dim newFonName As String
            ' queryCommandValue may return Nothing; that becomes an empty string, and no update
            ' follows.
            newFonName = If(doc.queryCommandValue("FontName") Is Nothing, "", doc.queryCommandValue("FontName").ToString)
            If Not String.IsNullOrEmpty(newFonName) AndAlso newFonName <> cmb_FontName.Text Then
                updatingFontName = True
                cmb_FontName.Text = newFonName
                updatingFontName = False
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on selection change and on leaving the box; either way it applies a font only when a
    ''' list item is selected.
    ''' </summary>
    Private Sub cmb_FontName_Click(sender As Object, e As EventArgs) Handles cmb_FontName.Leave, cmb_FontName.SelectedIndexChanged
        Try

            If updatingFontName OrElse Not ReadyState() Then
                Exit Sub
            End If
            If cmb_FontName.SelectedIndex < 0 Then
                Exit Sub
            End If
            Try
                ' Constructing a FontFamily throws for a name that is not installed, which skips
                ' the command and lands in the Catch below.
                Dim fm As New FontFamily(cmb_FontName.Text)
                ie_web.Document.ExecCommand("FontName", False, cmb_FontName.Text)
                fm.Dispose()
            Catch ex As Exception
                ' On failure the combo is reset to the document's current font, with the flag
                ' raised so this reset is not applied again.
                updatingFontName = True
                Dim fonName As String = If(doc.queryCommandValue("FontName") Is Nothing, "", doc.queryCommandValue("FontName").ToString)
                If Not String.IsNullOrEmpty(fonName) AndAlso ReadyState() Then
                    cmb_FontName.Text = fonName
                End If
                updatingFontName = False
            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paints each non-empty path cell pink when Form1.FileExists reports the file missing, and in
    ''' the window colour otherwise. This flags the paths Koniec will refuse. Header cells (row
    ''' index -1) are skipped.
    ''' </summary>
    Private Sub dgvFile_CellPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvFile.CellPainting
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        If Not IsDBNull(dgvFile.Rows(e.RowIndex).Cells("File").Value) AndAlso Not String.IsNullOrEmpty(dgvFile.Rows(e.RowIndex).Cells("File").Value.ToString.Trim) Then
            If Form1.FileExists(dgvFile.Rows(e.RowIndex).Cells("File").Value.ToString.Trim) Then
                dgvFile.Rows(e.RowIndex).Cells("File").Style.BackColor = Color.FromKnownColor(KnownColor.Window)
            Else
                dgvFile.Rows(e.RowIndex).Cells("File").Style.BackColor = Color.LightPink
            End If
        End If
    End Sub

    ''' <summary>
    ''' With attachments checked, non-blank trimmed paths are joined with Chr(253); for example,
    ''' rows a.txt, blank, b.txt give a.txt, Chr(253), b.txt. If any listed file is missing, a
    ''' tooltip is shown and the form stays open with nothing written back. When attachments are
    ''' unchecked, sFileList is cleared.
    ''' </summary>
    Private Sub Koniec()
        Dim err As Boolean = False
        Dim DtF As String = ""
        If ch_ZalczPliki.Checked Then
            For Each nr As DataRow In DtFl.Rows
                If Not IsDBNull(nr.Item("File")) AndAlso Not String.IsNullOrEmpty(nr.Item("File").ToString.Trim) Then
                    DtF &= If(String.IsNullOrEmpty(DtF), "", CStr(Chr(253))) & nr.Item("File").ToString.Trim
                    If Not FileExists(nr.Item("File").ToString.Trim) Then
                        err = True
                    End If
                End If
            Next
            If err Then
                Wspolne_RALSAZA.TipShowUni(dgvFile, ToolTip1, "Nie wszystkie pliki istnieją", True, 1.5D)
                Exit Sub
            End If
            sFileList = DtF
        Else
            sFileList = ""
        End If
        ' Takes the full DocumentText, including the html and body markup, or the text box's text.
        If doc IsNot Nothing Then
            If Not TylkoPliki Then sOpis = ie_web.DocumentText
        ElseIf txOpis IsNot Nothing Then
            sOpis = txOpis.Text
        End If
        OKWynik = True
        Me.Close()
    End Sub
    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        Koniec()
    End Sub

    Private Sub bt_InsertImage_Click(sender As Object, e As EventArgs) Handles bt_InsertImage.Click
        Try
            ' This handler has no ReadyState gate. Passing True lets the browser's own image
            ' dialog ask for the source, and errors are reported through blad.
            ie_web.Document.ExecCommand("InsertImage", True, Nothing)
        Catch ex As Exception
            blad("~Błąd wstawiania obrazka", ex, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Pastes HTML at the caret of the browser the context menu was opened over, then collapses the
    ''' range to its end and selects it so the caret sits after the insert. The local ie_web hides
    ''' the field. Nothing happens when the menu's source control is not a WebBrowser, and errors
    ''' are swallowed.
    ''' </summary>
    Private Sub WstawTekstHTML(ByVal KodHTML As String, ByVal sender As Object)
        Try
            Dim Mnu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim MnuTag As ContextMenuStrip = DirectCast(Mnu.GetCurrentParent, ContextMenuStrip)
            Dim ie_web As Windows.Forms.WebBrowser
            If TypeOf (MnuTag.SourceControl) Is WebBrowser Then
                ie_web = DirectCast(MnuTag.SourceControl, WebBrowser)

                Dim myR As mshtml.IHTMLTxtRange = DirectCast(doc.selection.createRange, mshtml.IHTMLTxtRange)
                myR.pasteHTML(KodHTML)
                myR.collapse(False)
                myR.select()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuTagOpisFaktury_Click(sender As Object, e As EventArgs) Handles MenuTagOpisFaktury.Click
        WstawTekstHTML("<strong>Opis faktury:</strong><BR>", sender)
    End Sub

    ''' <summary>
    ''' Paste and Copy run as the browser's clipboard commands, so they act on the document's own
    ''' selection.
    ''' </summary>
    Private Sub MenuTagWklej_Click(sender As Object, e As EventArgs) Handles MenuTagWklej.Click
        If Not ReadyState() Then
            Exit Sub
        End If
        ie_web.Document.ExecCommand("Paste", False, Nothing)
    End Sub

    Private Sub MenuTagKopiuj_Click(sender As Object, e As EventArgs) Handles MenuTagKopiuj.Click
        If Not ReadyState() Then
            Exit Sub
        End If
        ie_web.Document.ExecCommand("Copy", False, Nothing)
    End Sub

    Private Sub bt_PlikDodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_PlikDodaj.Click
        ' Several files may be picked. Each trimmed path is skipped with a message if the grid
        ' already holds it (case-sensitive comparison); otherwise it is added with an id one above
        ' the largest present.
        Dim openFileDialog1 As New OpenFileDialog
        Dim nrow As DataRow
        Dim ID As Integer = 0
        openFileDialog1.InitialDirectory = CStr(0)
        openFileDialog1.Filter = "Wszystkie pliki (*.*)|*.*"
        openFileDialog1.FilterIndex = 1
        openFileDialog1.RestoreDirectory = True
        openFileDialog1.Title = "Wybierz plik załącznika"
        openFileDialog1.Multiselect = True
        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not String.IsNullOrEmpty(openFileDialog1.FileName.Trim) Then
                For Each s As String In openFileDialog1.FileNames
                    s = s.Trim
                    Dim jest As Boolean = False
                    ' The same pass finds the highest id. Because ID is kept across the outer loop
                    ' and just-added rows are rescanned, existing ids 1, 2, 3 give 4 to the first
                    ' new file and 5 to the second.
                    For Each nr As DataRow In DtFl.Rows
                        If Not IsDBNull(nr.Item("File")) AndAlso Not String.IsNullOrEmpty(CStr(nr.Item("File"))) AndAlso String.Compare(CStr(nr.Item("File")), s) = 0 Then
                            blad("Wybrany plik jest już dodany: " & s, Nothing, Nothing, Nothing)
                            jest = True
                        End If
                        ' The column was created as Id; lookup by name falls back to a
                        ' case-insensitive match, so "ID" reaches the same column.
                        If Not IsDBNull(nr.Item("ID")) AndAlso nr.Item("ID") > ID Then
                            ID = CInt(nr.Item("ID"))
                        End If
                    Next
                    If jest Then Continue For
                    nrow = DtFl.NewRow
                    nrow.Item("File") = s
                    nrow.Item("ID") = ID + 1
                    DtFl.Rows.Add(nrow)
                Next
            End If
        End If

    End Sub

    Private Sub bt_PlikUsun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_PlikUsun.Click
        ' Ids are gathered first and the matching rows deleted afterwards, so removing rows does
        ' not disturb the enumeration of the grid's selection.
        Dim ListID As New List(Of Integer)
        If dgvFile.SelectedRows.Count > 0 Then
            For Each nrID As DataGridViewRow In dgvFile.SelectedRows
                If Not IsDBNull(nrID.Cells("Id").Value) Then
                    ListID.Add(CInt(nrID.Cells("Id").Value))
                End If
            Next
            For Each nsID As Integer In ListID
                For Each nr As DataRow In DtFl.Rows
                    If Not IsDBNull(nr.Item("ID")) AndAlso nr.Item("ID") = nsID Then
                        ' Rows added since load are removed outright by Delete, and leaving the
                        ' inner loop at once stops enumeration over the changed collection.
                        nr.Delete()
                        Exit For
                    End If
                Next
            Next
        Else
            Wspolne_RALSAZA.TipShowUni(dgvFile, ToolTip1, "Zaznacz plik", True, 1.5D)
        End If

    End Sub

    Private Sub ch_ZalczPliki_CheckedChanged(sender As Object, e As EventArgs) Handles ch_ZalczPliki.CheckedChanged
        ' The grid panel is visible only while attachments are on; Koniec likewise ignores the
        ' grid when the box is unchecked.
        PanelFile.Visible = ch_ZalczPliki.Checked
    End Sub

    ''' <summary>
    ''' Embeds a picture directly in the HTML as a base64 data URL. Files over 100000 bytes, and
    ''' extensions other than JPG, JPEG, PNG and GIF, are refused with a message. Example: a
    ''' 30000-byte PNG becomes 40000 base64 characters, inserted as an img tag capped at 100px
    ''' width.
    ''' </summary>
    Private Sub bt_InsertImageEncode_Click(sender As Object, e As EventArgs) Handles bt_InsertImageEncode.Click
        Dim openFileDialog1 As New OpenFileDialog
        Dim MimeType As String = ""
        openFileDialog1.InitialDirectory = CStr(0)
        openFileDialog1.Filter = "Wszystkie pliki (*.*)|*.*"
        openFileDialog1.FilterIndex = 1
        openFileDialog1.RestoreDirectory = True
        openFileDialog1.Title = "Wybierz plik załącznika"
        openFileDialog1.Multiselect = False
        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(openFileDialog1.FileName.Trim) And File.Exists(openFileDialog1.FileName) Then
            Dim fileInfo As New FileInfo(openFileDialog1.FileName)
            If fileInfo.Length > 100000 Then
                blad("Wielkość pliku graficznego jest większa niż 100kb. Proszę użyć mniejszego pliku", Nothing, Nothing, Nothing)
                Exit Sub
            End If
            Dim fileData As Byte() = File.ReadAllBytes(openFileDialog1.FileName)
            Dim base64Data As String = Convert.ToBase64String(fileData)
            Dim ext As String = Path.GetExtension(openFileDialog1.FileName).ToUpper
            Select Case ext
                Case ".JPG", ".JPEG"
                    MimeType = "image/jpeg"
                Case ".PNG"
                    MimeType = "image/png"
                Case ".GIF"
                    MimeType = "image/gif"
                Case Else
                    blad("Rozszerzenie pliku nie obsługiwane. Obsługiwane JPG/PNG/GIF", Nothing, Nothing, Nothing)
                    Exit Sub
            End Select
            Dim dataURL As String = "data:" & MimeType & ";base64," & base64Data
            Dim imgTag As String = $"<img src=""{dataURL}"" alt=""Obraz"" style=""max-width: 100px;"" />"
            ' The gate comes after the file has been read, so an incomplete document just drops
            ' the prepared tag.
            If Not ReadyState() Then
                Exit Sub
            End If
            ' Focus and DoEvents run before the selection is read, so the range is taken from the
            ' browser document. Design mode is forced on so pasteHTML can insert into it.
            ie_web.Document.Focus()
            Application.DoEvents()
            Dim ihtmlDocument As mshtml.IHTMLDocument2 = CType(ie_web.Document.DomDocument(), mshtml.IHTMLDocument2)
            ihtmlDocument.designMode = "On"
            Dim htmlSelection As mshtml.IHTMLSelectionObject = ihtmlDocument.selection
            Dim tr As mshtml.IHTMLTxtRange = CType(htmlSelection.createRange(), mshtml.IHTMLTxtRange)
            tr.pasteHTML(imgTag)
        End If
    End Sub
End Class
