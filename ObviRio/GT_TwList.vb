' Shows a modal list of goods read from SQL Server, lets the user filter it, and returns the
' chosen goods as StrTwResult values. The filters are kind, blocked state, flag, group, feature
' and free text. GTTwListInit creates the form, restores the saved sort column, calls InitTwList,
' shows the dialog and saves the sort column again. InitTwList sets the options, builds the filter
' pickers and the SQL text once, then UstawDGV loads the grid; every picker change, F5 and the
' refresh link run UstawDGV again with a WHERE clause rebuilt from the pickers. PrgInit is the
' shared guard: handlers ignore input until the first load is done and while a reload is in
' progress.
Imports System.ComponentModel
Imports System.Data.SqlClient
Public Class GT_TwList
    ''' <summary>
    ''' Filled only by bt_Ok_Click and cleared by cancel; the caller reads it only when WynikOK is
    ''' True.
    ''' </summary>
    Friend ZaznaczoneTw As New List(Of StrTwResult)()
    ''' <summary>
    ''' Set True only by bt_Ok_Click, so closing the window any other way leaves it False and
    ''' GTTwListInit returns an empty list.
    ''' </summary>
    Friend WynikOK As Boolean = False
    ''' <summary>
    ''' Name of the grid column to sort by after loading. It is set before InitTwList, which ignores
    ''' it when it is empty or not a grid column.
    ''' </summary>
    Public ListaSortujPo As String = ""
    ''' <summary>
    ''' Win32 call that turns a virtual key plus a 256-byte keyboard state into characters; only
    ''' GetAsciiCharacter uses it.
    ''' </summary>
    Declare Auto Function ToAscii Lib "USER32.DLL" (ByVal uVirtKey As Integer, ByVal uScanCode As Integer, ByVal lpbKeyState() As Byte, ByVal lpChar As Byte(), ByVal uFlags As Integer) As Integer
    Declare Auto Function GetKeyboardState Lib "USER32.DLL" (ByVal pbKeyState() As Byte) As Integer

