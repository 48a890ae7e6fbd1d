' Manages the rows of dbo.ralsaza_EmailFSWzr that pick a print template and an email template for
' a document type, optionally narrowed by warehouse, contractor feature, currency, category,
' country and a subtitle/remarks/email text filter. Load sizes the window, builds the six filter
' components and registers lk_Odswiez_LinkClicked as their change callback, so any filter change
' reloads the grid through UstawDGV. Adding and editing both go through the fm_DodajSchemat dialog
' and then DodajUpdSchematImportu. Deleting runs in one transaction with Form1.PrzeliczKolejnosc.
' The up and down buttons swap wze_Kolejnosc between neighbouring rows of one group, relying on
' the grid order that UstawDGV produces.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Xml.XPath

Partial Public Class fm_WzorceWydruku
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Filter components bound to link labels in Load; their current selections become WHERE
    ''' conditions in UstawDGV, and each one is shut down with Zakoncz when the form closes.
    ''' </summary>
    Friend cmbM_Magazyn As New GT_WyborMagazynu
    Friend cmbM_Wzorzec As New ComboMenuBox
    Friend cmbM_CechaKh As New ComboMenuBox
    Friend cmbM_Waluta As New ComboMenuBox
    Friend cmbM_Panstwo As New ComboMenuBox
    Friend cmbM_Kategoria As New ComboMenuBox
    ''' <summary>
    ''' Backing table for dgv_dok, kept across reloads; UstawDGV rebuilds its columns only when
    ''' called with Czysty = True.
    ''' </summary>
    Friend DtDok As New DataTable
    ''' <summary>
    ''' Chooses which rows the form manages: 1 lists rows with wze_TypW &gt; 0 and shows the
    ''' document type and print template columns, 2 lists wze_TypW = -2 and 3 lists wze_TypW = -3.
    ''' It is also passed to fm_DodajSchemat, so it must be set before the form is shown.
    ''' </summary>
    Public RodzajWzorca As Integer = 1

#End Region

    Private Sub bt_koniec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_koniec.Click
        Close()
    End Sub
    ''' <summary>
    ''' Calls Zakoncz on every filter component created in the field list; a new filter field needs
    ''' a matching call here.
    ''' </summary>
    Private Sub KoniecOpc()
        cmbM_Magazyn.Zakoncz()
        cmbM_Wzorzec.Zakoncz()
        cmbM_CechaKh.Zakoncz()
        cmbM_Waluta.Zakoncz()
        cmbM_Panstwo.Zakoncz()
        cmbM_Kategoria.Zakoncz()
    End Sub

    Private Sub fm_WzorceWydruku_Closing(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closing
        KoniecOpc()
    End Sub

    Private Sub bt_popraw_dok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_popraw_dok.Click
        ' Editing reuses the grid's double-click handler; that handler does not read its
        ' arguments, so passing Nothing is enough.
        dgv_DblClick(Nothing, Nothing)
    End Sub
    Private Sub lk_Odswiez_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lk_Odswiez.LinkClicked
        ' Passes False so the existing DtDok columns and grid layout are reused instead of being
        ' rebuilt.
        If RodzajWzorca > 0 Then UstawDGV(False)
    End Sub
    Private Sub fm_WzorceWydruku_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim OKa As Boolean = True
        Dim i_SzerFormy As Integer, i_WysokFormy As Integer
        Dim ekranDst As Drawing.Rectangle
        ' The target size is 95% of the working area's width and 80% of its height. For example, a
        ' 1920x1040 area gives 1824x832, raised to MinimumSize if that is larger.
        ekranDst = Windows.Forms.Screen.GetWorkingArea(Me.Location)
        i_SzerFormy = Int(ekranDst.Width * 0.95)
        i_WysokFormy = Int(ekranDst.Height * 0.8)
        If i_SzerFormy < Me.MinimumSize.Width Then i_SzerFormy = Me.MinimumSize.Width
        If i_WysokFormy < Me.MinimumSize.Height Then i_WysokFormy = Me.MinimumSize.Height
        ' A form already larger than the target in either dimension is maximized. Otherwise it is
        ' grown up to the target and centred in the working area: a width of 1824 in a 1920-wide
        ' area starting at X 0 gives X = Int(96 / 2) = 48.
        If Me.Size.Width > i_SzerFormy Or Me.Size.Height > i_WysokFormy Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Size = New Size(If(Me.Size.Width < i_SzerFormy, i_SzerFormy, Me.Size.Width), If(Me.Size.Height < i_WysokFormy, i_WysokFormy, Me.Size.Height))
            Me.Location = New Point(ekranDst.X + Int((ekranDst.Width - Me.Size.Width) / 2), ekranDst.Y + Int((ekranDst.Height - Me.Size.Height) / 2))
        End If
        ' The document-type filter exists only for kind 1; for the other kinds its labels are
        ' hidden and UstawDGV never filters on it.
        If RodzajWzorca = 1 Then
            ' Every setup step is chained through OKa, so the first failure skips all remaining
            ' setup, including registering the callbacks and the first grid load.
            OKa = cmbM_Wzorzec.Init(lk_Wzorzec, True, "(dowolny)", False, "(brak)", False)
            If OKa Then OKa = cmbM_Wzorzec.Dodaj(Form1.DTTypWydruku, "wtp_Id", "wtp_Nazwa", -2, "")
            If OKa Then OKa = cmbM_Wzorzec.WybierzDowolny()
            ' From here on, a change of document type reloads the grid through the same handler as
            ' the refresh link.
            If OKa Then cmbM_Wzorzec.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)
        Else
            lk_Wzorzec.Visible = False
            lb_Wzorzec.Visible = False
        End If

        If OKa Then OKa = cmbM_Magazyn.Init(lk_Magazyn, Form1.Myconn.SqlConn, -1, True)
        If OKa Then cmbM_Magazyn.DodajUruchomienieProceduryPoZmianieMagazynu(AddressOf lk_Odswiez_LinkClicked)

        If OKa Then OKa = cmbM_CechaKh.Init(lk_CechaKh, True, "(dowolna)", True, "(brak)", False)
        If OKa Then OKa = cmbM_CechaKh.Dodaj(Form1.DtKhCecha, "ckh_id", "ckh_Nazwa", -2, "")
        If OKa Then OKa = cmbM_CechaKh.WybierzDowolny()
        If OKa Then cmbM_CechaKh.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

        If OKa Then OKa = cmbM_Waluta.Init(lk_Waluta, True, "(dowolna)", False, "(brak)", False)
        If OKa Then OKa = cmbM_Waluta.Dodaj(Form1.DtWaluty, "wl_id", "wl_Symbol", -2, "")
        If OKa Then OKa = cmbM_Waluta.WybierzDowolny()
        If OKa Then cmbM_Waluta.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

        If OKa Then OKa = cmbM_Kategoria.Init(lk_Kategoria, True, "(dowolna)", False, "(brak)", False)
        If OKa Then OKa = cmbM_Kategoria.Dodaj(Form1.DtKategorie, "kat_id", "kat_Nazwa", -2, "")
        If OKa Then OKa = cmbM_Kategoria.WybierzDowolny()
        If OKa Then cmbM_Kategoria.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)

        If OKa Then OKa = cmbM_Panstwo.Init(lk_Panstwo, True, "(dowolne)", True, "Inne niż Polska", False)
        ' Country id 1 is sorted first and 'Polska' is shown as 'Polska lub niezdefiniowane'.
        ' UstawDGV applies the same relabelling and shows stored country 0 as 'Inne niż Polska',
        ' the same text passed to Init above.
        If OKa Then OKa = cmbM_Panstwo.Dodaj(Form1.Myconn.SqlConn, "SELECT pa_id, CASE WHEN pa_Nazwa='Polska' THEN 'Polska lub niezdefiniowane' ELSE pa_Nazwa END as pa_Nazwa FROM dbo.sl_Panstwo ORDER BY CASE WHEN pa_id=1 THEN 0 ELSE 1 END, pa_Nazwa", "pa_id", "pa_Nazwa", -2, Nothing, "")
        If OKa Then OKa = cmbM_Panstwo.WybierzDowolny()
        If OKa Then cmbM_Panstwo.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf lk_Odswiez_LinkClicked)
        ' Calls the same routine that the delete handler runs inside its transaction, here with no
        ' transaction, before the first grid load.
        If OKa Then Form1.PrzeliczKolejnosc(False, Nothing)

        ' On any setup failure only the error is shown and the grid stays empty.
        If Not OKa Then
            Wspolne_RALSAZA.blad("Bład inicjalizacji komponentów filtrów", Nothing, Nothing, Nothing)
        Else
            UstawDGV(True)
        End If

    End Sub

    Private Sub bt_usun_dok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_usun_dok.Click
        Dim i_Id, TypWsad, dokId As Integer
        Dim transakcja As SqlClient.SqlTransaction = Nothing, OKa As Boolean = False
        Try
            ' The confirmation defaults to No. All selected rows are deleted in one transaction.
            If MsgBox("Czy usunąć Schemat Wydruku", vbYesNo + vbDefaultButton2 + vbApplicationModal, "Pytanie") = MsgBoxResult.Yes Then
                transakcja = Form1.Myconn.SqlConn.BeginTransaction()
                For Each rowX As DataGridViewRow In dgv_dok.SelectedRows
                    i_Id = CInt(rowX.Cells("wze_Id").Value)
                    TypWsad = CInt(rowX.Cells("wze_TypW").Value)
                    dokId = CInt(If(IsDBNull(rowX.Cells("wze_DokDefiniowalnyId").Value), 0, rowX.Cells("wze_DokDefiniowalnyId").Value))
                    OKa = Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_EmailFSWzr WHERE wze_Id=" + i_Id.ToString, "Bład usunięcia Schematu Wydruku/Wysyłki", transakcja, Nothing, 1500)
                    ' Stops at the first failed DELETE so that the rollback below discards the
                    ' rows already deleted.
                    If Not OKa Then Exit For
                Next
                ' PrzeliczKolejnosc runs inside the same transaction, so the deletions and its
                ' changes are committed or rolled back together. With no selected rows OKa stays
                ' False, so the empty transaction is rolled back and the grid is not reloaded.
                If OKa Then OKa = Form1.PrzeliczKolejnosc(True, transakcja)
                If OKa Then transakcja.Commit() Else transakcja.Rollback()
                If OKa Then UstawDGV(False)
            End If
        Catch ex As Exception
            If transakcja IsNot Nothing Then
                ' Any exception from the rollback itself is swallowed so that the original error
                ' is the one reported.
                Try : transakcja.Rollback() : Catch ex2 As Exception : End Try
            End If : Wspolne_RALSAZA.blad("Błąd usunięcia pozycji", ex, Nothing, Nothing)
        End Try
    End Sub
    Private Sub bt_dodaj_dok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_dodaj_dok.Click
        Dim fm As New fm_DodajSchemat
        Dim czyOK As Boolean = False
        ' The dialog gets the form's kind so it can offer the matching options. Its Param
        ' properties are read only when ParamWynikOK is set.
        fm.RodzajWzorca = Me.RodzajWzorca
        fm.ShowDialog(Me)
        If fm.ParamWynikOK Then
            ' IdWpis -1 makes DodajUpdSchematImportu insert a new row at the end of its group's
            ' order.
            czyOK = DodajUpdSchematImportu(-1, fm.ParamTypWydruku, fm.ParamWzorzecWydruku, fm.ParamMagazyn, fm.ParamCechaKh, fm.ParamWaluta, fm.ParamKategoria, fm.ParamPanstwo, fm.ParamWzorzecWysylki, fm.ParamDokDefiniowalny, fm.ParamiPar1, fm.ParamsPar1)
        End If
        fm.Close() : fm.Dispose()
        ' The grid is reloaded only when the insert succeeded.
        If czyOK Then UstawDGV(False)
    End Sub
    ''' <summary>
    ''' Moves the single selected row one place up within its group, meaning rows with the same
    ''' wze_TypW and wze_DokDefiniowalnyId. It walks dgv_dok from the top, remembering in nKol and
    ''' nIId the order and id of the last row seen in that group. When it reaches the row whose
    ''' wze_Kolejnosc equals the selected one's and a predecessor exists, both orders are swapped in
    ''' one batch. Example: orders 1, 2, 3 with 3 selected: the selected row gets 2 and the former 2
    ''' gets 3. A row already first in its group is left unchanged.
    ''' </summary>
    Private Sub bt_up_Click(sender As Object, e As EventArgs) Handles bt_up.Click
        Dim kol, iId, nKol, nIId, typWsad, DokId, i As Integer
        Dim sqltxt As String
        Dim OkA As Boolean = False
        nKol = -1 : nIId = -1
        If dgv_dok.SelectedRows.Count = 1 Then
            kol = CInt(If(IsDBNull(dgv_dok.SelectedRows(0).Cells("wze_Kolejnosc").Value), 1, dgv_dok.SelectedRows(0).Cells("wze_Kolejnosc").Value))
            iId = CInt(dgv_dok.SelectedRows(0).Cells("wze_Id").Value)
            typWsad = CInt(dgv_dok.SelectedRows(0).Cells("wze_TypW").Value)
            ' No DBNull check is needed here because UstawDGV returns this column wrapped in
            ' ISNULL(...,0).
            DokId = CInt(dgv_dok.SelectedRows(0).Cells("wze_DokDefiniowalnyId").Value)
            i = 0
            Do While i > -1 AndAlso i < dgv_dok.Rows.Count
                If dgv_dok.Rows(i).Cells("wze_TypW").Value = typWsad AndAlso dgv_dok.Rows(i).Cells("wze_DokDefiniowalnyId").Value = DokId Then
                    If Not IsDBNull(dgv_dok.Rows(i).Cells("wze_Kolejnosc").Value) AndAlso dgv_dok.Rows(i).Cells("wze_Kolejnosc").Value = kol AndAlso nKol > -1 AndAlso nIId > -1 Then
                        sqltxt = "UPDATE dbo.ralsaza_EmailFSWzr SET wze_Kolejnosc=" + nKol.ToString + " WHERE wze_id=" + CStr(iId) + "; " +
                                    "UPDATE dbo.ralsaza_EmailFSWzr SET wze_Kolejnosc=" + kol.ToString + " WHERE wze_id=" + CStr(nIId) + "; "
                        OkA = Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, sqltxt, "Błąd zmiany kolejności", Nothing, Nothing, 1500)
                        ' Setting i to -5 ends the loop after the swap, because the loop condition
                        ' requires i > -1 even after the increment below.
                        i = -5
                    Else
                        nKol = dgv_dok.Rows(i).Cells("wze_Kolejnosc").Value
                        nIId = dgv_dok.Rows(i).Cells("wze_Id").Value
                    End If
                End If
                i += 1
            Loop
        End If
        If OkA Then
            UstawDGV(False)
            ' After reloading, the moved row is found by id and made current again, so repeated
            ' clicks keep moving the same row.
            For Each row As DataGridViewRow In dgv_dok.Rows
                If row.Cells("wze_Id").Value = iId Then
                    dgv_dok.CurrentCell = row.Cells("mag_Nazwa")
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Moves the single selected row one place down within its group of equal wze_TypW and
    ''' wze_DokDefiniowalnyId. iidZmiany is only a flag: it is set once the walk reaches the row
    ''' with the selected order, and the next group row with a different order becomes the swap
    ''' partner. Example: orders 1, 2, 3 with 1 selected: the selected row gets 2 and the former 2
    ''' gets 1. A row already last in its group has no partner and nothing is executed.
    ''' </summary>
    Private Sub bt_down_Click(sender As Object, e As EventArgs) Handles bt_down.Click
        Dim kol, iId, iidZmiany, kolZmiany, IdZmiany, typWsad, DokId, i As Integer
        Dim sqltxt As String
        Dim OkA As Boolean = False
        iidZmiany = -1
        If dgv_dok.SelectedRows.Count = 1 Then
            kol = CInt(If(IsDBNull(dgv_dok.SelectedRows(0).Cells("wze_Kolejnosc").Value), 1, dgv_dok.SelectedRows(0).Cells("wze_Kolejnosc").Value))
            iId = CInt(dgv_dok.SelectedRows(0).Cells("wze_Id").Value)
            typWsad = CInt(dgv_dok.SelectedRows(0).Cells("wze_TypW").Value)
            DokId = CInt(dgv_dok.SelectedRows(0).Cells("wze_DokDefiniowalnyId").Value)
            i = 0
            Do While i > -1 AndAlso i < dgv_dok.Rows.Count
                If dgv_dok.Rows(i).Cells("wze_TypW").Value = typWsad AndAlso dgv_dok.Rows(i).Cells("wze_DokDefiniowalnyId").Value = DokId Then
                    If Not IsDBNull(dgv_dok.Rows(i).Cells("wze_Kolejnosc").Value) AndAlso dgv_dok.Rows(i).Cells("wze_Kolejnosc").Value = kol Then
                        iidZmiany = kol
                    Else
                        If iidZmiany > -1 Then
                            kolZmiany = CInt(dgv_dok.Rows(i).Cells("wze_Kolejnosc").Value)
                            IdZmiany = CInt(dgv_dok.Rows(i).Cells("wze_Id").Value)
                            sqltxt = "UPDATE dbo.ralsaza_EmailFSWzr SET wze_Kolejnosc=" + kolZmiany.ToString + " WHERE wze_id=" + CStr(iId) + "; " +
                                        "UPDATE dbo.ralsaza_EmailFSWzr SET wze_Kolejnosc=" + kol.ToString + " WHERE wze_id=" + CStr(IdZmiany) + "; "
                            OkA = Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, sqltxt, "Błąd zmiany kolejności", Nothing, Nothing, 1500)
                            i = -5
                        End If
                    End If
                End If
                i += 1
            Loop
        End If
        If OkA Then
            UstawDGV(False)
            For Each row As DataGridViewRow In dgv_dok.Rows
                If row.Cells("wze_Id").Value = iId Then
                    dgv_dok.CurrentCell = row.Cells("mag_Nazwa")
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Function DodajUpdSchematImportu(ByVal IdWpis As Integer, ByVal TypWydruku As Integer, ByVal WzorzecWydrukuId As Integer, ByVal MagazynId As Integer, ByVal CechaKhId As Integer, ByVal Waluta As String, ByVal KategoriaId As Integer, ByVal PanstwoId As Integer, ByVal WzorzecWysylkId As Integer, ByVal DokumentDefId As Integer, ByVal iPar1 As Integer, ByVal sPar1 As String) As Boolean
        Dim OKa As Boolean, sqltxt As String
        Dim param(0 To 0) As SqlClient.SqlParameter
        param(0) = New SqlClient.SqlParameter("@UwagiPodtEm", Strings.Left(sPar1, 50)) : param(0).SqlDbType = SqlDbType.NVarChar
        If IdWpis > 0 Then
            sqltxt = "UPDATE dbo.ralsaza_EmailFSWzr SET wze_TypW=" + TypWydruku.ToString +
                                            ",wze_IdWz=" + WzorzecWydrukuId.ToString +
                                            ",wze_MagId=" + MagazynId.ToString +
                                            ",wze_KhCecha=" + CechaKhId.ToString +
                                            ",wze_Waluta=" + Wspolne_RALSAZA.str2sqlQuot(Waluta, False) +
                                           ",wze_KatId=" + KategoriaId.ToString +
                                           ",wze_KrajId=" + PanstwoId.ToString +
                                           ",wze_htmId=" + WzorzecWysylkId.ToString +
                                           ",wze_DokDefiniowalnyId=" + DokumentDefId.ToString +
                                            ", wze_iPar1=" + iPar1.ToString + ", wze_sPar1=@UwagiPodtEm" +
                                            " WHERE wze_Id=" + IdWpis.ToString
        Else
            ' A new row's wze_Kolejnosc is computed in the same statement as MAX+1 within its
            ' wze_TypW and wze_DokDefiniowalnyId group, or 1 when the group is empty, which places
            ' it last in the order the up and down buttons walk.
            sqltxt = "INSERT INTO dbo.ralsaza_EmailFSWzr (wze_TypW,wze_IdWz,wze_MagId,wze_KhCecha,wze_Waluta, wze_KatId, wze_KrajId, wze_htmId, wze_DokDefiniowalnyId,wze_Kolejnosc,wze_iPar1,wze_sPar1) " +
                "VALUES (" + TypWydruku.ToString + "," + WzorzecWydrukuId.ToString + "," + MagazynId.ToString + "," + CechaKhId.ToString + "," +
                Wspolne_RALSAZA.str2sqlQuot(Waluta, False) + "," + KategoriaId.ToString + "," + PanstwoId.ToString + "," + WzorzecWysylkId.ToString + "," + DokumentDefId.ToString + "" +
                                ",(SELECT ISNULL (MAX (wze_Kolejnosc),0)+1 FROM dbo.ralsaza_EmailFSWzr WHERE wze_TypW=" + TypWydruku.ToString + " And wze_DokDefiniowalnyId=" + DokumentDefId.ToString + ")," + iPar1.ToString + ", @UwagiPodtEm)"
        End If
        OKa = Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, sqltxt, "Bład dodania/aktualizacji Schematu Wydruku/Wysyłki", Nothing, param, 1500)
        Return OKa
    End Function

    Private Sub dgv_dok_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_dok.KeyDown
        ' Delete and Insert keys on the grid run the same code as the delete and add buttons.
        If e.KeyCode = Keys.Delete Then bt_usun_dok_Click(Nothing, Nothing)
        If e.KeyCode = Keys.Insert Then bt_dodaj_dok_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the dialog for each selected row in turn, prefilled from the grid. Optional ids stored
    ''' as DBNull become -1, the defined-document id and the text-filter kind become 0, and texts
    ''' become empty. The loop stops after the first saved edit. A cancelled dialog moves on to the
    ''' next selected row.
    ''' </summary>
    Private Sub dgv_DblClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_dok.CellDoubleClick
        Dim fm As fm_DodajSchemat, czyOK As Boolean = False
        Dim IdPoz As Integer
        For Each rowX As DataGridViewRow In dgv_dok.SelectedRows
            IdPoz = CInt(rowX.Cells("wze_Id").Value)
            fm = New fm_DodajSchemat With {.ParamIdWpisu = IdPoz}
            ' The document type cannot be changed while editing, which keeps the row within its
            ' order group.
            fm.lk_TypWydruku.Enabled = False
            fm.ParamTypWydruku = CInt(rowX.Cells("wze_TypW").Value)
            fm.ParamDokDefiniowalny = CInt(If(IsDBNull(rowX.Cells("wze_DokDefiniowalnyId").Value), 0, rowX.Cells("wze_DokDefiniowalnyId").Value))
            fm.ParamWzorzecWydruku = CInt(rowX.Cells("wze_IdWz").Value)
            fm.ParamMagazyn = CInt(If(IsDBNull(rowX.Cells("wze_MagId").Value), -1, rowX.Cells("wze_MagId").Value))
            fm.ParamCechaKh = CInt(If(IsDBNull(rowX.Cells("wze_KhCecha").Value), -1, rowX.Cells("wze_KhCecha").Value))
            fm.ParamWaluta = CStr(If(IsDBNull(rowX.Cells("wze_Waluta").Value), "", rowX.Cells("wze_Waluta").Value))
            fm.ParamKategoria = CInt(If(IsDBNull(rowX.Cells("wze_KatId").Value), -1, rowX.Cells("wze_KatId").Value))
            fm.ParamPanstwo = CInt(If(IsDBNull(rowX.Cells("wze_KrajId").Value), -1, rowX.Cells("wze_KrajId").Value))
            fm.ParamWzorzecWysylki = CInt(If(IsDBNull(rowX.Cells("wze_htmId").Value), -1, rowX.Cells("wze_htmId").Value))
            fm.ParamsPar1 = CStr(If(IsDBNull(rowX.Cells("wze_sPar1").Value), "", rowX.Cells("wze_sPar1").Value))
            fm.ParamiPar1 = CInt(If(IsDBNull(rowX.Cells("wze_iPar1").Value), 0, rowX.Cells("wze_iPar1").Value))
            fm.RodzajWzorca = Me.RodzajWzorca
            fm.ShowDialog(Me)
            If fm.ParamWynikOK Then
                czyOK = DodajUpdSchematImportu(fm.ParamIdWpisu, fm.ParamTypWydruku, fm.ParamWzorzecWydruku, fm.ParamMagazyn, fm.ParamCechaKh, fm.ParamWaluta, fm.ParamKategoria, fm.ParamPanstwo, fm.ParamWzorzecWysylki, fm.ParamDokDefiniowalny, fm.ParamiPar1, fm.ParamsPar1)
            End If
            fm.Close() : fm.Dispose()
            If czyOK Then Exit For
        Next
        ' IdPoz now holds the id of the row that was saved, so that row is made current again
        ' after the reload.
        If czyOK Then
            UstawDGV(False)
            For Each row As DataGridViewRow In dgv_dok.Rows
                If row.Cells("wze_Id").Value = IdPoz Then
                    dgv_dok.CurrentCell = row.Cells("mag_Nazwa")
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds and runs the grid query for the current kind and filters, then shows and orders the
    ''' visible columns. With Czysty = True the grid is unbound and DtDok is emptied including its
    ''' columns, which is used for the first load. Later reloads pass False and keep them.
    ''' </summary>
    Private Sub UstawDGV(ByVal Czysty As Boolean)
        Dim sqltxt As String
        ' Missing ids are read back as -1 (currency as '') with labels such as '(dowolny)', which
        ' is the form the edit dialog is given. Template ids -1 and 2000000-2000002 get fixed
        ' names through the UNION, email templates flagged htm_Domyslny = 1 are prefixed with '*',
        ' and wze_iPar1 values 0-5 are turned into a readable description of the text filter.
        sqltxt = "Select S.wze_id, S.wze_TypW, T.wtp_Nazwa, S.wze_IdWz, W.wzw_Nazwa, ISNULL (S.wze_MagId,-1) As wze_MagId, Case When ISNULL (S.wze_MagId,-1)=-1 Then '(dowolny)' ELSE M.mag_Symbol+' - '+mag_Nazwa END as mag_Nazwa, " + Wspolne_RALSAZA.NewLine(1) +
            "ISNULL (S.wze_KhCecha,-1) as wze_KhCecha, CASE WHEN ISNULL (S.wze_KhCecha,-1)=-1 THEN '(dowolna)' ELSE C.ckh_Nazwa END as ckh_Nazwa, ISNULL (S.wze_Waluta,'') as wze_Waluta, CASE WHEN ISNULL (S.wze_Waluta,'')='' THEN '(dowolna)' ELSE S.wze_Waluta END as wal_Nazwa, " + Wspolne_RALSAZA.NewLine(1) +
            "ISNULL (S.wze_KatId,-1) As wze_KatId, CASE WHEN ISNULL (S.wze_KatId,-1)=-1 Then '(dowolna)' ELSE K.kat_Nazwa END as kat_Nazwa, " + Wspolne_RALSAZA.NewLine(1) +
            "ISNULL (S.wze_KrajId,-1) As wze_KrajId, CASE WHEN ISNULL (S.wze_KrajId,-1)=-1 Then '(dowolne)' WHEN S.wze_KrajId=0 THEN 'Inne niż Polska' ELSE PA.pa_Nazwa END as pa_Nazwa, " + Wspolne_RALSAZA.NewLine(1) +
            "ISNULL (S.wze_htmId,-1) As wze_htmId, ISNULL (wze_DokDefiniowalnyId,0) as wze_DokDefiniowalnyId, CASE WHEN ISNULL (S.wze_htmId,-1)=-1 Then '(domyślny)' ELSE HT.htm_Nazwa END as htm_Nazwa, wze_Kolejnosc, " + Wspolne_RALSAZA.NewLine(1) +
            "wze_iPar1, wze_sPar1, CASE ISNULL (wze_iPar1,0) WHEN 0 THEN 'Brak filtra' WHEN 1 THEN 'Podtytul zawiera: '+wze_sPar1 WHEN 2 THEN 'Podtytul rozp.: ' + wze_sPar1 WHEN 3 THEN 'Uwagi zawierają: ' +wze_sPar1 WHEN 4 THEN 'Uwagi rozp.:'+wze_sPar1 WHEN 5 THEN 'Email zawiera: '+wze_sPar1 END as iPar1_info " + Wspolne_RALSAZA.NewLine(1) +
            "FROM dbo.ralsaza_EmailFSWzr S LEFT JOIN (SELECT wzw_id, wzw_nazwa FROM dbo.wy_Wzorzec UNION SELECT CAST (-1 as int) as wzw_id, '(D) Wzorzec wydruku domyślny' as wzw_Nazwa UNION SELECT CAST (2000000 as int) as wzw_id, 'Kompensata' as wzw_Nazwa UNION SELECT CAST (2000001 as int) as wzw_id, 'Kompensata po angielsku' as wzw_Nazwa UNION SELECT CAST (2000002 as int) as wzw_id, 'Kompensata po niemiecku' as wzw_Nazwa) W ON W.wzw_Id=S.wze_IdWz LEFT JOIN dbo.wy_Typ T ON T.wtp_id=S.wze_TypW " + Wspolne_RALSAZA.NewLine(1) +
            "LEFT JOIN dbo.sl_CechaKh C On C.ckh_id=S.wze_KhCecha LEFT JOIN dbo.sl_Magazyn M On M.mag_Id=S.wze_MagId LEFT JOIN dbo.sl_Kategoria K On K.kat_Id=S.wze_KatId " + Wspolne_RALSAZA.NewLine(1) +
            "LEFT JOIN (SELECT pa_id, CASE WHEN pa_Nazwa='Polska' THEN 'Polska lub niezdefiniowane' ELSE pa_Nazwa END as pa_Nazwa FROM dbo.sl_Panstwo) as PA ON PA.pa_id=S.wze_KrajId " + Wspolne_RALSAZA.NewLine(1) +
            "LEFT JOIN (SELECT htm_id, CASE WHEN htm_Domyslny=1 THEN '*' ELSE '' END + htm_Nazwa as htm_Nazwa FROM dbo.ralsaza_EmailHTMLNal) as HT ON HT.htm_id=S.wze_htmId" + Wspolne_RALSAZA.NewLine(1) +
            "WHERE wze_TypW"
        ' The kind decides which wze_TypW values are listed. Only 1, 2 and 3 complete the WHERE
        ' clause started above.
        Select Case RodzajWzorca
            Case 1 : sqltxt += ">0"
            Case 2 : sqltxt += "=-2"
            Case 3 : sqltxt += "=-3"
        End Select
        sqltxt += " " + Wspolne_RALSAZA.NewLine(1)
        ' A filter left on its 'any' choice adds no condition. Otherwise the stored column, with
        ' NULL mapped to -1 or '', must equal the chosen id, or for currency the chosen name.
        If cmbM_Magazyn.MagazynDowolny = False Then sqltxt += " AND ISNULL (S.wze_MagId, -1)=" + cmbM_Magazyn.MagazynId.ToString + " " + Environment.NewLine
        If cmbM_Waluta.WybranaOpcjaDowolny = False Then sqltxt += " AND ISNULL (S.wze_Waluta,'')=" + Wspolne_RALSAZA.str2sqlQuot(cmbM_Waluta.WybranaNazwa, False) + " " + Environment.NewLine
        If cmbM_CechaKh.WybranaOpcjaDowolny = False Then sqltxt += " AND ISNULL (S.wze_KhCecha,-1)=" + cmbM_CechaKh.WybraneId.ToString + " " + Environment.NewLine
        If RodzajWzorca = 1 Then If cmbM_Wzorzec.WybranaOpcjaDowolny = False Then sqltxt += " AND wze_TypW=" + cmbM_Wzorzec.WybraneId.ToString + " " + Environment.NewLine
        If cmbM_Kategoria.WybranaOpcjaDowolny = False Then sqltxt += " AND ISNULL (wze_KatId,-1)=" + cmbM_Kategoria.WybraneId.ToString + " " + Environment.NewLine
        If cmbM_Panstwo.WybranaOpcjaDowolny = False Then sqltxt += " AND ISNULL (wze_KrajId,-1)=" + cmbM_Panstwo.WybraneId.ToString + " " + Environment.NewLine
        ' This order keeps each wze_TypW and wze_DokDefiniowalnyId group together and sorted by
        ' wze_Kolejnosc, which the up and down buttons need to find a row's neighbour.
        sqltxt += "ORDER BY wze_TypW, ISNULL (wze_DokDefiniowalnyId,0), wze_Kolejnosc"
        If Czysty Then
            dgv_dok.DataSource = Nothing
            DtDok.Clear() : DtDok.Rows.Clear() : DtDok.Columns.Clear()
        End If
        Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, DtDok, sqltxt, "Błąd przygotowania tabeli schematu doboru wzorców", Nothing, 1500, Nothing)
        ' A result with no columns is taken as a failed query: the grid is not rebound and only
        ' the rows are cleared.
        If DtDok.Columns.Count > 0 Then
            dgv_dok.DataSource = DtDok
            ' Pending window messages are processed after binding and before the columns are
            ' configured.
            Application.DoEvents()
            ' Every column is hidden first, and then only the ones listed below are shown with
            ' their headers, widths and display positions.
            For Each col As DataColumn In DtDok.Columns
                dgv_dok.Columns(col.ColumnName).Visible = False
            Next
            dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' Kind 1 shows the document type and print template name first. The other kinds show
            ' the email template name in their place.
            If RodzajWzorca = 1 Then
                dgv_dok.Columns("wtp_Nazwa").Visible = True : dgv_dok.Columns("wtp_Nazwa").HeaderText = "Typ Wzorca Wydruku" : dgv_dok.Columns("wtp_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("wtp_Nazwa").DisplayIndex = 0 : dgv_dok.Columns("wtp_Nazwa").FillWeight = 130
                dgv_dok.Columns("wzw_Nazwa").Visible = True : dgv_dok.Columns("wzw_Nazwa").HeaderText = "Nazwa Wzorca Wydruku" : dgv_dok.Columns("wzw_Nazwa").DisplayIndex = 1 : dgv_dok.Columns("wzw_Nazwa").FillWeight = 200
            Else
                dgv_dok.Columns("wtp_Nazwa").Visible = False
                dgv_dok.Columns("htm_Nazwa").Visible = True : dgv_dok.Columns("htm_Nazwa").HeaderText = "Nazwa Wzorca Wysyłki Email" : dgv_dok.Columns("htm_Nazwa").DisplayIndex = 1 : dgv_dok.Columns("htm_Nazwa").FillWeight = 200
            End If
            dgv_dok.Columns("mag_Nazwa").Visible = True : dgv_dok.Columns("mag_Nazwa").HeaderText = "Magazyn" : dgv_dok.Columns("mag_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("mag_Nazwa").FillWeight = 100 : dgv_dok.Columns("mag_Nazwa").DisplayIndex = 2
            dgv_dok.Columns("ckh_Nazwa").Visible = True : dgv_dok.Columns("ckh_Nazwa").HeaderText = "Cecha Kontrahenta" : dgv_dok.Columns("ckh_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("ckh_Nazwa").FillWeight = 100 : dgv_dok.Columns("ckh_Nazwa").DisplayIndex = 3
            dgv_dok.Columns("wal_Nazwa").Visible = True : dgv_dok.Columns("wal_Nazwa").HeaderText = "Waluta" : dgv_dok.Columns("wal_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("wal_Nazwa").FillWeight = 55 : dgv_dok.Columns("wal_Nazwa").DisplayIndex = 4
            dgv_dok.Columns("kat_Nazwa").Visible = True : dgv_dok.Columns("kat_Nazwa").HeaderText = "Kategoria" : dgv_dok.Columns("kat_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("kat_Nazwa").FillWeight = 100 : dgv_dok.Columns("kat_Nazwa").DisplayIndex = 5
            dgv_dok.Columns("pa_Nazwa").Visible = True : dgv_dok.Columns("pa_Nazwa").HeaderText = "Państwo" : dgv_dok.Columns("pa_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("pa_Nazwa").FillWeight = 100 : dgv_dok.Columns("pa_Nazwa").DisplayIndex = 6
            dgv_dok.Columns("iPar1_info").Visible = True : dgv_dok.Columns("iPar1_info").HeaderText = "Uwagi/Podtytul/Email" : dgv_dok.Columns("iPar1_info").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("iPar1_info").FillWeight = 100 : dgv_dok.Columns("iPar1_info").DisplayIndex = 6
            ' For kind 1 the email template column is shown later, after the text-filter
            ' description.
            If RodzajWzorca = 1 Then dgv_dok.Columns("htm_Nazwa").Visible = True : dgv_dok.Columns("htm_Nazwa").HeaderText = "Nazwa Wzorca Wysyłki Email" : dgv_dok.Columns("htm_Nazwa").DisplayIndex = 7 : dgv_dok.Columns("htm_Nazwa").FillWeight = 200
            dgv_dok.Columns("wze_Kolejnosc").Visible = True : dgv_dok.Columns("wze_Kolejnosc").HeaderText = "Kolejność" : dgv_dok.Columns("wze_Kolejnosc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("wze_Kolejnosc").DisplayIndex = 8 : dgv_dok.Columns("wze_Kolejnosc").FillWeight = 70
            dgv_dok.Focus()
        Else
            DtDok.Rows.Clear()
        End If
    End Sub

End Class
