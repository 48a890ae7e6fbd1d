' Lets the user pick one or more kh__Kontrahent records from a filterable grid in a modal dialog
' and hands them back as a list of StrKhResult. GTKhListInit creates a fresh form and sets
' LWinForm, then calls InitKhList, which must run before the dialog is shown: it creates the
' controls, restores saved filter choices, builds the fixed SELECT in sqlKh and does the first
' load. Each filter menu calls lk_Odswiez_LinkClicked on change, and UstawDGV turns the current
' filters into a WHERE clause, re-queries into DtKh and rebinds the grid. PrgInit is shared by all
' handlers and is False while a reload is under way, so events raised by rebinding are ignored.
' bt_Ok_Click copies the ticked rows (multi mode) or the highlighted row (single mode) into
' ZaznaczoneKh, and the filter choices are saved to the registry when the form closes.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

''' <summary>
''' Used through GTKhListInit, which builds a new instance for each call. The ticks live in the
''' Zaznacz field of DtKh, and UstawDGV reloads that field as 0, so any filter change or refresh
''' clears every tick.
''' </summary>
Public Class fm_KhList

  ''' <summary>
  ''' InitKhList copies the value into KhDostepnyRodzaj (0, 1 or 2). That number limits which
  ''' options the Rodzaj menu offers and, when that menu is on "any", adds a kh_Rodzaj condition in
  ''' UstawDGV.
  ''' </summary>
  Public Enum RodzajKontrahentowEnum As Integer
    OdbirocyDostawcy = 0
    Dostawcy = 1
    Odbiorcy = 2
  End Enum

  ''' <summary>
  ''' One entry per chosen record, filled in bt_Ok_Click from either a DtKh row or a grid row.
  ''' KhOsoba is False when kh_Typ is 0 and True otherwise. DBNull text fields become "" and a
  ''' DBNull group becomes 0. khIloscWys holds the WysylkaIlosc count, which is the number of logged
  ''' sends for LIdKomunikatu.
  ''' </summary>
  Public Structure StrKhResult
    Public KhId As Integer
    Public KhOsoba As Boolean
    Public KhRodzaj As Integer
    Public khSymbol As String
    Public khNazwa As String
    Public khNazwaPelna As String
    Public khNIP As String
    Public khMiasto As String
    Public khIloscWys As String
    Public khIdGrupy As Integer
    Public khEmailGlowny As String
    Public khEmailReszta As String
    Public khEmailPole As String
  End Structure

  ''' <summary>
  ''' Filled only by bt_Ok_Click and emptied on cancel. GTKhListInit returns it only when WynikOK is
  ''' True.
  ''' </summary>
  Friend ZaznaczoneKh As New List(Of StrKhResult)
  Friend WynikOK As Boolean = False

  ''' <summary>
  ''' Taken from the caller and opened in InitKhList if needed. The group and feature pickers get
  ''' this connection, while the grid query and the flag list use Form1.Myconn.SqlConn.
  ''' </summary>
  Private MySqlConn As SqlConnection

  ''' <summary>
  ''' The grid's data source. Its columns are dropped and rebuilt on every UstawDGV call. Its
  ''' DefaultView.RowFilter carries the F8 search, and the "all / none / invert" actions read that
  ''' filter.
  ''' </summary>
  Private DtKh As New DataTable
  ''' <summary>
  ''' Flags of group 18 loaded by ZaladujFlagi. UstawDGV uses the table to turn the flg_id chosen in
  ''' the flag menu into the flg_Numer it compares against.
  ''' </summary>
  Private DtFlagi As New DataTable

  ''' <summary>
  ''' Filter menus. Each is bound to a link label in InitKhList and given lk_Odswiez_LinkClicked as
  ''' its change callback, so picking any option reloads the grid.
  ''' </summary>
  Private ReadOnly cmbM_Flaga As New ComboMenuBox
  Private ReadOnly cmbM_RodzajKh As New ComboMenuBox
  Private ReadOnly cmbM_TypKh As New ComboMenuBox
  Private ReadOnly cmbM_StatusKh As New ComboMenuBox
  Private ReadOnly cmbM_ZgodaMark As New ComboMenuBox
  Private ReadOnly cmbM_Przetwaz As New ComboMenuBox
  Private ReadOnly cmbM_ZgodaEm As New ComboMenuBox
  Private ReadOnly cmbM_WyslaneInfo As New ComboMenuBox
  ''' <summary>
  ''' Range for the last-turnover date. When it is unbounded (DataDowolna), no date condition is
  ''' added.
  ''' </summary>
  Private ReadOnly cmbM_ObrotData As New GT_WyborDaty
  ''' <summary>
  ''' Multi-choice pickers filled from sl_GrupaKh and sl_CechaKh. Their chosen ids go into IN (...)
  ''' lists in UstawDGV.
  ''' </summary>
  Private ReadOnly opc_GrupaKh As New Wybor_Opcji
  Private ReadOnly opc_CechaKh As New Wybor_Opcji

  ''' <summary>
  ''' Set through its backing field in GTKhListInit from the form's checkbox after the dialog ends.
  ''' It is set on the instance GTKhListInit was called on, not on the dialog instance, and it is
  ''' set whether the user pressed OK or cancelled.
  ''' </summary>
  Public ReadOnly Property PominKontrahentowTenSamEmail As Boolean = False

  ''' <summary>
  ''' Display switches copied in InitKhList. They decide which columns UstawDGV shows and which
  ''' CellFormatting branches run. KhStatusWidoczny is the inverse of KontrahenciAktywni, so the
  ''' status column appears only when blocked records can be listed.
  ''' </summary>
  Private KhUwagiWidoczne As Boolean = False
  Private KhStatusWidoczny As Boolean = False
  Private KhFlagiWidoczne As Boolean = False
  Private KhGrupaWidoczna As Boolean = False
  Private KhTypRodzajWidoczne As Boolean = False
  ''' <summary>
  ''' Email options. LPoleWlasneEmal is SQL expression text inserted into sqlKh as is. LIdKomunikatu
  ''' is embedded in the WI subquery to count sends of that one message; its default is -1.
  ''' </summary>
  Private LCzyEmailGlowny As Boolean = True
  Private LCzyEmailWszystkie As Boolean = False
  Private LIdKomunikatu As Integer = -1
  Private LPoleWlasneEmal As String = ""

  ''' <summary>
  ''' KhAktywni adds kh_Zablokowany=0 and KhPotencjalni=False adds kh_Potencjalny=0 to every WHERE
  ''' clause. KhMultiWybor switches ticking on and off, and KhDostepnyRodzaj is 0, 1 or 2.
  ''' </summary>
  Private KhAktywni As Boolean = False
  Private KhPotencjalni As Boolean = False
  Private KhMultiWybor As Boolean = False
  Private KhDostepnyRodzaj As Integer = 0

  ''' <summary>
  ''' sqlKh (SELECT plus joins) and sqlKhOrder are built once in InitKhList. The WHERE clause is
  ''' rebuilt on each reload. SzukajTekst is the type-ahead buffer, and SQLWhereOpt is appended
  ''' after AND.
  ''' </summary>
  Private sqlKh As String = ""
  Private SzukajTekst As String = ""
  Private sqlKhOrder As String = ""
  Private SQLWhereOpt As String = ""
  ''' <summary>
  ''' False until InitKhList succeeds and again while UstawDGV rebinds. UstawDGV and the grid
  ''' handlers return at once while it is False, so callbacks set off during setup or rebinding
  ''' cause no nested reloads.
  ''' </summary>
  Private PrgInit As Boolean = False
  Private LWinForm As Form

  ''' <summary>
  ''' FlagaImage has 101 slots: slot 0 is a blank white tile and slots 1..100 are cut from flagi.bmp
  ''' in 20 px steps. The status, type and kind arrays hold 11, 3 and 4 tiles cut in 15 px steps.
  ''' </summary>
  Private ReadOnly FlagaImage(100) As Bitmap
  Private ReadOnly khRodzajImage(3) As Bitmap
  Private ReadOnly khTypImage(2) As Bitmap
  Private ReadOnly khStatusImage(10) As Bitmap

  ''' <summary>
  ''' Time of the last handled grid key. If more than 10 s have passed, the type-ahead buffer is
  ''' dropped. The start value lies far in the past, so the first key always starts a fresh search.
  ''' </summary>
  Private KeyTime As New Date(1980, 1, 1)
  ''' <summary>
  ''' Win32 ToAscii. GetAsciiCharacter uses it to turn a virtual-key code and the current keyboard
  ''' state into a character.
  ''' </summary>
  <Runtime.InteropServices.DllImport("USER32.DLL", EntryPoint:="ToAscii", CharSet:=Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
  Public Shared Function ToAscii(ByVal uVirtKey As Integer, ByVal uScanCode As Integer, ByVal lpbKeyState() As Byte, ByVal lpChar() As Byte, ByVal uFlags As Integer) As Integer
  End Function

  ''' <summary>
  ''' Win32 GetKeyboardState, which fills a 256-byte array with the state of every key.
  ''' </summary>
  <Runtime.InteropServices.DllImport("USER32.DLL", EntryPoint:="GetKeyboardState", CharSet:=Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
  Public Shared Function GetKeyboardState(ByVal pbKeyState() As Byte) As Integer
  End Function

  ''' <summary>
  ''' LWinForm is set before InitKhList because InitKhList changes the caller's cursor. The dialog
  ''' is shown only if InitKhList returns True, so a failed init gives back an empty list without
  ''' showing anything. The form is always closed and disposed before returning.
  ''' </summary>
  Public Function GTKhListInit(WinForm As Form, SqlCon As SqlConnection, Optional RodzajKontrahentow As RodzajKontrahentowEnum = RodzajKontrahentowEnum.OdbirocyDostawcy, Optional KontrahenciAktywni As Boolean = True,
                               Optional KontrahenciPotencjalni As Boolean = False, Optional MultiWybor As Boolean = True, Optional FlagaWidoczna As Boolean = True, Optional UwagiWidoczne As Boolean = True,
                                Optional TypRodzajWidoczny As Boolean = True, Optional GrupaWidoczna As Boolean = False, Optional ByVal SQLWhereOptional As String = "", Optional ZaznaczWybranychKh As List(Of Integer) = Nothing,
                                Optional ByVal PoleWlasneEmail As String = "", Optional EmailGlowny As Boolean = True, Optional EmailWszystkie As Boolean = False,
                                Optional IdKomunikatu As Integer = -1, Optional StatusWysylkiInformacji As Integer = -1) As List(Of StrKhResult)
    Dim frmKhLista = New fm_KhList
    Dim frmKhWybor As New List(Of StrKhResult)
    frmKhLista.Icon = WinForm.Icon
    frmKhLista.LWinForm = WinForm

    If frmKhLista.InitKhList(SqlCon, RodzajKontrahentow, KontrahenciAktywni, KontrahenciPotencjalni, MultiWybor, FlagaWidoczna, UwagiWidoczne, TypRodzajWidoczny, GrupaWidoczna,
                           SQLWhereOptional, ZaznaczWybranychKh, PoleWlasneEmail, EmailGlowny, EmailWszystkie, IdKomunikatu, StatusWysylkiInformacji) Then

      frmKhLista.ShowDialog()

      ' With no OK (cancel or the window closed), frmKhWybor stays the empty list created above.
      If frmKhLista.WynikOK Then frmKhWybor = frmKhLista.ZaznaczoneKh

    End If

    ' Read before Dispose, while the checkbox still exists. If the dialog was never shown, the
    ' checkbox keeps its designer state.
    _PominKontrahentowTenSamEmail = frmKhLista.ch_kh_TenSamEmailPomin.Checked

    frmKhLista.Close()
    frmKhLista.Dispose()
    GTKhListInit = frmKhWybor

  End Function
  Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    Call MeTopMost(Me)

  End Sub
  ''' <summary>
  ''' Opens the wizard, then copies its group and feature choices into this form's pickers and
  ''' resets the turnover range to unbounded. The other filters keep their values. PrgInit is held
  ''' False meanwhile, so the three change callbacks do not each reload, and a single UstawDGV
  ''' follows. Every reloaded row whose kh_id is in the wizard's DtDane is then ticked; for example,
  ''' wizard ids {12, 40} tick only those of the two present in the grid.
  ''' </summary>
  Private Sub bt_Kreator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_Kreator.Click
    Dim frmAutoKontrahnci = New fm_KreatorWyboruKh
    Dim IdKH As Integer

    Call frmAutoKontrahnci.ShowDialog(Me)
    PrgInit = False
    opc_GrupaKh.ZaznaczID(frmAutoKontrahnci.opc_GrupaKh.ZaznaczoneID)
    opc_CechaKh.ZaznaczID(frmAutoKontrahnci.opc_CechaKh.ZaznaczoneID)
    cmbM_ObrotData.ZmienOkresWyswietlany(enumWyborDatyOkresy.Nieokreslony, Nothing, Nothing, True)
    PrgInit = True

    Call UstawDGV()

    ' Nested scan: for each wizard row, the grid is searched until the first matching kh_id. Ids
    ' missing from the grid are skipped.
    For Each RowKh As DataRow In frmAutoKontrahnci.DtDane.Rows
      IdKH = RowKh("kh_id")
      For Each RowDgv As DataGridViewRow In dgv_dok.Rows
        If RowDgv.Cells("kh_id").Value = IdKH Then
          RowDgv.Cells("Zaznacz").Value = True
          Exit For
        End If
      Next
    Next
    ' Column index 0 is Zaznacz because it is the first field of the SELECT, so this repaints
    ' every tick cell.
    For i As Integer = 0 To dgv_dok.Rows.Count - 1
      dgv_dok.UpdateCellValue(0, i)
    Next
    frmAutoKontrahnci.Close()
    frmAutoKontrahnci.Dispose()

  End Sub
  ''' <summary>
  ''' Multi mode returns every ticked DtKh row. Single mode returns the first highlighted grid row,
  ''' unless its kh_id is DBNull. WynikOK is set even when the list ends up empty, for example when
  ''' nothing is highlighted in single mode.
  ''' </summary>
  Private Sub bt_Ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_Ok.Click
    Dim StrKh As StrKhResult

    ZaznaczoneKh.Clear()
    If KhMultiWybor Then
      ' This goes through the table rather than the grid. Every ticked row is returned, whether or
      ' not it passes the current RowFilter. A tick set in code on the current row (the wizard's)
      ' is an open edit of that row under Mono until the edit is ended.
      Me.BindingContext(DtKh).EndCurrentEdit()
      ' DataTable.Select on the bit field Zaznacz. It searches the whole table, not just the rows
      ' visible under the F8 filter.
      Dim SelectedRows = DtKh.Select("Zaznacz=1")
      For Each RowKh As DataRow In SelectedRows

        StrKh = New StrKhResult With {.KhId = RowKh("kh_id"), .KhOsoba = IIf(RowKh("kh_Typ") = 0, 0, 1), .KhRodzaj = RowKh("kh_Rodzaj"), .khIdGrupy = IIf(IsDBNull(RowKh("kh_IdGrupa")), 0, RowKh("kh_IdGrupa")),
                                      .khNazwa = IIf(IsDBNull(RowKh("Nazwa")), "", RowKh("Nazwa")), .khNazwaPelna = IIf(IsDBNull(RowKh("NazwaP")), "", RowKh("NazwaP")),
                                      .khNIP = IIf(IsDBNull(RowKh("NIP")), "", RowKh("NIP")), .khSymbol = IIf(IsDBNull(RowKh("Symbol")), "", RowKh("Symbol")),
                                      .khMiasto = IIf(IsDBNull(RowKh("Miasto")), "", RowKh("Miasto")),
                                      .khIloscWys = IIf(IsDBNull(RowKh("WysylkaIlosc")), "", RowKh("WysylkaIlosc")),
                                      .khEmailGlowny = IIf(IsDBNull(RowKh("KhEmailGlowny")), "", RowKh("KhEmailGlowny")),
                                      .khEmailPole = IIf(IsDBNull(RowKh("KhPoleEmail")), "", RowKh("KhPoleEmail")),
                                      .khEmailReszta = IIf(IsDBNull(RowKh("EmailDodatk")), "", RowKh("EmailDodatk"))}
        ZaznaczoneKh.Add(StrKh)
      Next
    Else
      ' In single mode, InitKhList sets MultiSelect to False, so at most one row can be
      ' highlighted here.
      If dgv_dok.SelectedRows.Count > 0 Then
        If Not IsDBNull(dgv_dok.SelectedRows(0).Cells("kh_id").Value) Then

          Dim row = dgv_dok.SelectedRows(0)
          StrKh = New StrKhResult With {.KhId = row.Cells("kh_id").Value, .KhOsoba = IIf(row.Cells("kh_Typ").Value = 0, 0, 1), .KhRodzaj = row.Cells("kh_Rodzaj").Value, .khIdGrupy = IIf(IsDBNull(row.Cells("kh_IdGrupa").Value), 0, row.Cells("kh_IdGrupa").Value),
                                      .khNazwa = IIf(IsDBNull(row.Cells("Nazwa").Value), "", row.Cells("Nazwa").Value.ToString), .khNazwaPelna = IIf(IsDBNull(row.Cells("NazwaP").Value), "", row.Cells("NazwaP").Value.ToString),
                                      .khNIP = IIf(IsDBNull(row.Cells("NIP").Value), "", row.Cells("NIP").Value.ToString),
                                      .khSymbol = IIf(IsDBNull(row.Cells("Symbol").Value), "", row.Cells("Symbol").Value.ToString),
                                      .khMiasto = IIf(IsDBNull(row.Cells("Miasto").Value), "", row.Cells("Miasto").Value),
                                      .khIloscWys = IIf(IsDBNull(row.Cells("WysylkaIlosc").Value), "", row.Cells("WysylkaIlosc").Value),
                                      .khEmailGlowny = IIf(IsDBNull(row.Cells("KhEmailGlowny").Value), "", row.Cells("KhEmailGlowny").Value),
                                      .khEmailPole = IIf(IsDBNull(row.Cells("KhPoleEmail").Value), "", row.Cells("KhPoleEmail").Value),
                                      .khEmailReszta = IIf(IsDBNull(row.Cells("EmailDodatk").Value), "", row.Cells("EmailDodatk").Value)}
          ZaznaczoneKh.Add(StrKh)
        End If
      End If
    End If
    WynikOK = True
    Me.Close()
  End Sub
  ''' <summary>
  ''' Clears any earlier result so that GTKhListInit returns nothing.
  ''' </summary>
  Private Sub bt_Anuluj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_Anuluj.Click
    ZaznaczoneKh.Clear()
    WynikOK = False
    Me.Close()

  End Sub
  ''' <summary>
  ''' F8 opens or closes the search panel. While the panel is open, CancelButton is removed so that
  ''' Escape in tx_F8 closes only the panel (handled in tx_F8's KeyDown) and not the dialog. F5
  ''' reloads from the database.
  ''' </summary>
  Private Sub fm_WyborPozycjiDodanie_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

    If e.KeyCode = Keys.F8 Then
      If PanelF8.Visible Then
        bt_F8_Zamknij_Click(Nothing, Nothing)
      Else
        PanelF8.Visible = True
        tx_F8.Focus()
        tx_F8.SelectAll()
        Me.CancelButton = Nothing
      End If
    End If
    If e.KeyCode = Keys.F5 Then lk_Odswiez_LinkClicked(Nothing, Nothing)
  End Sub
  ''' <summary>
  ''' Also the change callback of every filter control. It does nothing before init ends or while a
  ''' reload is running.
  ''' </summary>
  Private Sub lk_Odswiez_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lk_Odswiez.LinkClicked

    If PrgInit Then Call UstawDGV()

  End Sub
  ''' <summary>
  ''' Clears the search text and the row filter but leaves the panel open.
  ''' </summary>
  Private Sub tx_F8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_F8_Czysc.Click
    tx_F8.Text = ""
    DtKh.DefaultView.RowFilter = ""
  End Sub
  ''' <summary>
  ''' Enter applies the search and Escape closes the panel. SuppressKeyPress keeps the key from
  ''' reaching the text box and the form, so Escape does not also trigger a CancelButton.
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
    ' Filters DtKh's view in memory, without a query. A row stays when any of Symbol, Nazwa, Adres
    ' or Miasto contains the trimmed text; for example "abc" keeps rows with "xabcx" in any of
    ' those columns. UstawDGV applies it again after each reload while the panel is visible.
    DtKh.DefaultView.RowFilter = "Symbol Like '%" + str2sql(tx_F8.Text.Trim()) + "%' OR Nazwa LIKE '%" + str2sql(tx_F8.Text.Trim()) + "%' OR Adres LIKE '%" + str2sql(tx_F8.Text.Trim()) + "%' OR Miasto LIKE '%" + str2sql(tx_F8.Text.Trim()) + "%'"
  End Sub
  ''' <summary>
  ''' In multi mode a double-click inverts the tick of the highlighted rows; in single mode it
  ''' confirms like OK. Header cells (index -1) and rows with a DBNull Symbol are ignored.
  ''' </summary>
  Private Sub dgv_dok_DblClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseDoubleClick
    If Not PrgInit Then Exit Sub
    If e.RowIndex < 0 Then Exit Sub
    If e.ColumnIndex < 0 Then Exit Sub

    If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("Symbol").Value) Then
      If KhMultiWybor Then
        WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
      Else
        bt_Ok_Click(Nothing, Nothing)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Multi mode only: a click in column index 0 (Zaznacz) inverts the ticks of all highlighted rows
  ''' through dgv_dok_UstawWybrane.
  ''' </summary>
  Private Sub dgv_dok_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseClick
    If Not KhMultiWybor Then Exit Sub

    If Not PrgInit Then Exit Sub
    If e.RowIndex < 0 Then Exit Sub
    If e.ColumnIndex <> 0 Then Exit Sub
    If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("Symbol").Value) Then
      WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
    End If


  End Sub
  ''' <summary>
  ''' Any mouse click in the grid abandons the type-ahead search and hides its label.
  ''' </summary>
  Private Sub dgv_dok_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgv_dok.MouseClick
    lb_Tekst.Text = ""
    lb_Tekst.Visible = False
    SzukajTekst = ""
  End Sub


  ''' <summary>
  ''' The key state is read at call time, so Shift and similar keys held down change the result.
  ''' When ToAscii does not give exactly one character, the default Char is returned.
  ''' </summary>
  Public Shared Function GetAsciiCharacter(uVirtKey As Integer) As Char
    Dim KeyState(255) As Byte
    GetKeyboardState(KeyState)
    Dim returnValue(1) As Byte
    If ToAscii(uVirtKey, 0, KeyState, returnValue, 0) = 1 Then
      Return Convert.ToChar(returnValue(0))
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Updates the type-ahead buffer from one key. Accepted keys are letters, digits, Space,
  ''' Backspace, OEM codes 186..192 and 219..222, Shift and Alt; any other key empties the buffer
  ''' and leaves e unhandled. Alt with A, C, E, L, N, O, S, Z or X adds the matching Polish capital,
  ''' so Alt+L then O gives "ŁO". Accepted keys are marked handled so the grid does not act on them
  ''' too.
  ''' </summary>
  Public Shared Sub ObsluzKlawiszKeyDown(ByRef e As KeyEventArgs,
                                            ByRef SzukajTekst As String)

    '=== TYLKO ZNAKI DLA FILTRÓW AUTOMATYCZNYCH

    If Not (((e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z) Or
            (e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9) Or
             e.KeyCode = Keys.Space Or
             e.KeyCode = Keys.Back Or
            (e.KeyCode >= 186 And e.KeyCode <= 192) Or
             e.KeyCode = Keys.ShiftKey Or
             e.KeyCode = Keys.Menu) OrElse
            (e.KeyCode >= 219 AndAlso e.KeyCode <= 222)) Then
      SzukajTekst = ""
      Exit Sub
    End If
    '=======================================================================

    Select Case e.KeyCode
      '=== KONWERSJA ZNAKÓW NARODOWYCH
      Case Keys.Back
        ' Backspace drops the last character and does nothing on an empty buffer.
        If SzukajTekst.Length > 0 Then SzukajTekst = Microsoft.VisualBasic.Left(SzukajTekst, SzukajTekst.Length - 1)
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
      '=== OBSŁUGA NIEPOZĄDANYCH MODYFIKATORÓW
      Case Keys.ShiftKey
      Case Keys.Menu
      '=== POZOSTAŁE ZNAKI NIENARODOWE - KONWERSJA
      Case Else
        ' Digits, Space and OEM punctuation come through ToAscii and are upper-cased to match the
        ' letter branches.
        SzukajTekst &= GetAsciiCharacter(CInt(e.KeyCode)).ToString.ToUpper
    End Select
    e.Handled = True
  End Sub
  ''' <summary>
  ''' Space (multi mode, and only with an empty buffer) inverts the ticks, Enter (single mode)
  ''' confirms, and Home and End jump to the first or last row. Each of these ends the search. Any
  ''' other key extends the buffer and moves to the first row whose sorted column starts with it;
  ''' with no sort, Symbol is searched. For example, sorted by Miasto and typing K then R shows
  ''' "Szukaj (Miasto): KR" and lands on the first row whose Miasto begins with KR.
  ''' </summary>
  Private Sub dgv_dok_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgv_dok.KeyDown

    Dim gfsKolumna As String
    Dim PanelDokCaptionText As String
    Dim DoBreak As Boolean = False

    If Not PrgInit Then Exit Sub
    If KhMultiWybor Then
      ' With text in the buffer, Space is passed on and becomes part of the search text instead.
      If e.KeyCode = Keys.Space AndAlso String.IsNullOrEmpty(SzukajTekst) Then
        WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
        DoBreak = True
      End If
    Else
      If e.KeyCode = Keys.Enter Then
        bt_Ok_Click(Nothing, Nothing)
        DoBreak = True
      End If
    End If

    If e.KeyCode = Keys.Home AndAlso dgv_dok.Rows.Count > 0 Then
      dgv_dok.CurrentCell = dgv_dok.Rows(0).Cells("Symbol")
      DoBreak = True
    End If
    If e.KeyCode = Keys.End AndAlso dgv_dok.Rows.Count > 0 Then
      dgv_dok.CurrentCell = dgv_dok.Rows(dgv_dok.Rows.Count - 1).Cells("Symbol")
      DoBreak = True
    End If

    If DoBreak Then
      e.Handled = True
      SzukajTekst = ""
      KeyTime = Date.Now
      Exit Sub
    End If
    ' A pause of more than 10 seconds starts a new search.
    If (Date.Now - KeyTime).TotalSeconds > 10 Then SzukajTekst = ""

    ObsluzKlawiszKeyDown(e, SzukajTekst)
    KeyTime = Date.Now

    '=== LOKALIZACJA NA RODZAJU SORTOWANIA
    If String.IsNullOrEmpty(SzukajTekst) Then
      lb_Tekst.Text = ""
      lb_Tekst.Visible = False
    Else
      If Not dgv_dok.SortedColumn Is Nothing Then
        gfsKolumna = dgv_dok.SortedColumn.Name

        ' Column names match DtKh field names. Sorting by any other column turns off the search
        ' and hides the label.
        Select Case gfsKolumna.ToUpper
          Case "NAZWA",
               "ADRES",
               "MIASTO",
               "NIP",
               "SYMBOL" : PanelDokCaptionText = "Szukaj (" & gfsKolumna & "): " & SzukajTekst
          Case Else : PanelDokCaptionText = "" : gfsKolumna = ""
        End Select
      Else
        gfsKolumna = "Symbol"
        PanelDokCaptionText = "Szukaj (Symbol): " & SzukajTekst
      End If

      If Not String.IsNullOrEmpty(gfsKolumna) Then
        lb_Tekst.Text = PanelDokCaptionText
        lb_Tekst.Visible = True

        ' Both sides are upper-cased and compared on the first n characters, so the match is a
        ' case-insensitive prefix match. Rows are tried in display order, and the first hit wins.
        SzukajTekst = SzukajTekst.ToUpper
        For i As Integer = 0 To dgv_dok.Rows.Count - 1
          If Microsoft.VisualBasic.Left(dgv_dok.Rows(i).Cells(gfsKolumna).Value.ToString.ToUpper, SzukajTekst.Length) = SzukajTekst Then
            dgv_dok.CurrentCell = dgv_dok.Rows(i).Cells(gfsKolumna)
            Exit For
          End If
        Next i
      Else
        lb_Tekst.Text = ""
        lb_Tekst.Visible = False
      End If
    End If

  End Sub
  ''' <summary>
  ''' Closing the panel removes the filter, so every row shows again. It also gives focus back to
  ''' the grid and restores bt_Anuluj as the Escape target.
  ''' </summary>
  Private Sub bt_F8_Zamknij_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_F8_Zamknij.Click
    DtKh.DefaultView.RowFilter = ""
    PanelF8.Visible = False
    dgv_dok.Focus()
    Me.CancelButton = bt_Anuluj
  End Sub
  ''' <summary>
  ''' Opens the tick menu just below the link.
  ''' </summary>
  Private Sub lk_Zaznacz_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lk_ZaznaczKh.LinkClicked
    Dim lk As LinkLabel = sender

    CMnu_Zaznacz.Show(lk, 0, lk.Height)
  End Sub

  ''' <summary>
  ''' The "all", "none" and "invert" actions act on every DtKh row that passes the current F8
  ''' filter, not only on the highlighted rows.
  ''' </summary>
  Private Sub ZaznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItem.Click
    dgv_dok_UstawAll(False, True)
  End Sub

  Private Sub OdznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdznaczWszystkieToolStripMenuItem.Click
    dgv_dok_UstawAll(False, False)
  End Sub

  ''' <summary>
  ''' Inverts the ticks of the highlighted rows only.
  ''' </summary>
  Private Sub WybierzZaznaczoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WybierzZaznaczoneToolStripMenuItem.Click
    dgv_dok_UstawWybrane(True, True)
  End Sub
  ''' <summary>
  ''' The Status, Typ, Rodzaj and flw columns come from the SELECT as null image placeholders. Their
  ''' pictures and tooltips are supplied here from the tile arrays for each cell as it is painted.
  ''' </summary>
  Private Sub dgv_dok_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_dok.CellFormatting
    Dim row As DataGridViewRow
    Dim FlagaKomentarz As String = ""
    Dim StatusId As Integer
    Dim TextTooltip As String = ""

    If e.ColumnIndex = dgv_dok.Columns("flw").Index Then
      row = dgv_dok.Rows(e.RowIndex)

      ' flg_Numer is -1 when the record has no flag, so only real flags get a picture. The index
      ' is taken Mod 100; for example, number 7 uses FlagaImage(7). The tooltip is the flag
      ' value's comment when it is non-empty, otherwise the flag's text.
      If Not IsDBNull(row.Cells("flg_Numer").Value) AndAlso row.Cells("flg_Numer").Value > 0 Then
        e.Value = FlagaImage(dgv_dok.Rows(e.RowIndex).Cells("flg_Numer").Value Mod 100)

        FlagaKomentarz = row.Cells("flg_Text").Value.ToString.Trim
        If Not IsDBNull(row.Cells("flg_Komentarz").Value) AndAlso Not String.IsNullOrEmpty(row.Cells("flg_Komentarz").Value) Then
          FlagaKomentarz = row.Cells("flg_Komentarz").Value.ToString.Trim
        End If
      End If
      row.Cells(e.ColumnIndex).ToolTipText = FlagaKomentarz

    End If

    ' A blocked record gets status tile 2 and the tooltip "Zablokowany"; all others get tile 0
    ' with no tooltip.
    If KhStatusWidoczny AndAlso e.ColumnIndex = dgv_dok.Columns("Status").Index Then
      row = dgv_dok.Rows(e.RowIndex)

      If Not IsDBNull(row.Cells("kh_Zablokowany").Value) AndAlso row.Cells("kh_Zablokowany").Value Then
        TextTooltip = "Zablokowany"
        StatusId = 2
      Else
        TextTooltip = ""
        StatusId = 0
      End If
      e.Value = khStatusImage(StatusId)
      dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = TextTooltip
    End If

    If KhTypRodzajWidoczne AndAlso e.ColumnIndex = dgv_dok.Columns("Typ").Index Then
      row = dgv_dok.Rows(e.RowIndex)
      TextTooltip = ""
      StatusId = 0

      ' kh_Typ 0 or 1 picks that tile; any other value falls back to tile 0.
      If Not IsDBNull(row.Cells("kh_Typ").Value) AndAlso row.Cells("kh_Typ").Value >= 0 AndAlso row.Cells("kh_Typ").Value < 2 Then
        StatusId = row.Cells("kh_Typ").Value

      End If
      e.Value = khTypImage(StatusId)
      dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = TextTooltip
    End If

    If KhTypRodzajWidoczne AndAlso e.ColumnIndex = dgv_dok.Columns("Rodzaj").Index Then
      row = dgv_dok.Rows(e.RowIndex)

      StatusId = 0

      If Not IsDBNull(row.Cells("kh_Rodzaj").Value) AndAlso row.Cells("kh_Rodzaj").Value >= 0 AndAlso row.Cells("kh_Typ").Value < 3 Then
        StatusId = row.Cells("kh_Rodzaj").Value
        ' Values 0, 1 and 2 pick both the tile and the tooltip text. Any other value keeps tile 0
        ' and the tooltip stays empty.
        Select Case StatusId
          Case 0 : TextTooltip = "Rodzaj: Dostawcy/Odbiorcy"
          Case 1 : TextTooltip = "Rodzaj: Dostawcy"
          Case 2 : TextTooltip = "Rodzaj: Odbiorcy"
        End Select
      End If

      e.Value = khRodzajImage(StatusId)
      dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = TextTooltip
    End If
    ' An image cell with no picture is drawn empty (Mono cannot convert a null to an image).
    If TypeOf dgv_dok.Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso (e.Value Is Nothing OrElse IsDBNull(e.Value)) Then e.Value = Nothing : e.FormattingApplied = True



  End Sub

  ''' <summary>
  ''' Saves the filter choices under the keys that InitKhList reads next time. The sent-info filter
  ''' and the turnover range are not stored: InitKhList sets them from its argument and to
  ''' unbounded.
  ''' </summary>
  Private Sub fm_GTDokList_Close(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
    Form1.SetRegData("KhMailStatus", cmbM_StatusKh.WybraneId)
    Form1.SetRegData("KhMailTyp", cmbM_TypKh.WybraneId)
    Form1.SetRegData("KhMailRodzaj", cmbM_RodzajKh.WybraneId)
    Form1.SetRegData("KhMailGrupa", opc_GrupaKh.ZaznaczoneIdStrToSplit)
    Form1.SetRegData("KhMailCecha", opc_CechaKh.ZaznaczoneIdStrToSplit)
    Form1.SetRegData("KhMailFlaga", cmbM_Flaga.WybraneId)
    Form1.SetRegData("KhMailZgodaM", cmbM_ZgodaMark.WybraneId)
    Form1.SetRegData("KhMailZgodaE", cmbM_ZgodaEm.WybraneId)
    Form1.SetRegData("KhMailPrzetwDanych", cmbM_Przetwaz.WybraneId)
  End Sub


  ''' <summary>
  ''' Steps run in a fixed order, and each filter step runs only while Rtv is still True, so the
  ''' first failure skips the rest and the grid is not loaded. InitializeComponent runs even after a
  ''' connection failure. The caller's cursor shows waiting until the end.
  ''' </summary>
  Public Function InitKhList(ByVal SqlCon As SqlConnection, Optional RodzajKontrahentow As RodzajKontrahentowEnum = RodzajKontrahentowEnum.OdbirocyDostawcy, Optional KontrahenciAktywni As Boolean = True,
                             Optional KontrahenciPotencjalni As Boolean = False, Optional MultiWybor As Boolean = True, Optional FlagaWidoczna As Boolean = True, Optional UwagiWidoczne As Boolean = True,
                              Optional TypRodzajWidoczny As Boolean = True, Optional GrupaWidoczna As Boolean = False, Optional ByVal SQLWhereOptional As String = "", Optional ZaznaczWybranychKh As List(Of Integer) = Nothing,
                              Optional ByVal KhPoleWlasneEmail As String = "", Optional KhCzyEmailGlowny As Boolean = True, Optional KhCzyWszystkieEmaile As Boolean = False,
                                Optional IdKomunikatu As Integer = -1, Optional StatusWysylkiInformacji As Integer = -1) As Boolean

    Dim Rtv As Boolean = True
    ' Saved menu ids. Only values above 0 are restored; anything else selects "any".
    Dim RegStatusV As Integer = Form1.GetRegData("KhMailStatus")
    Dim RegRodzajV As Integer = Form1.GetRegData("KhMailRodzaj")
    Dim RegTypV As Integer = Form1.GetRegData("KhMailTyp")
    Dim RegGrupaV As String = Form1.GetRegDataStr("KhMailGrupa")
    Dim RegCechaV As String = Form1.GetRegDataStr("KhMailCecha")
    Dim RegFlagaV As Integer = Form1.GetRegData("KhMailFlaga")
    Dim RegZgodaMV As Integer = Form1.GetRegData("KhMailZgodaM")
    Dim RegZgodaEV As Integer = Form1.GetRegData("KhMailZgodaE")
    Dim RegZgodaDV As Integer = Form1.GetRegData("KhMailPrzetwDanych")

    MySqlConn = SqlCon

    ' Opens the caller's connection only when it is not already open. A failure is reported and
    ' makes the function return False.
    Try
      If MySqlConn.State <> ConnectionState.Open Then
        MySqlConn.Open()
      End If
    Catch ex As Exception
      blad("Błąd otwarcia połacznia SQL", ex, Nothing, Nothing)
      Rtv = False
    End Try
    LWinForm.Cursor = Cursors.WaitCursor
    Application.DoEvents()
    InitializeComponent()

    KhUwagiWidoczne = UwagiWidoczne
    KhStatusWidoczny = Not KontrahenciAktywni
    KhGrupaWidoczna = GrupaWidoczna
    KhTypRodzajWidoczne = TypRodzajWidoczny
    KhFlagiWidoczne = FlagaWidoczna
    KhAktywni = KontrahenciAktywni
    KhPotencjalni = KontrahenciPotencjalni
    LPoleWlasneEmal = KhPoleWlasneEmail
    LCzyEmailGlowny = KhCzyEmailGlowny
    LCzyEmailWszystkie = KhCzyWszystkieEmaile
    If LCzyEmailGlowny OrElse LCzyEmailWszystkie Then LCzyEmailGlowny = LCzyEmailGlowny
    dgv_dok.MultiSelect = MultiWybor
    ' The enum values 0, 1 and 2 are copied unchanged into KhDostepnyRodzaj.
    Select Case RodzajKontrahentow
      Case RodzajKontrahentowEnum.OdbirocyDostawcy : KhDostepnyRodzaj = 0
      Case RodzajKontrahentowEnum.Dostawcy : KhDostepnyRodzaj = 1
      Case RodzajKontrahentowEnum.Odbiorcy : KhDostepnyRodzaj = 2
    End Select

    KhMultiWybor = MultiWybor
    ' The tick link and the grid's context menu exist only in multi mode.
    If MultiWybor Then
      lk_ZaznaczKh.Visible = True
      dgv_dok.ContextMenuStrip = CMnu_Zaznacz
    Else
      lk_ZaznaczKh.Visible = False
      dgv_dok.ContextMenuStrip = Nothing
    End If
    SQLWhereOpt = SQLWhereOptional

    '========================================================================================================================
    If Rtv = True Then Rtv = LoadImagesFlagaStatus()

    ' In UstawDGV, id 1 means kh_Osoba=0 and id 2 means kh_Osoba=1.
    If Rtv = True Then Rtv = cmbM_TypKh.Init(lk_typ, True, "(dowolny)", False, "", False)
    If Rtv = True Then cmbM_TypKh.Dodaj("Firma", 1, False, Nothing, "")
    If Rtv = True Then cmbM_TypKh.Dodaj("Osoba", 2, False, Nothing, "")

    If Rtv = True Then If RegTypV > 0 Then cmbM_TypKh.WybierzOpcjeID(RegTypV) Else cmbM_TypKh.WybierzDowolny()
    If Rtv = True Then cmbM_TypKh.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    ' In UstawDGV, id 1 means kh_Zablokowany=0 and id 2 means kh_Zablokowany=1.
    If Rtv = True Then Rtv = cmbM_StatusKh.Init(lk_Aktywny, True, "(dowolny)", False, "", False)
    If Rtv = True Then cmbM_StatusKh.Dodaj("Aktywny", 1, False, Nothing, "")
    If Rtv = True Then cmbM_StatusKh.Dodaj("Nieaktywny", 2, False, Nothing, "")

    If Rtv = True Then If RegStatusV > 0 Then cmbM_StatusKh.WybierzOpcjeID(RegStatusV) Else cmbM_StatusKh.WybierzDowolny()
    If Rtv = True Then cmbM_StatusKh.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    ' UstawDGV maps these ids to kh_Rodzaj sets: 1 is {0}, 2 is {0,1}, 3 is {0,2}, 4 is {1} and 5
    ' is {2}. Options that fall outside the caller's allowed kind are left out; for Odbiorcy (2),
    ' only ids 1, 3 and 5 are offered.
    If Rtv = True Then Rtv = cmbM_RodzajKh.Init(lk_Rodzaj, True, "(dowolny)", False, "", False)
    If Rtv = True Then
      cmbM_RodzajKh.Dodaj("Dostawcy/Odbiorcy", 1, False, Nothing, "")
      If KhDostepnyRodzaj = 0 Or KhDostepnyRodzaj = 1 Then cmbM_RodzajKh.Dodaj("Wszyscy Dostawcy", 2, False, Nothing, "")
      If KhDostepnyRodzaj = 0 Or KhDostepnyRodzaj = 2 Then cmbM_RodzajKh.Dodaj("Wszyscy Odbiorcy", 3, False, Nothing, "")
      If KhDostepnyRodzaj = 0 Or KhDostepnyRodzaj = 1 Then cmbM_RodzajKh.Dodaj("Tylko Dostawcy", 4, False, Nothing, "")
      If KhDostepnyRodzaj = 0 Or KhDostepnyRodzaj = 2 Then cmbM_RodzajKh.Dodaj("Tylko Odbiorcy", 5, False, Nothing, "")

      If RegRodzajV > 0 Then cmbM_RodzajKh.WybierzOpcjeID(RegRodzajV) Else cmbM_RodzajKh.WybierzDowolny()
      cmbM_RodzajKh.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)
    End If

    If Rtv = True Then Rtv = cmbM_ZgodaEm.Init(lk_ZgodaEmail, True, "(dowolny)", False, "", False)
    ' UstawDGV reads id 1 as consent given and id 2 as no consent. The two marketing and
    ' data-processing menus below use the same ids.
    If Rtv = True Then cmbM_ZgodaEm.Dodaj(New String() {"Wyrażona", "Brak zgody"}, 1, -2)
    If Rtv = True Then If RegZgodaEV > 0 Then cmbM_ZgodaEm.WybierzOpcjeID(RegZgodaEV) Else cmbM_ZgodaEm.WybierzDowolny()
    If Rtv = True Then cmbM_ZgodaEm.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    If Rtv = True Then Rtv = cmbM_ZgodaMark.Init(lk_ZgodaMark, True, "(dowolny)", False, "", False)
    If Rtv = True Then cmbM_ZgodaMark.Dodaj(New String() {"Wyrażona", "Brak zgody"}, 1, -2)
    If Rtv = True Then If RegZgodaMV > 0 Then cmbM_ZgodaMark.WybierzOpcjeID(RegZgodaMV) Else cmbM_ZgodaMark.WybierzDowolny()
    If Rtv = True Then cmbM_ZgodaMark.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    If Rtv = True Then
      Rtv = cmbM_ObrotData.Init(lk_Obrot, enumWyborDatyOkresy.Nieokreslony)
      If Rtv = True Then cmbM_ObrotData.DodajUruchomienieProceduryPoZmianieDaty(AddressOf lk_Odswiez_LinkClicked)
    End If

    If Rtv = True Then Rtv = cmbM_WyslaneInfo.Init(lk_WyslaneInfo, True, "(dowolny)", False, "", False)
    If Rtv = True Then cmbM_WyslaneInfo.Dodaj(New String() {"Wysłana", "Niewysłana"}, 1, -2)
    ' An argument below 1 selects "any". Otherwise that id is chosen, falling back to "any" when
    ' it is not in the menu. Id 1 keeps records with at least one logged send and id 2 keeps those
    ' with none.
    If Rtv = True Then If StatusWysylkiInformacji < 1 Then cmbM_WyslaneInfo.WybierzDowolny() Else If Not cmbM_WyslaneInfo.WybierzOpcjeID(StatusWysylkiInformacji) Then cmbM_WyslaneInfo.WybierzDowolny()
    If Rtv = True Then cmbM_WyslaneInfo.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    If Rtv = True Then Rtv = cmbM_Przetwaz.Init(lk_ZgodaDaneO, True, "(dowolny)", False, "", False)
    If Rtv = True Then cmbM_Przetwaz.Dodaj(New String() {"Wyrażona", "Brak zgody"}, 1, -2)
    If Rtv = True Then If RegZgodaDV > 0 Then cmbM_Przetwaz.WybierzOpcjeID(RegZgodaDV) Else cmbM_Przetwaz.WybierzDowolny()
    If Rtv = True Then cmbM_Przetwaz.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    '========================================================================================================================
    LIdKomunikatu = IdKomunikatu

    ' The saved group ids are restored, or -1 when nothing is saved. The result of this restore
    ' does not stop init, whereas the feature restore below is checked.
    If Rtv = True Then Rtv = opc_GrupaKh.Init(lk_Grupa, "Wybierz Grupę kontrahenta", SqlCon,
                                            "SELECT grk_id, grk_Nazwa FROM dbo.sl_GrupaKh", True, True, "dowolna", True, ToolTip1, Nothing, False)
    If Rtv = True Then opc_GrupaKh.ZaznaczID(If(String.IsNullOrEmpty(RegGrupaV), -1, RegGrupaV))
    If Rtv = True Then opc_GrupaKh.DodajUruchomienieProceduryPoKliknieciu(AddressOf lk_Odswiez_LinkClicked)

    If Rtv = True Then Rtv = opc_CechaKh.Init(lk_Cecha, "Wybierz Cechę kontrahenta", SqlCon,
                                              "SELECT ckh_id, ckh_Nazwa FROM dbo.sl_CechaKh", True, True, "dowolna", False, ToolTip1, Nothing, False)
    If Rtv = True Then Rtv = opc_CechaKh.ZaznaczID(If(String.IsNullOrEmpty(RegCechaV), -1, RegCechaV))
    If Rtv = True Then opc_CechaKh.DodajUruchomienieProceduryPoKliknieciu(AddressOf lk_Odswiez_LinkClicked)
    ' Hiding the flag link does not turn the flag filter off: a saved flag choice is still loaded
    ' and still applied in UstawDGV.
    If FlagaWidoczna = False Then
      lb_Flaga.Visible = False
      lk_Flaga.Visible = False
    End If
    ' The flag tiles must already exist because each menu option takes its picture from
    ' FlagaImage; LoadImagesFlagaStatus ran earlier for that.
    If Rtv = True Then Rtv = ZaladujFlagi(RegFlagaV, False)

    ' One message covers every failure from the connection onward.
    If Rtv = False Then blad("Bład inicjalizacji komponentów filtrów. Uruchom opcję ponownie", Nothing, Nothing, Nothing)
    '========================================================================================================================

    sqlKh = "SELECT CAST (0 As bit) As Zaznacz, CAST (null as image) as Status, CAST (null as image) as Typ, CAST (null as image) as Rodzaj, K.kh_Id, K.kh_symbol as Symbol, K.kh_Rodzaj, CAST (K.kh_Osoba as int) as kh_Typ, K.kh_Zablokowany, " & Environment.NewLine
    sqlKh += " ISNULL (A.adr_Nazwa,'') as Nazwa, ISNULL (A.adr_NazwaPelna,'') as NazwaP, ISNULL (A.adr_Adres,'') as Adres, ISNULL (A.adr_Miejscowosc,'') as Miasto, ISNULL (A.adr_NIP,'') as NIP, ISNULL (K.kh_IdGrupa,0) as kh_IdGrupa, ISNULL (G.grk_Nazwa,'') as Grupa, ISNULL (K.kh_Uwagi,'') as Uwagi, " & Environment.NewLine
    sqlKh += "ISNULL (flg_Numer,-1) as flg_Numer , ISNULL (flg_Text,'') as flg_Text, CAST (null as image) as flw, ISNULL (flw_Komentarz,'') as flg_Komentarz, " & Environment.NewLine

    ' With a custom field and EmailGlowny, Email shows the field where it is non-empty and
    ' kh_Email otherwise. Without EmailGlowny it shows only the field. The same expression is also
    ' returned raw as KhPoleEmail, and alias P (pw_Dane) is in scope for it.
    If Not String.IsNullOrEmpty(LPoleWlasneEmal) Then
      If KhCzyEmailGlowny Then
        sqlKh += "CASE WHEN LEN (ISNULL (" + LPoleWlasneEmal + ",''))>0 THEN ISNULL (" + LPoleWlasneEmal + ",'') ELSE ISNULL (K.kh_Email,'') END as Email, "
      Else
        sqlKh += "ISNULL(" + LPoleWlasneEmal + ",'') as Email, "
      End If
      sqlKh += LPoleWlasneEmal + " as KhPoleEmail, "
    Else
      sqlKh += "ISNULL (K.kh_Email,'') as Email, '' as KhPoleEmail, "
    End If
    ' EmailDodatk joins the non-primary addresses of the main address with ';'. In each entry,
    ' double quotes and spaces are removed and commas become semicolons, and STUFF drops the
    ' leading ';'. For example, entries "p1" and "p2, p3" become "p1;p2;p3".
    sqlKh += "ISNULL (K.kh_Email,'') as KhEmailGlowny, (SELECT DISTINCT STUFF ((SELECT ';'+EmailR FROM (SELECT REPLACE (REPLACE (REPLACE (am_Email,'""',''),',',';'),' ','') as EmailR FROM dbo.adr_Email WHERE am_IdAdres=A.adr_Id AND am_Podstawowy=0) as B FOR XML PATH('')),1,1,''))  as EmailDodatk, " & Environment.NewLine
    sqlKh += "ISNULL (LKhMarkZgoda, CAST (0 as bit)) as KhMarkZgoda, ISNULL (LKhEmailZgoda, CAST (0 as bit)) as KhEmailZgoda, ISNULL (LKhDaneOsobowe, CAST (0 as bit)) as KhDaneOsobowe, ISNULL (WI.Ilosc,0) as WysylkaIlosc, OB.OstObrot as KhOstObrot " & Environment.NewLine
    ' Only the address with adr_TypAdresu=1 is joined. Flags are taken from group 18, the same
    ' group ZaladujFlagi lists.
    sqlKh += "FROM dbo.kh__Kontrahent K WITH (NOLOCK) LEFT JOIN dbo.adr__Ewid A WITH (NOLOCK) ON (K.kh_id=A.adr_IdObiektu AND A.adr_TypAdresu=1) " & Environment.NewLine
    sqlKh += "LEFT JOIN dbo.pw_Dane P WITH (NOLOCK) ON (P.pwd_IdObiektu=K.kh_id AND P.pwd_TypObiektu=-12) LEFT JOIN dbo.sl_GrupaKh G ON G.grk_Id=K.kh_IdGrupa " & Environment.NewLine
    sqlKh += "LEFT JOIN fl_Wartosc FW WITH (NOLOCK) ON (K.kh_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag=18) LEFT JOIN fl__Flagi F WITH (NOLOCK) ON FW.flw_IdFlagi=F.flg_Id " & Environment.NewLine
    ' The consent flags come from one of two sources. With GTWersja at 5200 or more, they come
    ' from active kh_Zgody rows (status 1) whose expiry date is null or not yet passed. Otherwise
    ' they come from the consent columns of kh__Kontrahent.
    If Form1.Myconn.GTWersja >= 5200 Then
      sqlKh += "LEFT JOIN (SELECT CAST (1 as bit) as LKhMarkZgoda, zg_IdObiektu FROM dbo.kh_Zgody WHERE zg_TypObiektu=1 AND zg_IdCelu=2 AND zg_Status=1 AND ISNULL (zg_DataWygasniecia,CAST ('20501231' as DateTime))>=CONVERT (date, GETDATE())) as KHM ON KHM.zg_IdObiektu=K.kh_id " & Environment.NewLine
      sqlKh += "LEFT JOIN (SELECT CAST (1 as bit) as LKhEmailZgoda, zg_IdObiektu FROM dbo.kh_Zgody WHERE zg_TypObiektu=1 AND zg_IdCelu=3 AND zg_Status=1 AND ISNULL (zg_DataWygasniecia,CAST ('20501231' as DateTime))>=CONVERT (date, GETDATE())) as KHE ON KHE.zg_IdObiektu=K.kh_id " & Environment.NewLine
      sqlKh += "LEFT JOIN (SELECT CAST (1 as bit) as LKhDaneOsobowe, zg_IdObiektu FROM dbo.kh_Zgody WHERE zg_TypObiektu=1 AND zg_IdCelu=1 AND zg_Status=1 AND ISNULL (zg_DataWygasniecia,CAST ('20501231' as DateTime))>=CONVERT (date, GETDATE())) as KHZ ON KHZ.zg_IdObiektu=K.kh_id " & Environment.NewLine
    Else
      sqlKh += "LEFT JOIN (SELECT kh_id, kh_ZgodaMark as LKhMarkZgoda, kh_ZgodaEMail as LKhEmailZgoda, kh_ZgodaDO as LKhDaneOsobowe FROM dbo.kh__Kontrahent) as KHZ ON KHZ.kh_id=K.kh_id " & Environment.NewLine
    End If
    ' WI counts the logged sends per payer for LIdKomunikatu with eml_Rodzaj 5 and status 1. It
    ' feeds WysylkaIlosc and the sent-info filter.
    sqlKh += "LEFT JOIN (SELECT eml_DokPlatnikId, MAX (eml_DateTime) as eml_Data, COUNT (*) as Ilosc FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_Rodzaj=5 AND eml_Status=1 AND eml_htmId=" & LIdKomunikatu.ToString & " GROUP By eml_DokPlatnikId) as WI ON WI.eml_DokPlatnikId=K.kh_id " & Environment.NewLine
    ' OB is the latest issue date among documents of the listed dok_typ values per payer. It feeds
    ' the "Ostatni obrót" column and the turnover date filter.
    sqlKh += "LEFT JOIN (SELECT dok_PlatnikId as KID, MAX (dok_DataWyst) as OstObrot FROM dbo.dok__dokument WHERE dok_typ IN (1,2,5,6,21) GROUP BY dok_PlatnikID) OB ON OB.KID=K.kh_Id " & Environment.NewLine

    sqlKhOrder = "ORDER BY A.adr_Nazwa"

    ' Set before the first refresh because UstawDGV returns at once while PrgInit is False.
    PrgInit = Rtv
    If Rtv = True Then Call lk_Odswiez_LinkClicked(Nothing, Nothing)
    ' Pre-ticks the records whose ids the caller passed in. Ids not in the first load are ignored,
    ' and nothing is ticked if init failed and the grid stayed empty.
    If ZaznaczWybranychKh IsNot Nothing Then
      For Each IdKhF As Integer In ZaznaczWybranychKh
        For Each RowDgv As DataGridViewRow In dgv_dok.Rows
          If Not IsDBNull(RowDgv.Cells("kh_id").Value) Then

            If RowDgv.Cells("kh_id").Value = IdKhF Then
              RowDgv.Cells("Zaznacz").Value = True
              Exit For
            End If
          End If
        Next
      Next
      For i As Integer = 0 To dgv_dok.Rows.Count - 1
        dgv_dok.UpdateCellValue(0, i)
      Next

    End If


    InitKhList = Rtv
    LWinForm.Cursor = Cursors.Default
    Application.DoEvents()
  End Function

  ''' <summary>
  ''' Reads the group 18 flags, creates the menu unless BezInit is set, and adds one option per flag
  ''' with its tile. It then restores PoprzedniaFlaga when it is above -2 (falling back to "any" if
  ''' that id is absent); the default of -100 selects "any". The "(brak)" option becomes flg_Numer 0
  ''' in UstawDGV.
  ''' </summary>
  Private Function ZaladujFlagi(Optional ByVal PoprzedniaFlaga As Integer = -100, Optional BezInit As Boolean = False) As Boolean

    Dim rtv As Boolean = True

    If rtv = True Then rtv = sql_Select(Form1.Myconn.SqlConn, True, DtFlagi, "SELECT flg_id, flg_IdGrupy, flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=18 ORDER BY flg_IdGrupy, flg_Text",
                                        "Błąd odczytu flag", Nothing, 1500, Nothing)
    If BezInit = False AndAlso rtv = True Then rtv = cmbM_Flaga.Init(lk_Flaga, True, "(dowolna)", True, "(brak)", False)

    If rtv = True Then
      For Each row As DataRow In DtFlagi.Rows
        If rtv = True Then rtv = cmbM_Flaga.Dodaj(row("flg_Text"), row("flg_id"), False, FlagaImage(row("flg_Numer") Mod 100), "")
      Next
    End If

    If rtv Then
      If PoprzedniaFlaga > -2 Then
        rtv = cmbM_Flaga.WybierzOpcjeID(PoprzedniaFlaga)
        If rtv = False Then
          rtv = cmbM_Flaga.WybierzDowolny()
        End If
      Else
        If rtv Then rtv = cmbM_Flaga.WybierzDowolny()
      End If
    End If

    If rtv Then cmbM_Flaga.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

    ZaladujFlagi = rtv

  End Function

  ''' <summary>
  ''' Grows the form to at least 80% of the working area of its screen and centres it there. For a
  ''' 1920x1040 area, the form becomes at least 1536x832 and its left edge sits 192 px in.
  ''' </summary>
  Private Sub fm_GTDokList_Load(sender As Object, e As EventArgs) Handles Me.Load
    Dim Workingrectangle As Rectangle = Screen.GetWorkingArea(Me.Location)
    Dim LFormWidth, LFormHeight As Integer

    LFormWidth = CInt(Int(Workingrectangle.Width * 0.8))
    LFormHeight = CInt(Int(Workingrectangle.Height * 0.8))

    Me.Size = New Size(If(Me.Size.Width < LFormWidth, LFormWidth, Me.Size.Width), If(Me.Size.Height < LFormHeight, LFormHeight, Me.Size.Height))
    Me.Location = New Point(Workingrectangle.X + CInt(Int((Workingrectangle.Width - Me.Size.Width) / 2)), Workingrectangle.Y + CInt(Int((Workingrectangle.Height - Me.Size.Height) / 2)))
  End Sub


  Private Sub OdwróćZaznacznieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdwrocZaznacznieToolStripMenuItem.Click
    dgv_dok_UstawAll(True, True)
  End Sub

  ''' <summary>
  ''' Works on DtKh rows rather than grid rows; an empty filter selects all rows. Invert treats a
  ''' DBNull tick as False, so such a row becomes ticked.
  ''' </summary>
  Private Sub dgv_dok_UstawAll(ByVal Odwroc As Boolean, ByVal Wartosc As Boolean)
    Dim RowValue As Boolean
    Dim SelectedRows = DtKh.Select(DtKh.DefaultView.RowFilter)
    For Each kontrahent As DataRow In SelectedRows
      If Odwroc Then
        If IsDBNull(kontrahent("Zaznacz")) Then
          RowValue = False
        Else
          RowValue = kontrahent("Zaznacz")
        End If
        RowValue = Not (RowValue)
      Else
        RowValue = Wartosc
      End If
      kontrahent("Zaznacz") = RowValue
    Next
    For i As Integer = 0 To dgv_dok.Rows.Count - 1
      dgv_dok.UpdateCellValue(0, i)
    Next
  End Sub
  ''' <summary>
  ''' Touches only highlighted rows that have a kh_id, writing through the cell so the bound DtKh
  ''' row changes too.
  ''' </summary>
  Private Sub dgv_dok_UstawWybrane(ByVal Odwroc As Boolean, ByVal Wartosc As Boolean)

    Dim RowValue As Boolean
    For Each kontrahent As DataGridViewRow In dgv_dok.SelectedRows
      If kontrahent.Selected AndAlso Not IsDBNull(kontrahent.Cells("kh_id").Value) Then
        If Odwroc Then
          If IsDBNull(kontrahent.Cells("Zaznacz").Value) Then
            RowValue = False
          Else
            RowValue = kontrahent.Cells("Zaznacz").Value
          End If
          RowValue = Not (RowValue)
        Else
          RowValue = Wartosc
        End If
        kontrahent.Cells("Zaznacz").Value = RowValue
      End If
    Next
    For i As Integer = 0 To dgv_dok.Rows.Count - 1
      dgv_dok.UpdateCellValue(0, i)
    Next

  End Sub

  ''' <summary>
  ''' Slices the resource strips into tiles after making magenta transparent. A missing resource
  ''' only shows a message and leaves Rtv True; only an exception makes the function return False.
  ''' </summary>
  Friend Function LoadImagesFlagaStatus() As Boolean
    Dim Img As Bitmap
    Dim ImgGraph As Graphics
    Dim RectSrc As Rectangle
    Dim ilosc As Integer
    Dim Rtv As Boolean = True
    Try
      Img = BitmapFromResource("Check_16x16.png")
      If Img IsNot Nothing Then
        bt_Ok.Image = Img
      End If
      Img = BitmapFromResource("Delete_16x16.png")
      If Img IsNot Nothing Then
        bt_Anuluj.Image = Img
      End If

      Img = BitmapFromResource("flagi.bmp")
      If Not Img Is Nothing Then
        Img.MakeTransparent(Color.Magenta)
        FlagaImage(0) = New Bitmap(20, 15)
        ImgGraph = Graphics.FromImage(FlagaImage(0))
        ImgGraph.FillRectangle(Brushes.White, 0, 0, 20, 15)
        ImgGraph.Dispose()
        ' Slot i is copied from x = i*20 of the strip; for example, slot 3 comes from x 60..79.
        ' The strip's first 20 px are not used for any flag.
        For ilosc = 1 To 100
          FlagaImage(ilosc) = New Bitmap(20, 15)
          ImgGraph = Graphics.FromImage(FlagaImage(ilosc))
          RectSrc = New Rectangle(ilosc * 20, 0, 20, 15)
          ImgGraph.DrawImage(Img, 0, 0, RectSrc, GraphicsUnit.Pixel)
          ImgGraph.Dispose()
        Next
        Img.Dispose()
      Else
        blad("Błąd ładowania obrazków flagi.bmp")
      End If

      Img = BitmapFromResource("sgt_dokStatus.bmp")
      If Not Img Is Nothing Then
        Img.MakeTransparent(Color.Magenta)
        khStatusImage(0) = New Bitmap(15, 15)
        ImgGraph = Graphics.FromImage(khStatusImage(0))
        ImgGraph.FillRectangle(Brushes.White, 0, 0, 15, 15)
        ImgGraph.Dispose()
        ' Status, type and kind tiles are taken in 15 px steps starting at x 0, as many as each
        ' array holds.
        For ilosc = 0 To khStatusImage.Length - 1
          khStatusImage(ilosc) = New Bitmap(15, 15)
          ImgGraph = Graphics.FromImage(khStatusImage(ilosc))
          RectSrc = New Rectangle(ilosc * 15, 0, 15, 15)
          ImgGraph.DrawImage(Img, 0, 0, RectSrc, GraphicsUnit.Pixel)
          ImgGraph.Dispose()
        Next
        Img.Dispose()
      Else
        blad("Błąd ładowania obrazków sgt_dokStatus.bmp")
      End If

      Img = BitmapFromResource("sgt_khTyp.bmp")
      If Not Img Is Nothing Then
        Img.MakeTransparent(Color.Magenta)
        khTypImage(0) = New Bitmap(15, 15)
        ImgGraph = Graphics.FromImage(khTypImage(0))
        ImgGraph.FillRectangle(Brushes.White, 0, 0, 15, 15)
        ImgGraph.Dispose()
        For ilosc = 0 To khTypImage.Length - 1
          khTypImage(ilosc) = New Bitmap(15, 15)
          ImgGraph = Graphics.FromImage(khTypImage(ilosc))
          RectSrc = New Rectangle(ilosc * 15, 0, 15, 15)
          ImgGraph.DrawImage(Img, 0, 0, RectSrc, GraphicsUnit.Pixel)
          ImgGraph.Dispose()
        Next
        Img.Dispose()
      Else
        blad("Błąd ładowania obrazków sgt_khTyp.bmp")
      End If

      Img = BitmapFromResource("sgt_khRodzaj.bmp")
      If Not Img Is Nothing Then
        Img.MakeTransparent(Color.Magenta)
        khRodzajImage(0) = New Bitmap(15, 15)
        ImgGraph = Graphics.FromImage(khRodzajImage(0))
        ImgGraph.FillRectangle(Brushes.White, 0, 0, 15, 15)
        ImgGraph.Dispose()
        For ilosc = 0 To khRodzajImage.Length - 1
          khRodzajImage(ilosc) = New Bitmap(15, 15)
          ImgGraph = Graphics.FromImage(khRodzajImage(ilosc))
          RectSrc = New Rectangle(ilosc * 15, 0, 15, 15)
          ImgGraph.DrawImage(Img, 0, 0, RectSrc, GraphicsUnit.Pixel)
          ImgGraph.Dispose()
        Next
        Img.Dispose()
      Else
        blad("Błąd ładowania obrazków sgt_khRodzaj.bmp")
      End If

    Catch ex As Exception
      blad("Błąd ładowania obrazków statusów/flag", ex)
      Rtv = False
    End Try

    Return Rtv

  End Function


  ''' <summary>
  ''' Resource names carry the assembly name as a prefix, so "flagi.bmp" is looked up as
  ''' "&lt;assembly name&gt;.flagi.bmp". A missing or unreadable resource returns Nothing.
  ''' </summary>
  Private Function BitmapFromResource(nazwa As String) As Bitmap
    Dim result As Bitmap = Nothing
    nazwa = Assembly.GetExecutingAssembly.GetName().Name & "." & nazwa
    Try
      Dim Stream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(nazwa)
      If Stream IsNot Nothing Then
        result = Image.FromStream(Stream)
      End If
    Catch ex As Exception
      result = Nothing
    End Try
    Return result
  End Function
  ''' <summary>
  ''' Builds the WHERE clause from the caller's switches and every filter. It remembers the current
  ''' kh_id, drops the grid and the table, re-queries and rebinds, and lays out the visible columns
  ''' in a fixed order. It then reapplies the F8 search and returns to the remembered row.
  ''' </summary>
  Private Sub UstawDGV()
    Dim sqlWhere As String
    Dim CurID As Integer = -1
    Dim RowFlaga As Integer
    Dim ColCount As Integer = 0

    If Not PrgInit Then Exit Sub
    RowFlaga = cmbM_Flaga.WybraneId
    ' With KhAktywni True and KhPotencjalni False, the clause starts as "WHERE K.kh_Jednorazowy=0
    ' AND K.kh_Zablokowany=0 AND K.kh_Potencjalny=0".
    sqlWhere = "WHERE K.kh_Jednorazowy=0 " & IIf(KhAktywni, " AND K.kh_Zablokowany=0", "") & IIf(KhPotencjalni, "", " AND K.kh_Potencjalny=0")
    If Not cmbM_RodzajKh.WybranaOpcjaDowolny Then
      Select Case cmbM_RodzajKh.WybraneId
        Case 1 : sqlWhere += " AND (K.kh_Rodzaj=0)"
        Case 2 : sqlWhere += " AND (K.kh_Rodzaj=0 OR K.kh_Rodzaj=1)"
        Case 3 : sqlWhere += " AND (K.kh_Rodzaj=0 OR K.kh_Rodzaj=2)"
        Case 4 : sqlWhere += " AND (K.kh_Rodzaj=1)"
        Case 5 : sqlWhere += " AND (K.kh_Rodzaj=2)"
      End Select
    Else
      ' When the kind menu is on "any" but the caller limited the kind, the allowed kind and kind
      ' 0 are both kept; for Dostawcy this adds " AND (K.kh_Rodzaj=0 OR K.kh_Rodzaj=1)".
      If KhDostepnyRodzaj > 0 Then sqlWhere += " AND (K.kh_Rodzaj=0" & " OR K.kh_Rodzaj=" & KhDostepnyRodzaj.ToString & ")"
    End If

    If Not cmbM_TypKh.WybranaOpcjaDowolny Then
      sqlWhere += " AND K.kh_Osoba=" & IIf(cmbM_TypKh.WybraneId = 1, "0", "1")
    End If
    If Not cmbM_StatusKh.WybranaOpcjaDowolny Then
      sqlWhere += " AND K.kh_Zablokowany=" & IIf(cmbM_StatusKh.WybraneId = 1, "0", "1")
    End If
    ' The flag filter compares flg_Numer, not the chosen id, so the id is looked up in DtFlagi.
    ' "(brak)" compares against 0, and records without a flag count as 0 through ISNULL.
    If Not cmbM_Flaga.WybranaOpcjaDowolny Then
      sqlWhere += " AND ISNULL (flg_Numer,0)="
      If cmbM_Flaga.WybranaOpcjaBrak Then
        sqlWhere += "0"
      Else
        For Each row As DataRow In DtFlagi.Rows
          If row("flg_id") = cmbM_Flaga.WybraneId Then
            sqlWhere += row("flg_Numer").ToString
            Exit For
          End If
        Next
      End If
    End If
    If Not cmbM_Przetwaz.WybranaOpcjaDowolny Then
      Select Case cmbM_Przetwaz.WybraneId
        Case 1 : sqlWhere += " AND (ISNULL (LKhDaneOsobowe, CAST (0 as bit))=1)"
        Case 2 : sqlWhere += " AND (ISNULL (LKhDaneOsobowe, CAST (0 as bit))=0)"
      End Select
    End If
    If Not cmbM_ZgodaEm.WybranaOpcjaDowolny Then
      Select Case cmbM_ZgodaEm.WybraneId
        Case 1 : sqlWhere += " AND (ISNULL (LKhEmailZgoda, CAST (0 as bit))=1)"
        Case 2 : sqlWhere += " AND (ISNULL (LKhEmailZgoda, CAST (0 as bit))=0)"
      End Select
    End If
    If Not cmbM_ZgodaMark.WybranaOpcjaDowolny Then
      Select Case cmbM_ZgodaMark.WybraneId
        Case 1 : sqlWhere += " AND (ISNULL (LKhMarkZgoda, CAST (0 as bit))=1)"
        Case 2 : sqlWhere += " AND (ISNULL (LKhMarkZgoda, CAST (0 as bit))=0)"
      End Select
    End If
    If Not cmbM_WyslaneInfo.WybranaOpcjaDowolny Then
      Select Case cmbM_WyslaneInfo.WybraneId
        Case 1 : sqlWhere += " AND (ISNULL (WI.Ilosc,0)>0)"
        Case 2 : sqlWhere += " AND (ISNULL (WI.Ilosc,0)=0)"
      End Select
    End If
    ' Records with no matching document count as having a fixed early date, so they pass only if
    ' the range includes that date.
    If Not cmbM_ObrotData.DataDowolna Then
      sqlWhere += " AND (ISNULL (OB.OstObrot,CAST ('19000101' as DateTime)) BETWEEN " + dt2str(cmbM_ObrotData.DataOd, Daty2StrEnum.Dt2StrSQLCast) + " AND " + dt2str(cmbM_ObrotData.DataDo, Daty2StrEnum.Dt2StrSQLCast) + ") "
    End If
    ' ISNULL maps records with no group to 0, so they match only when id 0 is among the chosen
    ' ids.
    If opc_GrupaKh.ZaznaczoneID.Length > 0 AndAlso Not opc_GrupaKh.IsDowolneChecked Then
      sqlWhere += " AND ISNULL (K.kh_IdGrupa,0) IN (" + opc_GrupaKh.ZaznaczoneIdSQLStr + ")"
    End If
    If opc_CechaKh.ZaznaczoneID.Length > 0 AndAlso Not opc_CechaKh.IsDowolneChecked Then
      sqlWhere += " AND K.kh_id IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_IdCecha IN (" + opc_CechaKh.ZaznaczoneIdSQLStr + "))"
    End If
    ' Appended unchanged after AND, so it must be a valid condition over the aliases of sqlKh (K,
    ' A, P, G, FW, F, WI, OB and the consent joins).
    If Not String.IsNullOrEmpty(SQLWhereOpt.Trim) Then
      sqlWhere += " AND " + SQLWhereOpt
    End If

    ' Handlers that fire while the grid is cleared and rebound see PrgInit False and do nothing.
    ' The current kh_id is kept only when a current row exists and some row is highlighted.
    PrgInit = False
    If dgv_dok.CurrentCellAddress.X >= 0 AndAlso dgv_dok.CurrentCellAddress.Y >= 0 Then
      If dgv_dok.CurrentRow Is Nothing Then
      Else
        If dgv_dok.SelectedRows.Count > 0 Then
          If Not IsDBNull(dgv_dok.CurrentRow.Cells("kh_id").Value) Then CurID = CInt(dgv_dok.CurrentRow.Cells("kh_id").Value)
        End If
      End If
    End If

    ' The grid is unbound before the table's rows and columns are removed beneath it.
    dgv_dok.DataSource = Nothing
    ' the image columns added for Byte() fields under Mono go with the data source, as the grid's own do
    dgv_dok.Columns.Clear()
    DtKh.Clear()
    DtKh.Rows.Clear()
    DtKh.Columns.Clear()
    Me.Cursor = Cursors.WaitCursor
    Application.DoEvents()

    ' The full query is sqlKh, then the WHERE clause, then ORDER BY. If it fails, the grid stays
    ' empty and PrgInit is not set back to True.
    If sql_Select(Form1.Myconn.SqlConn, True, DtKh, sqlKh + Environment.NewLine + sqlWhere + Environment.NewLine + sqlKhOrder, "Błąd przygotowania tabeli kontrahentów", Nothing, 1500, Nothing) Then
      ' Mono binds anew, remaking the columns, when the grid's handle is made (the list is filled
      ' before it is shown), so the handle is made first
      Dim UchwytSiatki As IntPtr = dgv_dok.Handle
      dgv_dok.DataSource = DtKh
      ' The spaces in the format group the digits and Trim strips the unused leading spaces; for
      ' example, 12345 shows as "12 345".
      lb_IloscKh.Text = "Ilość kontrahentów: " & DtKh.Rows.Count.ToString("### ### ### ### ##0").Trim

      ' Every column is first hidden and read-only. Only the chosen ones are shown afterwards, and
      ' Zaznacz becomes editable only in multi mode.
      For Each column As DataColumn In DtKh.Columns
        ' Mono's grid makes no column for a Byte() field (.NET makes an image column)
        If dgv_dok.Columns(column.ColumnName) Is Nothing Then dgv_dok.Columns.Add(New DataGridViewImageColumn With {.Name = column.ColumnName, .DataPropertyName = column.ColumnName})
        dgv_dok.Columns(column.ColumnName).Visible = False
        dgv_dok.Columns(column.ColumnName).ReadOnly = True
      Next
      Application.DoEvents()
      dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

      ' ColCount assigns display positions in the order below. For example, in multi mode with the
      ' status column hidden, the order is Zaznacz 0, Typ 1, Rodzaj 2, Symbol 3, Nazwa 4.
      If KhMultiWybor Then
        dgv_dok.Columns("Zaznacz").Visible = True
        dgv_dok.Columns("Zaznacz").HeaderText = "Wybierz"
        dgv_dok.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("Zaznacz").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
        dgv_dok.Columns("Zaznacz").Width = 60
        dgv_dok.Columns("Zaznacz").ReadOnly = False
        dgv_dok.Columns("Zaznacz").DisplayIndex = ColCount
        ColCount += 1
      End If
      If KhStatusWidoczny Then
        dgv_dok.Columns("Status").Visible = True
        dgv_dok.Columns("Status").HeaderText = "S"
        dgv_dok.Columns("Status").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' NullValue Nothing makes a cell without a tile draw empty instead of showing a default
        ' image.
        dgv_dok.Columns("Status").DefaultCellStyle.NullValue = Nothing
        dgv_dok.Columns("Status").Resizable = DataGridViewTriState.NotSet
        dgv_dok.Columns("Status").Width = 30
        dgv_dok.Columns("Status").DisplayIndex = ColCount
        ColCount += 1
      End If

      If KhTypRodzajWidoczne Then
        dgv_dok.Columns("Typ").Visible = True
        dgv_dok.Columns("Typ").HeaderText = "Typ"
        dgv_dok.Columns("Typ").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("Typ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("Typ").DefaultCellStyle.NullValue = Nothing
        dgv_dok.Columns("Typ").Resizable = DataGridViewTriState.NotSet
        dgv_dok.Columns("Typ").Width = 30
        dgv_dok.Columns("Typ").DisplayIndex = ColCount
        ColCount += 1
      End If
      If KhTypRodzajWidoczne Then
        dgv_dok.Columns("Rodzaj").Visible = True
        dgv_dok.Columns("Rodzaj").HeaderText = "Rodzaj"
        dgv_dok.Columns("Rodzaj").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("Rodzaj").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("Rodzaj").DefaultCellStyle.NullValue = Nothing
        dgv_dok.Columns("Rodzaj").Resizable = DataGridViewTriState.NotSet
        dgv_dok.Columns("Rodzaj").Width = 40
        dgv_dok.Columns("Rodzaj").DisplayIndex = ColCount
        ColCount += 1
      End If

      dgv_dok.Columns("Symbol").Visible = True
      dgv_dok.Columns("Symbol").HeaderText = "Symbol"
      ' Under Fill sizing, the FillWeight values share the remaining width in proportion; Nazwa
      ' (120) gets one and a half times the width of Symbol (80).
      dgv_dok.Columns("Symbol").FillWeight = 80.0F
      dgv_dok.Columns("Symbol").DisplayIndex = ColCount
      ColCount += 1

      dgv_dok.Columns("Nazwa").Visible = True
      dgv_dok.Columns("Nazwa").HeaderText = "Nazwa"
      dgv_dok.Columns("Nazwa").FillWeight = 120.0F
      dgv_dok.Columns("Nazwa").DisplayIndex = ColCount
      ColCount += 1

      dgv_dok.Columns("Adres").Visible = True
      dgv_dok.Columns("Adres").HeaderText = "Adres"
      dgv_dok.Columns("Adres").FillWeight = 150F
      dgv_dok.Columns("Adres").DisplayIndex = ColCount
      ColCount += 1

      dgv_dok.Columns("Miasto").Visible = True
      dgv_dok.Columns("Miasto").HeaderText = "Miasto"
      dgv_dok.Columns("Miasto").FillWeight = 100.0F
      dgv_dok.Columns("Miasto").DisplayIndex = ColCount
      ColCount += 1


      dgv_dok.Columns("NIP").Visible = True
      dgv_dok.Columns("NIP").HeaderText = "NIP"
      dgv_dok.Columns("NIP").FillWeight = 80.0F
      dgv_dok.Columns("NIP").DisplayIndex = ColCount
      ColCount += 1
      If KhGrupaWidoczna Then
        dgv_dok.Columns("Grupa").Visible = True
        dgv_dok.Columns("Grupa").HeaderText = "Grupa"
        dgv_dok.Columns("Grupa").FillWeight = 70.0F
        dgv_dok.Columns("Grupa").DisplayIndex = ColCount
        ColCount += 1
      End If
      If KhUwagiWidoczne Then
        dgv_dok.Columns("Uwagi").Visible = True
        dgv_dok.Columns("Uwagi").HeaderText = "Uwagi"
        dgv_dok.Columns("Uwagi").FillWeight = 70.0F
        dgv_dok.Columns("Uwagi").DisplayIndex = ColCount
        ColCount += 1
      End If

      dgv_dok.Columns("Email").Visible = True
      dgv_dok.Columns("Email").HeaderText = "Email"
      dgv_dok.Columns("Email").FillWeight = 70.0F
      dgv_dok.Columns("Email").DisplayIndex = ColCount
      ColCount += 1
      dgv_dok.Columns("KhOstObrot").Visible = True
      dgv_dok.Columns("KhOstObrot").HeaderText = "Ostatni obrót"
      dgv_dok.Columns("KhOstObrot").DisplayIndex = ColCount
      dgv_dok.Columns("KhOstObrot").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
      dgv_dok.Columns("KhOstObrot").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
      dgv_dok.Columns("KhOstObrot").Width = 75

      ColCount += 1

      If KhFlagiWidoczne Then
        dgv_dok.Columns("flw").Visible = True
        dgv_dok.Columns("flw").HeaderText = "FW"
        dgv_dok.Columns("flw").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("flw").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("flw").DefaultCellStyle.NullValue = Nothing
        dgv_dok.Columns("flw").Resizable = DataGridViewTriState.NotSet
        dgv_dok.Columns("flw").Width = 30
        dgv_dok.Columns("flw").DisplayIndex = ColCount
      End If

      PrgInit = True

      ' Applies the open search text to the freshly loaded rows.
      If PanelF8.Visible Then
        bt_F8_OK_Click(Nothing, Nothing)
      End If
      ' Moves back to the remembered record. If that record no longer passes the filters, the grid
      ' keeps its default position.
      If CurID > 0 Then
        For Each row As DataGridViewRow In dgv_dok.Rows
          If row.Cells("kh_id").Value = CurID Then
            dgv_dok.CurrentCell = row.Cells("Symbol")
            Exit For
          End If
        Next
      End If
      dgv_dok.Focus()
      ' Repaints column 0 (Zaznacz) on every row after binding.
      For i As Integer = 0 To dgv_dok.Rows.Count - 1
        dgv_dok.UpdateCellValue(0, i)
      Next
    End If
    Me.Cursor = Cursors.Default
    Application.DoEvents()
  End Sub


End Class