#Region "Definicje"
    Private MySqlConn As SqlConnection
    ''' <summary>
    ''' Backing table of the grid, cleared and refilled by each UstawDGV; its Zaznacz column holds
    ''' the ticks.
    ''' </summary>
    Private DtTw As New DataTable
    ''' <summary>
    ''' Flags of group 19 as read by ZaladujFlagi; UstawDGV uses it to map the chosen flag id to its
    ''' flg_Numer.
    ''' </summary>
    Private DtFlagi As New DataTable

    ''' <summary>
    ''' Flag, kind and blocked-state pickers; each runs lk_Odswiez_LinkClicked after its choice
    ''' changes.
    ''' </summary>
    Private ReadOnly cmbM_Flaga As New ComboMenuBox
    Private ReadOnly cmbM_RodzajTw As New ComboMenuBox
    Private ReadOnly cmbM_TypTw As New ComboMenuBox
    ''' <summary>
    ''' Group and feature pickers, filled by SQL in InitTwList; they also refresh the list after a
    ''' click.
    ''' </summary>
    Private ReadOnly opc_GrupaTw As New Wybor_Opcji
    Private ReadOnly opc_CechaTw As New Wybor_Opcji

    ''' <summary>
    ''' Bit flags: a caller combines kinds with Or, and Wszystkie is the sum of the five kinds
    ''' (1+2+4+8+16=31).
    ''' </summary>
    Public Enum RodzajTowarowEnum
        Wszystkie = 31
        Towar = 1
        Usługa = 2
        Opakowanie = 4
        Komplet = 8
        Oplata = 16
    End Enum

    Private TwOpisWidoczny As Boolean = False
    Private TwStatusWidoczny As Boolean = False
    Private TwFlagiWidoczne As Boolean = False
    Private TwGrupaWidoczna As Boolean = False
    Private TwTypRodzajWidoczne As Boolean = False
    ''' <summary>
    ''' When True, the base WHERE clause keeps only rows with tw_Zablokowany=0.
    ''' </summary>
    Private TwAktywne As Boolean = False
    Private TwMultiWybor As Boolean = False
    ''' <summary>
    ''' The RodzajTowarowEnum mask the caller allowed. TwDostepnyRodzajStr holds the same kinds as
    ''' an SQL list, for example mask 5 gives "1,4".
    ''' </summary>
    Private TwDostepnyRodzaj As Integer = 0
    ''' <summary>
    ''' sqlTw, sqlTwUnion and sqlTwOrder are built once in InitTwList and combined with a fresh
    ''' WHERE clause in UstawDGV.
    ''' </summary>
    Private sqlTw As String = ""
    Private sqlTwUnion As String = ""
    ''' <summary>
    ''' Text typed straight into the grid for incremental search. It is reset after 10 seconds
    ''' without a key, on a mouse click and on handled navigation keys.
    ''' </summary>
    Private SzukajTekst As String = ""
    Private sqlTwOrder As String = ""
    Private SQLWhereOpt As String = ""
    Private TwDostepnyRodzajStr As String = ""
    ''' <summary>
    ''' False until the first successful load and again while UstawDGV rebuilds the grid; grid
    ''' handlers and refresh check it so they never act on a half-built table.
    ''' </summary>
    Private PrgInit As Boolean = False
    ''' <summary>
    ''' True when the list holds the synthetic "any" row (tw_Rodzaj -2), which cannot stay ticked
    ''' together with real goods.
    ''' </summary>
    Private LBDowolny As Boolean = False

    ''' <summary>
    ''' The caller's form. Its cursor shows the wait state during InitTwList, so it must be set
    ''' before that call.
    ''' </summary>
    Private LWinForm As Form
#End Region


    ''' <summary>
    ''' Shows the list as a modal dialog and returns the chosen goods, or an empty list on cancel or
    ''' failed initialisation. The sort column is read from the registry key TwListaOrderBy under
    ''' NazwaProgramu before loading and written back after the dialog closes, so the next call
    ''' opens with the same sort. This path passes False for both synthetic-row options, so the
    ''' "any" and "none" rows never appear here.
    ''' </summary>
    Public Shared Function GTTwListInit(ByVal WinForm As Form, ByVal SqlCon As SqlConnection, Optional ByVal RodzajTowarow As RodzajTowarowEnum = RodzajTowarowEnum.Wszystkie, Optional ByVal TowaryAktywne As Boolean = True, Optional ByVal MultiWybor As Boolean = True, Optional ByVal FlagaWidoczna As Boolean = True, Optional ByVal OpisWidoczny As Boolean = True, Optional ByVal TypRodzajWidoczny As Boolean = True, Optional ByVal GrupaWidoczna As Boolean = False, Optional ByVal SQLWhereOptional As String = "", Optional ByVal ZaznaczWybraneTowar As List(Of Integer) = Nothing, Optional ByVal NazwaProgramu As String = "RalsaZaTwLista", Optional ByVal NazwaOknaWyboruTowaru As String = "") As List(Of StrTwResult)

        Dim LTw As New GT_TwList
        Dim LTwWynik As New List(Of StrTwResult)

        Dim MojRegistry As New RegistryConfiguration(NazwaProgramu, False)
        Dim TmpString As String
        TmpString = MojRegistry.ReadRegConfigKey("TwListaOrderBy", "")
        LTw.ListaSortujPo = TmpString

        LTw.Icon = WinForm.Icon
        LTw.LWinForm = WinForm

        ' InitTwList reads LWinForm, so it has to be assigned before this call.
        If LTw.InitTwList(SqlCon, RodzajTowarow, TowaryAktywne, MultiWybor, FlagaWidoczna, OpisWidoczny, TypRodzajWidoczny, GrupaWidoczna, SQLWhereOptional, ZaznaczWybraneTowar, False, "dowolny", False) Then
            If Not String.IsNullOrEmpty(NazwaOknaWyboruTowaru) Then LTw.Text = NazwaOknaWyboruTowaru
            LTw.ShowDialog()
            If LTw.WynikOK Then LTwWynik = LTw.ZaznaczoneTw
        End If

        ' The form still exists after ShowDialog returns, so its grid's sort can be read before
        ' Dispose; an unsorted grid saves an empty name.
        TmpString = If(LTw.dgv_dok.SortedColumn Is Nothing, "", LTw.dgv_dok.SortedColumn.Name)
        MojRegistry.WriteRegConfigKey("TwListaOrderBy", TmpString)

        LTw.Close()
        LTw.Dispose()
        Return LTwWynik
    End Function

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        MeTopMost(Me)

    End Sub

    ''' <summary>
    ''' Snapshot of one chosen row, in which a DBNull group, name or symbol becomes 0 or an empty
    ''' string.
    ''' </summary>
    Structure StrTwResult
        Dim twId As Integer
        Dim twRodzaj As Integer
        Dim twSymbol As String
        Dim twNazwa As String
        Dim twIdGrupy As Integer
    End Structure

    ''' <summary>
    ''' Collects the result and closes the dialog as successful. In multi mode it takes every ticked
    ''' row of DtTw; in single mode it takes the first selected grid row.
    ''' </summary>
    Private Sub bt_Ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_Ok.Click
        ' Each OK rebuilds the result from scratch.
        ZaznaczoneTw.Clear()
        Dim tmpId As StrTwResult
        If TwMultiWybor Then
            ' A tick set in code on the current row is an open edit of that row under Mono until the edit is ended.
            Me.BindingContext(DtTw).EndCurrentEdit()
            ' Select searches the whole table, not the F8 view, so ticks on rows hidden by the
            ' search text are still returned. A ticked synthetic row comes back with tw_Id 0 or
            ' -1. The order follows the table, not the grid's current sort.
            For Each tmpDataRow As DataRow In DtTw.Select("Zaznacz=1")
                tmpId = New StrTwResult With {
                    .twId = CInt(tmpDataRow("tw_id")),
                    .twRodzaj = CInt(tmpDataRow("tw_Rodzaj")),
                    .twIdGrupy = CInt(IIf(IsDBNull(tmpDataRow("tw_IdGrupa")), 0, tmpDataRow("tw_IdGrupa"))),
                    .twNazwa = CStr(IIf(IsDBNull(tmpDataRow("Nazwa")), "", tmpDataRow("Nazwa"))),
                    .twSymbol = CStr(IIf(IsDBNull(tmpDataRow("Symbol")), "", tmpDataRow("Symbol")))}
                ZaznaczoneTw.Add(tmpId)
            Next
        Else
            ' A selected row with a DBNull tw_id is skipped, so OK with nothing usable selected
            ' still closes with WynikOK True and an empty list.
            If dgv_dok.SelectedRows.Count > 0 AndAlso Not IsDBNull(dgv_dok.SelectedRows(0).Cells("tw_id").Value) Then
                Dim tmpRow As DataGridViewRow = dgv_dok.SelectedRows(0)
                tmpId = New StrTwResult With {
                        .twId = CInt(tmpRow.Cells("tw_id").Value),
                        .twRodzaj = CInt(tmpRow.Cells("tw_Rodzaj").Value),
                        .twIdGrupy = CInt(IIf(IsDBNull(tmpRow.Cells("tw_IdGrupa").Value), 0, tmpRow.Cells("tw_IdGrupa").Value)),
                        .twNazwa = CStr(IIf(IsDBNull(tmpRow.Cells("Nazwa").Value), "", tmpRow.Cells("Nazwa").Value.ToString)),
                        .twSymbol = CStr(IIf(IsDBNull(tmpRow.Cells("Symbol").Value), "", tmpRow.Cells("Symbol").Value.ToString))}
                ZaznaczoneTw.Add(tmpId)
            End If
        End If
        WynikOK = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel leaves an empty result, and GTTwListInit then returns an empty list.
    ''' </summary>
    Private Sub bt_Anuluj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_Anuluj.Click
        ZaznaczoneTw.Clear()
        WynikOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' F8 opens or closes the search panel, and F5 reloads the list.
    ''' </summary>
    Private Sub fm_WyborPozycjiDodanie_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F8 Then
            If PanelF8.Visible Then
                bt_F8_Zamknij_Click(Nothing, Nothing)
            Else
                PanelF8.Visible = True
                tx_F8.Focus()
                tx_F8.SelectAll()
                ' While the panel is open, Esc must reach tx_F8's handler to close the panel, so
                ' the dialog's cancel button is detached; bt_F8_Zamknij_Click restores it.
                Me.CancelButton = Nothing
            End If
        End If

        If e.KeyCode = Keys.F5 Then
            ' F5 goes through the same PrgInit guard as the link, so it does nothing while a load
            ' is running.
            lk_Odswiez_LinkClicked(Nothing, Nothing)
        End If
    End Sub

    Private Sub lk_Odswiez_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lk_Odswiez.LinkClicked
        ' Refresh is ignored before the first load and during a reload, so picker callbacks fired
        ' during setup never query the database.
        If PrgInit Then UstawDGV()
    End Sub
    ''' <summary>
    ''' Clears the search text and shows every row again, but leaves the panel open.
    ''' </summary>
    Private Sub tx_F8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_F8_Czysc.Click
        tx_F8.Text = ""
        DtTw.DefaultView.RowFilter = ""
    End Sub

    ''' <summary>
    ''' Enter applies the search and Esc closes the panel; both keys are suppressed so they go no
    ''' further.
    ''' </summary>
    Private Sub tx_F8_TextChanged(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tx_F8.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            bt_F8_OK_Click(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            bt_F8_Zamknij_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub bt_F8_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_F8_OK.Click
        ' Filters the DataView instead of querying again. For the text mle, if str2sql leaves it
        ' unchanged, the filter is Symbol Like '%mle%' OR Nazwa LIKE '%mle%', which matches
        ' anywhere in either column.
        DtTw.DefaultView.RowFilter = "Symbol Like '%" & str2sql(tx_F8.Text.Trim) & "%' OR Nazwa LIKE '%" & str2sql(tx_F8.Text.Trim) & "%'"
    End Sub

    ''' <summary>
    ''' A double-click on a real row (non-null Symbol) toggles the tick in multi mode or confirms in
    ''' single mode. Header clicks carry index -1 and are ignored.
    ''' </summary>
    Private Sub dgv_dok_DblClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseDoubleClick
        If PrgInit AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("Symbol").Value) Then
            If TwMultiWybor Then
                WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
            Else
                bt_Ok_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub dgv_dok_CellClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseClick
        ' Column 0 is Zaznacz, the first column of the query. Clicking it toggles the tick of
        ' every selected row through the menu handler, not just the clicked cell.
        If TwMultiWybor AndAlso PrgInit AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 AndAlso Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("Symbol").Value) Then
            WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub dgv_dok_MouseClick(sender As Object, e As MouseEventArgs) Handles dgv_dok.MouseClick
        ' A mouse click in the grid ends incremental search and hides its label.
        lb_Tekst.Text = ""
        lb_Tekst.Visible = False
        SzukajTekst = ""
    End Sub

    ''' <summary>
    ''' Translates a virtual key with the current keyboard state, so Shift and Caps Lock count. It
    ''' returns the single character ToAscii produced, or the null character when ToAscii produced
    ''' none or two, as after a dead key.
    ''' </summary>
    Public Shared Function GetAsciiCharacter(ByVal uVirtKey As Integer) As Char
        Dim KeyboardState(255) As Byte
        Dim returnValue As Integer
        Dim strTemp(1) As Byte
        GetKeyboardState(KeyboardState)
        returnValue = ToAscii(uVirtKey, 0, KeyboardState, strTemp, 0)
        If returnValue = 1 Then
            GetAsciiCharacter = System.Convert.ToChar(strTemp(0))
        Else
            GetAsciiCharacter = vbNullChar
        End If
    End Function

    ''' <summary>
    ''' Updates the incremental search text for one key. Letters, digits, space, punctuation and
    ''' Backspace edit it and mark the key handled; Shift and Alt alone leave it as is; any other
    ''' key empties it without marking the key handled. Alt with A, C, E, L, N, O, S, Z or X appends
    ''' the matching Polish capital, so typing k, o, Alt+L gives "KOŁ".
    ''' </summary>
    Public Shared Sub ObsluzKlawiszKeyDown(ByRef e As KeyEventArgs, ByRef SzukajTekst As String)
        If ((e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z) Or (e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9) _
        Or (e.KeyCode = Keys.Space) Or (e.KeyCode = Keys.Back) Or (e.KeyCode >= Keys.OemSemicolon And e.KeyCode <= Keys.Oemtilde) _
        Or e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.Menu) OrElse (e.KeyCode >= Keys.OemOpenBrackets AndAlso e.KeyCode <= Keys.Oem7) Then

            'czyszczenie na Backspace
            Select Case e.KeyCode
                Case Keys.Back
                    ' Backspace on empty text is ignored.
                    If SzukajTekst.Length > 0 Then
                        SzukajTekst = Strings.Left(SzukajTekst, SzukajTekst.Length - 1)
                    End If
                Case Keys.A
                    If e.Alt Then
                        SzukajTekst &= "Ą"
                    Else
                        SzukajTekst &= "A"
                    End If
                Case Keys.C
                    If e.Alt Then
                        SzukajTekst &= "Ć"
                    Else
                        SzukajTekst &= "C"
                    End If
                Case Keys.E
                    If e.Alt Then
                        SzukajTekst &= "Ę"
                    Else
                        SzukajTekst &= "E"
                    End If
                Case Keys.L
                    If e.Alt Then
                        SzukajTekst &= "Ł"
                    Else
                        SzukajTekst &= "L"
                    End If
                Case Keys.N
                    If e.Alt Then
                        SzukajTekst &= "Ń"
                    Else
                        SzukajTekst &= "N"
                    End If
                Case Keys.O
                    If e.Alt Then
                        SzukajTekst &= "Ó"
                    Else
                        SzukajTekst &= "O"
                    End If
                Case Keys.S
                    If e.Alt Then
                        SzukajTekst &= "Ś"
                    Else
                        SzukajTekst &= "S"
                    End If
                Case Keys.Z
                    If e.Alt Then
                        SzukajTekst &= "Ż"
                    Else
                        SzukajTekst &= "Z"
                    End If
                Case Keys.X
                    If e.Alt Then
                        SzukajTekst &= "Ź"
                    Else
                        SzukajTekst &= "X"
                    End If
                ' Shift and Alt pressed alone are accepted but add nothing, so holding them before
                ' a letter does not clear the text.
                Case Keys.ShiftKey
                Case Keys.Menu
                Case Else
                    ' Other keys go through the keyboard layout and are upper-cased, which makes
                    ' the search case-insensitive.
                    SzukajTekst &= GetAsciiCharacter(e.KeyCode).ToString.ToUpper
            End Select
            e.Handled = True
        Else
            SzukajTekst = ""
        End If
    End Sub

    ''' <summary>
    ''' Time of the last key in the grid. Its initial value is long past, so the first key always
    ''' starts a new search.
    ''' </summary>
    Dim KeyTime As Date = #01/01/1980#
    ''' <summary>
    ''' Handles keys in the grid. Space toggles ticks in multi mode, Enter confirms in single mode,
    ''' and Home and End jump to the ends. Other keys feed the incremental search, which moves the
    ''' current cell to the first row starting with the typed text.
    ''' </summary>
    Private Sub dgv_dok_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgv_dok.KeyDown
        Dim TekstSort As String

        Dim ObsluzZdarzenie As Boolean = False


        If Not PrgInit Then Exit Sub
        If TwMultiWybor Then
            ' Space toggles only while no search text is pending; once typing has begun, Space
            ' becomes part of the search text.
            If e.KeyCode = Keys.Space AndAlso String.IsNullOrEmpty(SzukajTekst) Then
                WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
                ObsluzZdarzenie = True
            End If
        Else
            If e.KeyCode = Keys.Enter Then
                bt_Ok_Click(Nothing, Nothing)
                ObsluzZdarzenie = True
            End If

        End If
        ' Home and End move to the Symbol cell of the first or last grid row, in the current sort
        ' and filter.
        If e.KeyCode = Keys.Home AndAlso dgv_dok.Rows.Count > 0 Then
            dgv_dok.CurrentCell = dgv_dok.Rows(0).Cells("Symbol")
            ObsluzZdarzenie = True
        End If
        If e.KeyCode = Keys.End AndAlso dgv_dok.Rows.Count > 0 Then
            dgv_dok.CurrentCell = dgv_dok.Rows(dgv_dok.Rows.Count - 1).Cells("Symbol")
            ObsluzZdarzenie = True
        End If

        ' A key acted on above ends the incremental search and is not passed on.
        If ObsluzZdarzenie Then
            e.Handled = True
            SzukajTekst = ""
            KeyTime = Date.Now
        Else
            ' More than 10 seconds since the previous key starts a new search instead of extending
            ' the old one.
            If (Date.Now - KeyTime).TotalSeconds > 10 Then SzukajTekst = ""
            ObsluzKlawiszKeyDown(e, SzukajTekst)
            KeyTime = Date.Now
            If String.IsNullOrEmpty(SzukajTekst) Then
                lb_Tekst.Text = ""
                lb_Tekst.Visible = False
            Else
                'sortowanie po nazwie pokupcie

                If dgv_dok.SortedColumn IsNot Nothing Then
                    ' Search runs on the sorted column only when that column is Nazwa or Symbol,
                    ' and an unsorted grid searches Symbol. Any other sort column turns search off
                    ' and hides the label, but the typed text is kept.
                    TekstSort = dgv_dok.SortedColumn.Name
                    If TekstSort.ToUpper <> "NAZWA" And TekstSort.ToUpper <> "SYMBOL" Then TekstSort = ""
                Else
                    TekstSort = "Symbol"
                End If

                If Not String.IsNullOrEmpty(TekstSort) Then
                    lb_Tekst.Text = "Szukaj (" & TekstSort & "): " & SzukajTekst
                    lb_Tekst.Visible = True
                    ' Both the typed text and each cell value are upper-cased, so the comparison
                    ' ignores case.
                    SzukajTekst = SzukajTekst.ToUpper
                    For kl As Integer = 0 To dgv_dok.Rows.Count - 1
                        ' Rows are scanned top down in display order and the first prefix match
                        ' wins. With MLE typed in a grid sorted by Nazwa, the first row whose name
                        ' starts with mle in any case becomes current.
                        If Strings.Left(dgv_dok.Rows(kl).Cells(TekstSort).Value.ToString.ToUpper, SzukajTekst.Length) = SzukajTekst Then
                            dgv_dok.CurrentCell = dgv_dok.Rows(kl).Cells(TekstSort)
                            Exit For
                        End If
                    Next
                Else
                    lb_Tekst.Text = ""
                    lb_Tekst.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing the panel drops the filter, returns focus to the grid and re-attaches Esc to Cancel.
    ''' </summary>
    Private Sub bt_F8_Zamknij_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_F8_Zamknij.Click
        DtTw.DefaultView.RowFilter = ""
        PanelF8.Visible = False
        dgv_dok.Focus()
        CancelButton = bt_Anuluj
    End Sub

    Private Sub lk_Zaznacz_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lk_ZaznaczTw.LinkClicked
        Dim Lw As LinkLabel = CType(sender, LinkLabel)
        ' Opens the tick menu just under the link.
        CMnu_Zaznacz.Show(Lw, 0, Lw.Height)
    End Sub
    Private Sub ZaznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItem.Click
        ' Both menu commands act only on rows that pass the current F8 filter.
        dgv_dok_UstawAll(False, True)
    End Sub
    Private Sub OdznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdznaczWszystkieToolStripMenuItem.Click
        dgv_dok_UstawAll(False, False)
    End Sub

    ''' <summary>
    ''' Toggles the ticks of the selected rows and, when the "any" row exists, keeps "any" and real
    ''' goods exclusive. Toggling "any" alone first clears every tick in the current view; toggling
    ''' real goods unticks "any".
    ''' </summary>
    Private Sub WybierzZaznaczoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WybierzZaznaczoneToolStripMenuItem.Click
        If LBDowolny Then
            ' The "any" row is recognised by tw_rodzaj -2, which the union part of the query sets.
            If dgv_dok.SelectedRows.Count = 1 AndAlso dgv_dok.SelectedRows(0).Cells("tw_rodzaj").Value = -2 Then
                dgv_dok_UstawAll(False, False)
                dgv_dok_UstawWybrane(True, True)
            Else
                dgv_dok_UstawWybrane(True, True)
                OdznaczDowolny()
            End If
        Else
            dgv_dok_UstawWybrane(True, True)
        End If
    End Sub

    ''' <summary>
    ''' Unticks the "any" row when it and at least one other row with tw_rodzaj above -2 are both
    ''' ticked; the "none" row (-1) counts as such a row.
    ''' </summary>
    Private Sub OdznaczDowolny()
        If LBDowolny Then
            Dim Jest As Boolean = False
            Dim JestInny As Boolean = False

            For rr = 0 To DtTw.Rows.Count - 1
                If CBool(DtTw.Rows(rr)("Zaznacz")) AndAlso DtTw.Rows(rr)("tw_rodzaj") > -2 Then JestInny = True
                If DtTw.Rows(rr)("tw_rodzaj") = -2 AndAlso CBool(DtTw.Rows(rr)("Zaznacz")) Then Jest = True
            Next

            If Jest AndAlso JestInny Then
                For rr = 0 To DtTw.Rows.Count - 1
                    If DtTw.Rows(rr)("tw_rodzaj") = -2 Then
                        DtTw.Rows(rr)("Zaznacz") = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the image columns at display time, because the query returns them as null: flag icon
    ''' and tooltip, blocked status, and kind icon. Any image cell still empty is then drawn with no
    ''' picture.
    ''' </summary>
    Private Sub dgv_dok_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgv_dok.CellFormatting
        Dim NazwaHint As String = ""
        Dim i As Integer
        Dim GrpRow As DataGridViewRow

        ' Looking the index up by name keeps this correct whatever column order binding produced.
        If e.ColumnIndex = dgv_dok.Columns("flw").Index Then
            GrpRow = dgv_dok.Rows(e.RowIndex)
            If Not IsDBNull(GrpRow.Cells("flg_Numer").Value) AndAlso GrpRow.Cells("flg_Numer").Value > 0 Then
                ' The icon index is flg_Numer Mod 100, so 103 gives FlagaImage(3). Rows without a
                ' flag carry -1 from the query and get no icon.
                e.Value = FlagaImage(CInt(dgv_dok.Rows(e.RowIndex).Cells("flg_Numer").Value Mod 100))
                ' The tooltip is the flag text, replaced by the flag comment when that is not
                ' empty.
                NazwaHint = GrpRow.Cells("flg_Text").Value.ToString.Trim
                If Not IsDBNull(GrpRow.Cells("flg_Komentarz").Value) AndAlso Not String.IsNullOrEmpty(CStr(GrpRow.Cells("flg_Komentarz").Value)) Then
                    NazwaHint = GrpRow.Cells("flg_Komentarz").Value.ToString.Trim
                End If
            End If
            ' A row without a flag gets an empty tooltip.
            GrpRow.Cells(e.ColumnIndex).ToolTipText = NazwaHint
        End If

        ' Blocked goods show status image 2 with a tooltip and others show image 0. This
        ' formatting is skipped when the column is hidden.
        If TwStatusWidoczny AndAlso e.ColumnIndex = dgv_dok.Columns("Status").Index Then
            GrpRow = dgv_dok.Rows(e.RowIndex)

            If Not IsDBNull(GrpRow.Cells("tw_Zablokowany").Value) AndAlso CBool(GrpRow.Cells("tw_Zablokowany").Value) Then
                NazwaHint = "Zablokowany"
                i = 2
            Else
                NazwaHint = ""
                i = 0
            End If
            e.Value = TwStatusImage(i)
            dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = NazwaHint
        End If

        If TwTypRodzajWidoczne AndAlso e.ColumnIndex = dgv_dok.Columns("Rodzaj").Index Then
            GrpRow = dgv_dok.Rows(e.RowIndex)
            i = 0
            ' Kind codes 1, 2, 4, 8 and 16 map to images 0 to 4. A negative kind, as on the
            ' synthetic rows, keeps image 0 with no tooltip.
            If Not IsDBNull(GrpRow.Cells("tw_Rodzaj").Value) AndAlso GrpRow.Cells("tw_Rodzaj").Value >= 0 Then
                i = CInt(GrpRow.Cells("tw_Rodzaj").Value)
                Select Case i
                    Case 1
                        NazwaHint = "Rodzaj: towar"
                        i = 0
                    Case 2
                        NazwaHint = "Rodzaj: usługa"
                        i = 1
                    Case 4
                        NazwaHint = "Rodzaj: opakowanie"
                        i = 2
                    Case 8
                        NazwaHint = "Rodzaj: komplet"
                        i = 3
                    Case 16
                        NazwaHint = "Rodzaj: opłata"
                        i = 4
                    Case 1 + 2
                End Select
            End If

            e.Value = TwRodzajImage(i)
            dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = NazwaHint
        End If
        ' An image cell with no picture is drawn empty (Mono cannot convert a null to an image).
        If TypeOf dgv_dok.Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso (e.Value Is Nothing OrElse IsDBNull(e.Value)) Then e.Value = Nothing : e.FormattingApplied = True
    End Sub

    ''' <summary>
    ''' Runs once per new form, before it is shown. It opens the connection if needed, creates the
    ''' controls, stores the options, builds the filter pickers and the SQL text, loads the list,
    ''' ticks the preset ids and applies the saved sort. It returns False when the connection, the
    ''' images or any picker fail, and GTTwListInit then does not show the dialog.
    ''' </summary>
    Public Function InitTwList(ByVal SqlCon As SqlConnection, Optional ByVal RodzajTowarow As RodzajTowarowEnum = RodzajTowarowEnum.Wszystkie, Optional ByVal TowaryAktywne As Boolean = True, Optional ByVal MultiWybor As Boolean = True, Optional ByVal FlagaWidoczna As Boolean = True, Optional ByVal OpisWidoczny As Boolean = True, Optional ByVal TypRodzajWidoczny As Boolean = True, Optional ByVal GrupaWidoczna As Boolean = False, Optional ByVal SQLWhereOptional As String = "", Optional ByVal ZaznaczWybraneTowary As List(Of Integer) = Nothing, Optional OpcjaDowolny As Boolean = False, Optional OpcjaNazwaDowolny As String = "dowolny", Optional ByVal OpcjaBrak As Boolean = False) As Boolean
        Dim ret As Boolean = True
        MySqlConn = SqlCon
        Try
            ' A failed open is reported and makes the result False, but setup still runs, so the
            ' controls exist.
            If MySqlConn.State <> ConnectionState.Open Then MySqlConn.Open()
        Catch ex As Exception
            blad("Błąd otwarcia połacznia SQL", ex, Nothing, Nothing)
            ret = False
        End Try


        ' The wait cursor goes on the caller's form because this form is not shown yet.
        LWinForm.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        InitializeComponent()
        TwOpisWidoczny = OpisWidoczny
        ' The Status column is shown only when blocked goods can appear, that is, when the list is
        ' not limited to active goods.
        TwStatusWidoczny = Not TowaryAktywne
        TwGrupaWidoczna = GrupaWidoczna

        TwTypRodzajWidoczne = TypRodzajWidoczny
        TwFlagiWidoczne = FlagaWidoczna

        TwAktywne = TowaryAktywne
        LBDowolny = OpcjaDowolny
        dgv_dok.MultiSelect = MultiWybor
        TwDostepnyRodzaj = CInt(RodzajTowarow)
        TwMultiWybor = MultiWybor
        ' Multi mode offers the tick menu both from the link and as the grid's context menu.
        If MultiWybor Then
            lk_ZaznaczTw.Visible = True
            dgv_dok.ContextMenuStrip = CMnu_Zaznacz
        Else
            lk_ZaznaczTw.Visible = False
            dgv_dok.ContextMenuStrip = Nothing
        End If

        SQLWhereOpt = SQLWhereOptional

        If ret Then ret = LoadImagesFlagaStatus()

        ' Each picker follows the same order: Init, add options, select "any", then register the
        ' refresh callback. This way selecting the initial option never reaches
        ' lk_Odswiez_LinkClicked.
        If ret Then ret = cmbM_TypTw.Init(lk_typ, True, "(dowolny)", False, "", False)
        If ret Then
            cmbM_TypTw.Dodaj("Aktywny", 1, False, Nothing, "")
            cmbM_TypTw.Dodaj("Nieaktywny", 2, False, Nothing, "")
        End If
        If ret Then ret = cmbM_TypTw.WybierzDowolny()
        ' With active goods only, the blocked-state picker is hidden, because the WHERE clause
        ' already fixes tw_Zablokowany=0.
        If TowaryAktywne Then
            lb_typ.Visible = False
            lk_typ.Visible = False
        End If

        If ret Then cmbM_TypTw.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

        If ret Then ret = cmbM_RodzajTw.Init(lk_Rodzaj, True, "(dowolny)", False, "", False)
        If ret Then
            ' Only the kinds allowed by the mask are offered and collected into
            ' TwDostepnyRodzajStr. For Towar Or Usługa (3) the list is "1,2", and for Wszystkie it
            ' is "1,2,4,8,16".
            If (TwDostepnyRodzaj And RodzajTowarowEnum.Towar) = RodzajTowarowEnum.Towar Then
                cmbM_RodzajTw.Dodaj("Towary", 1, False, Nothing, "")
                TwDostepnyRodzajStr &= IIf(TwDostepnyRodzajStr.Length > 0, ",", "") & "1"
            End If
            If (TwDostepnyRodzaj And RodzajTowarowEnum.Usługa) = RodzajTowarowEnum.Usługa Then
                cmbM_RodzajTw.Dodaj("Usługi", 2, False, Nothing, "")
                TwDostepnyRodzajStr &= IIf(TwDostepnyRodzajStr.Length > 0, ",", "") & "2"
            End If
            If (TwDostepnyRodzaj And RodzajTowarowEnum.Opakowanie) = RodzajTowarowEnum.Opakowanie Then
                cmbM_RodzajTw.Dodaj("Opakowania", 4, False, Nothing, "")
                TwDostepnyRodzajStr &= IIf(TwDostepnyRodzajStr.Length > 0, ",", "") & "4"
            End If
            If (TwDostepnyRodzaj And RodzajTowarowEnum.Komplet) = RodzajTowarowEnum.Komplet Then
                cmbM_RodzajTw.Dodaj("Komplety", 8, False, Nothing, "")
                TwDostepnyRodzajStr &= IIf(TwDostepnyRodzajStr.Length > 0, ",", "") & "8"
            End If
            If (TwDostepnyRodzaj And RodzajTowarowEnum.Oplata) = RodzajTowarowEnum.Oplata Then
                cmbM_RodzajTw.Dodaj("Opłaty", 16, False, Nothing, "")
                TwDostepnyRodzajStr &= IIf(TwDostepnyRodzajStr.Length > 0, ",", "") & "16"
            End If
        End If
        If ret Then ret = cmbM_RodzajTw.WybierzDowolny()

        If ret Then cmbM_RodzajTw.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

        'grupa
        If ret Then ret = opc_GrupaTw.Init(lk_Grupa, "Wybierz Grupę towarów", SqlCon, "SELECT grt_id, grt_Nazwa FROM dbo.sl_GrupaTw", True, True, "dowolna", True, ToolTip1, Nothing, False)
        If ret Then ret = opc_GrupaTw.ZaznaczID(-1, True)
        If ret Then opc_GrupaTw.DodajUruchomienieProceduryPoKliknieciu(AddressOf lk_Odswiez_LinkClicked)

        'Cechy
        If ret Then ret = opc_CechaTw.Init(lk_Cecha, "Wybierz Cechę towarów", SqlCon, "SELECT ctw_id, ctw_Nazwa FROM dbo.sl_CechaTw", True, True, "dowolna", False, ToolTip1, Nothing, False)
        If ret Then ret = opc_CechaTw.ZaznaczID(-1, True)
        If ret Then opc_CechaTw.DodajUruchomienieProceduryPoKliknieciu(AddressOf lk_Odswiez_LinkClicked)

        'cmbM_Flaga


        If Not FlagaWidoczna Then
            lb_Flaga.Visible = False
            lk_Flaga.Visible = False
        End If

        ' The flag picker is loaded even when its controls are hidden, so UstawDGV can always read
        ' its state; -100 selects "any".
        If ret Then ret = ZaladujFlagi(-100, False)
        If Not ret Then
            blad("Bład inicjalizacji komponentów filtrów. Uruchom opcję ponownie", Nothing, Nothing, Nothing)
        End If

        ' Placeholder columns: Zaznacz is the tick (bit 0), and Status, Typ, Rodzaj and flw are
        ' null image columns that dgv_dok_CellFormatting fills. Name, group id, group name,
        ' description and flag fields are wrapped in ISNULL, so this part never returns them as
        ' DBNull.
        sqlTw = "SELECT CAST (0 As bit) As Zaznacz, CAST (null as image) as Status, CAST (null as image) as Typ, CAST (null as image) as Rodzaj, T.tw_Id, " &
                "T.tw_symbol as Symbol, T.tw_Rodzaj, T.tw_Zablokowany, " & Environment.NewLine

        sqlTw &= " ISNULL (T.tw_Nazwa,'') as Nazwa, ISNULL (T.tw_IdGrupa,0) as tw_IdGrupa, ISNULL (G.grt_Nazwa,'') as Grupa, ISNULL (T.tw_Opis,'') as Opis, " & Environment.NewLine

        sqlTw &= "ISNULL (flg_Numer,-1) as flg_Numer , ISNULL (flg_Text,'') as flg_Text, CAST (null as image) as flw, ISNULL (flw_Komentarz,'') as flg_Komentarz " & Environment.NewLine

        ' The LEFT JOINs keep goods that have no group or no flag. The flag join is limited to
        ' flag group 19, the same group ZaladujFlagi reads.
        sqlTw &= "FROM dbo.tw__Towar T WITH (NOLOCK) " &
                 "LEFT JOIN dbo.pw_Dane P WITH (NOLOCK) ON (P.pwd_IdObiektu=T.tw_id AND P.pwd_TypObiektu=-14) " &
                 "LEFT JOIN dbo.sl_GrupaTW G ON G.grt_Id=T.tw_IdGrupa " & Environment.NewLine

        sqlTw &= "LEFT JOIN fl_Wartosc FW WITH (NOLOCK) ON (T.tw_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag=19) " &
                 "LEFT JOIN fl__Flagi F WITH (NOLOCK) ON FW.flw_IdFlagi=F.flg_Id " & Environment.NewLine

        ' The "none" and "any" rows are appended by UNION ALL with fixed values. "none" has tw_Id
        ' 0 and tw_Rodzaj -1. "any" has tw_Id -1 and tw_Rodzaj -2, and its symbol is
        ' OpcjaNazwaDowolny in brackets with quotes doubled.
        If OpcjaBrak OrElse OpcjaDowolny Then
            If OpcjaBrak Then
                sqlTwUnion &= "UNION ALL SELECT CAST (0 As bit) As Zaznacz, CAST (null as image) as Status, CAST (null as image) as Typ, CAST (null as image) as Rodzaj, CAST (0 as int) as tw_Id, '(brak)' as Symbol,  " & Environment.NewLine
                sqlTwUnion &= "CAST (-1 as int) as tw_Rodzaj, CAST (0 as bit) as tw_Zablokowany, '' as Nazwa, CAST (0 as int) as tw_IdGrupa, '' as Grupa, '' as Opis, " & Environment.NewLine
                sqlTwUnion &= "CAST (-1 as int) as flg_Numer , '' as flg_Text, CAST (null as image) as flw, '' as flg_Komentarz " & Environment.NewLine
            End If
            If OpcjaDowolny Then
                sqlTwUnion &= "UNION ALL SELECT CAST (0 As bit) As Zaznacz, CAST (null as image) as Status, CAST (null as image) as Typ, CAST (null as image) as Rodzaj, CAST (-1 as int) as tw_Id, '(" & If(OpcjaNazwaDowolny, "").Replace("'", "''") & ")' as Symbol,  " & Environment.NewLine
                sqlTwUnion &= "CAST (-2 as int) as tw_Rodzaj, CAST (0 as bit) as tw_Zablokowany, '' as Nazwa, CAST (0 as int) as tw_IdGrupa, '' as Grupa, '' as Opis, " & Environment.NewLine
                sqlTwUnion &= "CAST (-1 as int) as flg_Numer , '' as flg_Text, CAST (null as image) as flw, '' as flg_Komentarz " & Environment.NewLine

            End If
            ' With a union, the outer query can use only the alias Nazwa, not T.tw_Nazwa; UstawDGV
            ' puts the kind order in front of it.
            sqlTwOrder = "ORDER BY Nazwa"
        Else
            sqlTwOrder = "ORDER BY T.tw_Nazwa"
        End If
        ' PrgInit becomes True only when all setup worked, and that is what lets the first load
        ' run.
        PrgInit = ret

        If ret Then
            ' The first load takes the same path as a refresh.
            lk_Odswiez_LinkClicked(Nothing, Nothing)
        End If

        ' Each preset id ticks the first grid row with that tw_id, and ids not in the list are
        ' ignored. Column 0 (Zaznacz) is then repainted for every row.
        If ZaznaczWybraneTowary IsNot Nothing Then
            For Each tmpId As Integer In ZaznaczWybraneTowary
                For Each tmpRow As DataGridViewRow In dgv_dok.Rows
                    If Not IsDBNull(tmpRow.Cells("tw_id").Value) AndAlso tmpRow.Cells("tw_id").Value = tmpId Then
                        tmpRow.Cells("Zaznacz").Value = True
                        Exit For
                    End If
                Next
            Next
            For tmp As Integer = 0 To dgv_dok.Rows.Count - 1
                dgv_dok.UpdateCellValue(0, tmp)
            Next
        End If

        ' The saved sort is applied only if the column still exists. A failure to sort is ignored
        ' and leaves the query order.
        If Not String.IsNullOrEmpty(ListaSortujPo) AndAlso dgv_dok.Columns.Contains(ListaSortujPo) Then
            Try
                dgv_dok.Sort(dgv_dok.Columns(ListaSortujPo), System.ComponentModel.ListSortDirection.Ascending)
            Catch ex As Exception

            End Try
        End If

        LWinForm.Cursor = Cursors.Default

        Application.DoEvents()
        Return ret
    End Function

    ''' <summary>
    ''' Reads the flags of group 19 into DtFlagi and fills the flag picker with their names and
    ''' icons, creating the picker first unless BezInit. PoprzedniaFlaga above -2 is restored if the
    ''' picker has it; otherwise, as with the default -100, "any" is selected. The refresh callback
    ''' is registered last.
    ''' </summary>
    Private Function ZaladujFlagi(Optional ByVal PoprzedniaFlaga As Integer = -100, Optional ByVal BezInit As Boolean = False) As Boolean
        Dim ret As Boolean = True
        If ret Then
            ret = sql_Select(Form1.Myconn.SqlConn, True, DtFlagi, "SELECT flg_id, flg_IdGrupy, flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=19 ORDER BY flg_IdGrupy, flg_Text", "Błąd odczytu flag", Nothing, 1500, Nothing)
        End If
        If Not BezInit AndAlso ret Then ret = cmbM_Flaga.Init(lk_Flaga, True, "(dowolna)", True, "(brak)", False)
        If ret Then
            For Each Flga As DataRow In DtFlagi.Rows
                ' The icon index uses flg_Numer Mod 100, the same rule as the grid.
                If ret Then ret = cmbM_Flaga.Dodaj(CStr(Flga("flg_Text")), CInt(Flga("flg_id")), False, FlagaImage(CInt(Flga("flg_Numer") Mod 100)), "")
            Next
        End If
        If ret AndAlso PoprzedniaFlaga > -2 Then
            ret = cmbM_Flaga.WybierzOpcjeID(PoprzedniaFlaga)
            If Not ret Then ret = cmbM_Flaga.WybierzDowolny()
        Else
            If ret Then ret = cmbM_Flaga.WybierzDowolny()
        End If
        If ret Then cmbM_Flaga.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)
        Return ret
    End Function


    ''' <summary>
    ''' Grows the form to at least 80% of the working area of the screen at its location and centres
    ''' it there. On a 1920x1040 area at 0,0, a 1000x600 form becomes 1536x832 at 192,104; a larger
    ''' form keeps its size.
    ''' </summary>
    Private Sub fm_GTDokList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim r = Screen.GetWorkingArea(Me.Location)
        Dim W As Integer = Int(r.Width * 0.8)
        Dim H As Integer = Int(r.Height * 0.8)

        Me.Size = New Size(If(Me.Size.Width < W, W, Me.Size.Width), If(Me.Size.Height < H, H, Me.Size.Height))
        Me.Location = New Point(r.X + Int((r.Width - Me.Size.Width) / 2), r.Y + Int((r.Height - Me.Size.Height) / 2))
    End Sub

    Private Sub OdwróćZaznacznieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdwrocZaznacznieToolStripMenuItem.Click
        dgv_dok_UstawAll(True, True)
    End Sub
    ''' <summary>
    ''' Sets or inverts the tick directly in DtTw on every row that passes the current F8 filter; an
    ''' empty filter selects all rows. When inverting, DBNull counts as unticked. Column 0 is then
    ''' repainted for every grid row.
    ''' </summary>
    Private Sub dgv_dok_UstawAll(Odwroc As Boolean, Wartosc As Boolean)
        Dim rc As Boolean
        For Each tmprow As DataRow In DtTw.Select(DtTw.DefaultView.RowFilter)
            If Odwroc Then
                If IsDBNull(tmprow("Zaznacz")) Then
                    rc = False
                Else
                    rc = CBool(tmprow("Zaznacz"))
                End If
                rc = Not rc
            Else
                rc = Wartosc
            End If
            tmprow("Zaznacz") = rc
        Next
        For tmp As Integer = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, tmp)
        Next
    End Sub

    ''' <summary>
    ''' Does the same for the selected grid rows, writing through the cells and skipping rows with a
    ''' DBNull tw_id. Every caller passes Odwroc True, so the effect is a toggle.
    ''' </summary>
    Private Sub dgv_dok_UstawWybrane(Odwroc As Boolean, Wartosc As Boolean)
        Dim rc As Boolean

        For Each tmprow As DataGridViewRow In dgv_dok.SelectedRows
            If tmprow.Selected AndAlso Not IsDBNull(tmprow.Cells.Item("tw_id").Value) Then
                If Odwroc Then
                    If IsDBNull(tmprow.Cells("Zaznacz").Value) Then
                        rc = False
                    Else
                        rc = CBool(tmprow.Cells("Zaznacz").Value)
                    End If
                    rc = Not rc
                Else
                    rc = Wartosc
                End If
                tmprow.Cells("Zaznacz").Value = rc
            End If
        Next
        For tmp As Integer = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, tmp)
        Next
    End Sub

#Region "Ikony"
    ''' <summary>
    ''' Icon tables cut from resource strips. FlagaImage is indexed by flg_Numer Mod 100 (0 to 100);
    ''' TwStatusImage and TwRodzajImage are indexed by the values dgv_dok_CellFormatting sets.
    ''' </summary>
    Private ReadOnly FlagaImage(100) As Bitmap
    Private ReadOnly TwRodzajImage(5) As Bitmap
    Private ReadOnly TwStatusImage(10) As Bitmap
    ''' <summary>
    ''' Loads the button icons and slices the three strips into tiles. A missing resource is
    ''' reported but the function still returns True; only an exception returns False.
    ''' </summary>
    Friend Function LoadImagesFlagaStatus() As Boolean

        Dim ret As Boolean = True
        Try
            Dim zrodloImage As Bitmap
            Dim g As Graphics

            zrodloImage = BitmapFromResource("Check_16x16.png")
            If zrodloImage IsNot Nothing Then bt_Ok.Image = zrodloImage

            zrodloImage = BitmapFromResource("Delete_16x16.png")
            If zrodloImage IsNot Nothing Then bt_Anuluj.Image = zrodloImage

            zrodloImage = BitmapFromResource("flagi.bmp")

            If zrodloImage IsNot Nothing Then
                ' Magenta pixels of the strip become transparent before slicing, so the tiles keep
                ' that transparency.
                zrodloImage.MakeTransparent(Color.Magenta)
                ' 1. Zainicjować bitmapę
                FlagaImage(0) = New Bitmap(20, 15)

                ' 2. Rysować na obiekcie System.Drawing.Graphics
                ' system utworzony na podstawie bieżącego obiektu System.Drawing.Bitmap
                g = Graphics.FromImage(FlagaImage(0))

                ' 3. Przerysowanie do nowego obiektu System.Drawing.Bitmap,
                '    ponieważ nie istnieje żaden bieżący obiekt (flaga 100)
                g.FillRectangle(Brushes.White, 0, 0, 20, 15)
                g.Dispose()

                ' Tile x is the 20x15 block starting at pixel x*20, so x=3 copies columns 60 to
                ' 79. Tile 0 stays the plain white one drawn above.
                For x As Integer = 1 To FlagaImage.Length - 1
                    FlagaImage(x) = New Bitmap(20, 15)
                    g = Graphics.FromImage(FlagaImage(x))
                    Dim cutRect As New Rectangle(x * 20, 0, 20, 15) 'zaczynam od lewego rogu
                    g.DrawImage(zrodloImage, 0, 0, cutRect, GraphicsUnit.Pixel)
                    g.Dispose()
                Next
                zrodloImage.Dispose()
            Else
                blad("Błąd ładowania obrazków flagi.bmp", Nothing, Nothing, Nothing)
            End If

            zrodloImage = BitmapFromResource("sgt_dokStatus.bmp")
            If zrodloImage IsNot Nothing Then
                zrodloImage.MakeTransparent(Color.Magenta)
                ' 1. Zainicjować bitmapę
                TwStatusImage(0) = New Bitmap(15, 15)

                ' 2. Rysować na obiekcie System.Drawing.Graphics
                ' system utworzony na podstawie bieżącego obiektu System.Drawing.Bitmap
                g = Graphics.FromImage(TwStatusImage(0))

                ' 3. Przerysowanie do nowego obiektu System.Drawing.Bitmap,
                '    ponieważ nie istnieje żaden bieżący obiekt (flaga 100)
                g.FillRectangle(Brushes.White, 0, 0, 15, 15)
                g.Dispose()

                ' Status tiles are 15x15 blocks at x*15, so tile 2, used for blocked goods, starts
                ' at pixel 30.
                For x As Integer = 0 To TwStatusImage.Length - 1
                    TwStatusImage(x) = New Bitmap(15, 15)
                    g = Graphics.FromImage(TwStatusImage(x))
                    Dim cutRect As New Rectangle(x * 15, 0, 15, 15) 'zaczynam od lewego rogu
                    g.DrawImage(zrodloImage, 0, 0, cutRect, GraphicsUnit.Pixel)
                    g.Dispose()
                Next
                zrodloImage.Dispose()
            Else
                blad("Błąd ładowania obrazków sgt_dokStatus.bmp", Nothing, Nothing, Nothing)
            End If

            zrodloImage = BitmapFromResource("sgt_twRodzaj.bmp")
            If zrodloImage IsNot Nothing Then
                zrodloImage.MakeTransparent(Color.Magenta)
                ' 1. Zainicjować bitmapę
                TwRodzajImage(0) = New Bitmap(15, 15)

                ' 2. Rysować na obiekcie System.Drawing.Graphics
                ' system utworzony na podstawie bieżącego obiektu System.Drawing.Bitmap
                g = Graphics.FromImage(TwRodzajImage(0))

                ' 3. Przerysowanie do nowego obiektu System.Drawing.Bitmap,
                '    ponieważ nie istnieje żaden bieżący obiekt (flaga 100)
                g.FillRectangle(Brushes.White, 0, 0, 15, 15)
                g.Dispose()

                ' Kind tiles use the same 15-pixel slicing, so tile 1 (services) starts at pixel
                ' 15.
                For x As Integer = 0 To TwRodzajImage.Length - 1
                    TwRodzajImage(x) = New Bitmap(15, 15)
                    g = Graphics.FromImage(TwRodzajImage(x))
                    Dim cutRect As New Rectangle(x * 15, 0, 15, 15) 'zaczynam od lewego rogu
                    g.DrawImage(zrodloImage, 0, 0, cutRect, GraphicsUnit.Pixel)
                    g.Dispose()
                Next
                zrodloImage.Dispose()
            Else
                blad("Błąd ładowania obrazków sgt_twRodzaj.bmp", Nothing, Nothing, Nothing)
            End If

        Catch ex As Exception
            blad("Błąd ładowania obrazków statusów/flag", ex, Nothing, Nothing)
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads an embedded resource named by the assembly name, a dot and the file name, such as
    ''' &lt;assembly name&gt;.flagi.bmp. It returns Nothing when the resource is missing or cannot
    ''' be decoded.
    ''' </summary>
    Private Function BitmapFromResource(nazwa As String) As Bitmap
        Dim strumien As IO.Stream
        Dim bitmapa As Bitmap = Nothing

        nazwa = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name + "." + nazwa
        Try
            strumien = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(nazwa)
            If strumien IsNot Nothing Then bitmapa = CType(Bitmap.FromStream(strumien), Bitmap)
        Catch ex As Exception
            bitmapa = Nothing
        End Try
        Return bitmapa
    End Function
#End Region

    ''' <summary>
    ''' Rebuilds the WHERE clause from the pickers and options, reloads DtTw and rebinds the grid.
    ''' It then sets which columns show and in what order, and puts the cursor back on the good that
    ''' was current. It runs on every refresh and is skipped before setup finishes.
    ''' </summary>
    Private Sub UstawDGV()
        Dim SQLW As String
        Dim zapytanie As String
        Dim x As Integer = -1
        Dim TmpIDFlag As Integer
        Dim kl As Integer = 0

        If Not PrgInit Then Exit Sub

        TmpIDFlag = cmbM_Flaga.WybraneId

        ' WHERE 1=1 lets every later condition start with AND.
        SQLW = "WHERE 1=1 " & IIf(TwAktywne, " AND T.tw_Zablokowany=0", "")
        ' A chosen kind filters to that kind only. With "any", the list is still limited to the
        ' kinds the caller allowed.
        If Not cmbM_RodzajTw.WybranaOpcjaDowolny Then
            Select Case cmbM_RodzajTw.WybraneId
                Case RodzajTowarowEnum.Towar
                    SQLW &= " AND (T.tw_Rodzaj=1)"
                Case RodzajTowarowEnum.Usługa
                    SQLW &= " AND (T.tw_Rodzaj=2)"
                Case RodzajTowarowEnum.Opakowanie
                    SQLW &= " AND (T.tw_Rodzaj=4)"
                Case RodzajTowarowEnum.Komplet
                    SQLW &= " AND (T.tw_Rodzaj=8)"
                Case RodzajTowarowEnum.Oplata
                    SQLW &= " AND (T.tw_Rodzaj=16)"
                Case RodzajTowarowEnum.Wszystkie
                    SQLW &= ""
            End Select
        Else
            ' With the default mask 31 this adds T.tw_Rodzaj IN (1,2,4,8,16).
            If TwDostepnyRodzaj > 0 Then SQLW &= " AND (T.tw_Rodzaj IN (" & TwDostepnyRodzajStr & "))"
        End If
        If Not cmbM_TypTw.WybranaOpcjaDowolny Then
            ' Blocked-state picker: id 1 keeps active goods (tw_Zablokowany=0) and the other
            ' option keeps blocked ones.
            SQLW &= " AND T.tw_Zablokowany=" & IIf(cmbM_TypTw.WybraneId = 1, "0", "1")
        End If

        ' The flag filter compares flg_Numer, counting goods without a flag as 0. "none" gives =0,
        ' and a chosen flag gives its number from DtFlagi: flag id 7 with number 3 gives AND
        ' ISNULL (flg_Numer,0)=3.
        If Not cmbM_Flaga.WybranaOpcjaDowolny Then
            SQLW &= " AND ISNULL (flg_Numer,0)="
            If cmbM_Flaga.WybranaOpcjaBrak Then
                SQLW &= "0"
            Else
                For Each Flg As DataRow In DtFlagi.Rows
                    If Flg("flg_id") = cmbM_Flaga.WybraneId Then
                        SQLW &= Flg("flg_Numer").ToString
                        Exit For
                    End If
                Next
            End If
        End If

        ' Group and feature filters apply only when something is chosen and "any" is not checked.
        ' The feature filter keeps goods linked to any of the chosen features.
        If opc_GrupaTw.ZaznaczoneID.Length > 0 AndAlso Not opc_GrupaTw.IsDowolneChecked Then SQLW &= " AND ISNULL (T.tw_IdGrupa,0) IN (" & opc_GrupaTw.ZaznaczoneIdSQLStr & ")"
        If opc_CechaTw.ZaznaczoneID.Length > 0 AndAlso Not opc_CechaTw.IsDowolneChecked Then SQLW &= " AND T.tw_id IN (SELECT cht_IdTowar FROM dbo.tw_CechaTw WHERE cht_IdCecha IN (" & opc_CechaTw.ZaznaczoneIdSQLStr & "))"
        ' The caller's extra condition is ANDed in as given.
        If Not String.IsNullOrEmpty(SQLWhereOpt.Trim) Then SQLW &= " AND " & SQLWhereOpt

        ' Grid events and refreshes are ignored from here until the new data is bound.
        PrgInit = False
        ' Remembers the tw_id of the current row so the cursor can return to it after reloading.
        If dgv_dok.CurrentCellAddress.X >= 0 AndAlso dgv_dok.CurrentCellAddress.Y >= 0 AndAlso dgv_dok.CurrentRow IsNot Nothing AndAlso dgv_dok.SelectedRows.Count > 0 AndAlso Not IsDBNull(dgv_dok.CurrentRow.Cells.Item("tw_id").Value) Then
            x = CInt(dgv_dok.CurrentRow.Cells.Item("tw_id").Value)
        End If

        ' The grid is detached and DtTw emptied of rows and columns before reading, so the new
        ' result is bound to an empty grid.
        dgv_dok.DataSource = Nothing
        ' the image columns added for Byte() fields under Mono go with the data source, as the grid's own do
        dgv_dok.Columns.Clear()
        DtTw.Clear()

        DtTw.Rows.Clear()
        DtTw.Columns.Clear()
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        ' Without synthetic rows the query is plain. With them it is wrapped so the union is
        ' sorted as a whole: ORDER BY Nazwa becomes ORDER BY CASE WHEN tw_Rodzaj<0 THEN tw_Rodzaj
        ' ELSE 0 END, Nazwa, so "any" (-2) comes first, then "none" (-1), then goods by name. The
        ' WHERE clause belongs to the first SELECT only, so the synthetic rows are never filtered
        ' out.
        If String.IsNullOrEmpty(sqlTwUnion) Then
            zapytanie = sqlTw & Environment.NewLine & SQLW & Environment.NewLine & sqlTwOrder
        Else
            zapytanie = "SELECT * FROM (" & Environment.NewLine & sqlTw & Environment.NewLine & SQLW & Environment.NewLine & sqlTwUnion & ") as FM " & Environment.NewLine &
                        sqlTwOrder.Replace("ORDER BY", "ORDER BY CASE WHEN tw_Rodzaj<0 THEN tw_Rodzaj ELSE 0 END,")
        End If
        If sql_Select(Form1.Myconn.SqlConn, True, DtTw, zapytanie, "Błąd przygotowania tabeli towarów", Nothing, 1500, Nothing) Then


            ' Mono binds anew, remaking the columns, when the grid's handle is made (the list is filled
            ' before it is shown), so the handle is made first
            Dim UchwytSiatki As IntPtr = dgv_dok.Handle
            dgv_dok.DataSource = DtTw
            lb_IloscTw.Text = "Ilość towarów: " & DtTw.Rows.Count.ToString("### ### ### ### ##0")

            ' Every column starts hidden and read-only. The blocks below show the wanted ones and
            ' give them consecutive DisplayIndex values from kl.
            For Each tmpColumn As DataColumn In DtTw.Columns
                ' Mono's grid makes no column for a Byte() field (.NET makes an image column)
                If dgv_dok.Columns(tmpColumn.ColumnName) Is Nothing Then dgv_dok.Columns.Add(New DataGridViewImageColumn With {.Name = tmpColumn.ColumnName, .DataPropertyName = tmpColumn.ColumnName})
                dgv_dok.Columns(tmpColumn.ColumnName).Visible = False
                dgv_dok.Columns(tmpColumn.ColumnName).ReadOnly = True
            Next
            Application.DoEvents()
            ' Fill mode shares the width left after the fixed-width tick and icon columns by
            ' FillWeight, 80 for Symbol and 120 for Nazwa.
            dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            If TwMultiWybor Then
                dgv_dok.Columns("Zaznacz").Visible = True
                dgv_dok.Columns("Zaznacz").HeaderText = "Wybierz"
                dgv_dok.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("Zaznacz").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Zaznacz").Width = 60
                ' Zaznacz is the only editable column, so ticking works by clicking its checkbox.
                dgv_dok.Columns("Zaznacz").ReadOnly = False
                dgv_dok.Columns("Zaznacz").DisplayIndex = kl
                kl += 1
            End If

            If TwStatusWidoczny Then
                dgv_dok.Columns("Status").Visible = True
                dgv_dok.Columns("Status").HeaderText = "S"
                dgv_dok.Columns("Status").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("Status").DefaultCellStyle.NullValue = Nothing
                dgv_dok.Columns("Status").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Status").Width = 30
                dgv_dok.Columns("Status").DisplayIndex = kl
                kl += 1
            End If

            If TwTypRodzajWidoczne Then
                dgv_dok.Columns("Rodzaj").Visible = True
                dgv_dok.Columns("Rodzaj").HeaderText = "Rodzaj"
                dgv_dok.Columns("Rodzaj").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("Rodzaj").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("Rodzaj").DefaultCellStyle.NullValue = Nothing
                dgv_dok.Columns("Rodzaj").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Rodzaj").Width = 40
                dgv_dok.Columns("Rodzaj").DisplayIndex = kl
                kl += 1
            End If

            dgv_dok.Columns("Symbol").Visible = True
            dgv_dok.Columns("Symbol").HeaderText = "Symbol"
            dgv_dok.Columns("Symbol").FillWeight = 80
            dgv_dok.Columns("Symbol").DisplayIndex = kl
            kl += 1

            dgv_dok.Columns("Nazwa").Visible = True
            dgv_dok.Columns("Nazwa").HeaderText = "Nazwa"
            dgv_dok.Columns("Nazwa").FillWeight = 120
            dgv_dok.Columns("Nazwa").DisplayIndex = kl
            kl += 1

            If TwGrupaWidoczna Then
                dgv_dok.Columns("Grupa").Visible = True
                dgv_dok.Columns("Grupa").HeaderText = "Grupa"
                dgv_dok.Columns("Grupa").FillWeight = 70
                dgv_dok.Columns("Grupa").DisplayIndex = kl
                kl += 1


            End If

            If TwOpisWidoczny Then
                dgv_dok.Columns("Opis").Visible = True
                dgv_dok.Columns("Opis").HeaderText = "Opis"
                dgv_dok.Columns("Opis").FillWeight = 70
                dgv_dok.Columns("Opis").DisplayIndex = kl
                kl += 1

            End If

            If TwFlagiWidoczne Then
                dgv_dok.Columns("flw").Visible = True
                dgv_dok.Columns("flw").HeaderText = "FW"
                dgv_dok.Columns("flw").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("flw").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("flw").DefaultCellStyle.NullValue = Nothing
                dgv_dok.Columns("flw").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("flw").Width = 30
                dgv_dok.Columns("flw").DisplayIndex = kl
            End If

            PrgInit = True

            ' Reapplies the search filter if the panel is open, so the new rows match the text
            ' shown.
            If PanelF8.Visible Then bt_F8_OK_Click(Nothing, Nothing)

            ' Only real goods (tw_id above 0) are restored. If the good is no longer in the list,
            ' the cursor stays where binding put it.
            If x > 0 Then
                For Each DGVRow As DataGridViewRow In dgv_dok.Rows
                    If DGVRow.Cells.Item("tw_id").Value = x Then
                        dgv_dok.CurrentCell = DGVRow.Cells("Symbol")
                        Exit For
                    End If
                Next
            End If
            ' Focus goes to the grid so keyboard search and Space work at once.
            dgv_dok.Focus()
        End If


        Me.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub
End Class
