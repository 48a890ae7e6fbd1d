''' <summary>
''' A Windows form that totals net and gross turnover per paying contractor over a chosen period. It
''' filters by product traits and groups, a hand-picked product list, contractor traits and groups,
''' warehouses and document types. Load must run first: it binds each Wybor_Opcji selector to its
''' link label, sets the period and preselects document types. Clicking the product link fills
''' LWybraneTw. bt_Wylicz_Click reads all these selections into one SQL query over the sales and
''' purchase views, fills DtDane and binds it to the grid.
''' </summary>
Public Class fm_KreatorWyboruKh

  ''' <summary>
  ''' Each selector is bound to a link label in Load, and its checked ids become an IN (...) list in
  ''' bt_Wylicz_Click unless its "dowolna"/"dowolny" option is checked.
  ''' </summary>
  Friend opc_CechaTw As New Wybor_Opcji
  Friend opc_GrupaTw As New Wybor_Opcji
  Friend opc_TwLista As New Wybor_Opcji

  Friend opc_CechaKh As New Wybor_Opcji
  Friend opc_GrupaKh As New Wybor_Opcji

  Friend opc_Dokumenty As New Wybor_Opcji
  Friend opc_Magazyn As New Wybor_Opcji

  ''' <summary>
  ''' Ids of the hand-picked products. When it is empty, no product filter is added, and it is also
  ''' passed to GTTwListInit as the current selection.
  ''' </summary>
  Public LWybraneTw As New Generic.List(Of Integer)()
  ''' <summary>
  ''' Period whose DataOd and DataDo bound the BETWEEN on dok_DataWyst. Load starts it at
  ''' Ostatnie30Dni.
  ''' </summary>
  Friend Okres As New GT_WyborDaty

  ''' <summary>
  ''' Upper bound 14 gives 15 slots, indices 0 to 14, all filled in Load.
  ''' </summary>
  Friend doksp(14) As Wybor_Opcji.StrDaneOpcjiPozycje

  Friend DtDane As New DataTable

  Private Sub lk_Tw_Poj_Lista_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lk_Tw_Poj_Lista.LinkClicked
    Dim opisNazwy As String = ""
    ' Opens the product picker seeded with LWybraneTw. A non-empty result replaces the selection,
    ' and an empty one resets the link to "(dowolne)" with no product filter.
    Dim ld As List(Of GT_TwList.StrTwResult) = GT_TwList.GTTwListInit(Me, Form1.Myconn.SqlConn, GT_TwList.RodzajTowarowEnum.Towar + GT_TwList.RodzajTowarowEnum.Usługa, False, True, True, True, True, True, "", LWybraneTw, "RalsaZaTwLista", "")
    If ld.Count > 0 Then
      lk_Tw_Poj_Lista.Text = "Wybrano towarów: " + (ld.Count).ToString
      LWybraneTw.Clear()
      For Each t As GT_TwList.StrTwResult In ld
        LWybraneTw.Add(t.twId)
        ' ld.Count does not change inside the loop, so either every name goes into the tooltip or
        ' none does. For example, 3 products give three "name (symbol)" lines, while 60 products
        ' leave opisNazwy empty and the tooltip falls back to "Wybrano towarów: 60".
        If ld.Count < 50 Then opisNazwy = opisNazwy + t.twNazwa + " (" + t.twSymbol + ")" + NewLine(1)
      Next
      If Not String.IsNullOrEmpty(opisNazwy) Then
        ToolTip1.SetToolTip(Me.lk_Tw_Poj_Lista, opisNazwy)
      Else
        ToolTip1.SetToolTip(Me.lk_Tw_Poj_Lista, lk_Tw_Poj_Lista.Text)
      End If
    Else
      lk_Tw_Poj_Lista.Text = "(dowolne) ▼"
      ToolTip1.SetToolTip(Me.lk_Tw_Poj_Lista, "")
      LWybraneTw.Clear()
    End If
  End Sub

  Private Sub fm_KreatorWyboruKh_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    Dim ret As Boolean = True
    ' ret chains the setup, so each Init or ZaznaczID call runs only if every earlier one returned
    ' True. One failure skips the remaining selectors and Okres, but the code from the product
    ' link text onward still runs.
    If ret Then ret = opc_CechaTw.Init(Me.lk_Tw_Cecha_Lista, "Wybierz cechy towarów", Form1.Myconn.SqlConn, "SELECT ctw_id, ctw_nazwa FROM dbo.sl_CechaTw", True, True, "dowolna", False, ToolTip1, Nothing, False)
    If ret Then ret = opc_CechaTw.ZaznaczID(-1, True)
    If ret Then ret = opc_GrupaTw.Init(Me.lk_Tw_Grupa_Lista, "Wybierz grupy towarów", Form1.Myconn.SqlConn, "SELECT grt_id, grt_nazwa FROM dbo.sl_GrupaTw", True, True, "dowolna", True, ToolTip1, Nothing, False)
    If ret Then ret = opc_GrupaTw.ZaznaczID(-1, True)
    If ret Then ret = opc_CechaKh.Init(Me.lk_Kh_Cecha_Lista, "Wybierz cechy kontrahentów", Form1.Myconn.SqlConn, "SELECT ckh_id, ckh_nazwa FROM dbo.sl_CechaKh", True, True, "dowolna", False, ToolTip1, Nothing, False)
    If ret Then ret = opc_CechaKh.ZaznaczID(-1, True)
    If ret Then ret = opc_GrupaKh.Init(Me.lk_Kh_Grupa_Lista, "Wybierz grupy kontrahentów", Form1.Myconn.SqlConn, "SELECT grk_id, grk_nazwa FROM dbo.sl_GrupaKh", True, True, "dowolna", True, ToolTip1, Nothing, False)
    If ret Then ret = opc_GrupaKh.ZaznaczID(-1, True)
    If ret Then ret = opc_Magazyn.Init(Me.lk_Magazyny_Lista, "Wybierz Magazyny", Form1.Myconn.SqlConn, "SELECT mag_id, mag_Symbol+' - '+mag_Nazwa as mag_Nazwa FROM dbo.sl_Magazyn WHERE mag_Status=1", True, True, "dowolny", False, ToolTip1, Nothing, False)
    If ret Then ret = opc_Magazyn.ZaznaczID(-1, True)
    If ret Then ret = Okres.Init(Me.lk_Okres, enumWyborDatyOkresy.Ostatnie30Dni)

    Me.lk_Tw_Poj_Lista.Text = "(dowolne) ▼"

    doksp(0) = New Wybor_Opcji.StrDaneOpcjiPozycje(131072, "FS - Faktura Sprzedaży", "FS")
    doksp(1) = New Wybor_Opcji.StrDaneOpcjiPozycje(131073, "FSd - Faktura Sprzedaży detaliczna", "FSd")
    doksp(2) = New Wybor_Opcji.StrDaneOpcjiPozycje(131074, "FSz - Faktura Sprzedaży zbiorcza", "FSz")
    doksp(3) = New Wybor_Opcji.StrDaneOpcjiPozycje(131075, "FSzal - Faktura Sprzedaży zaliczkowa", "FSzal")
    doksp(4) = New Wybor_Opcji.StrDaneOpcjiPozycje(131076, "FSzc - Faktura Sprzedaży zaliczkowa cząstkowa", "FSzc")
    doksp(5) = New Wybor_Opcji.StrDaneOpcjiPozycje(131077, "FSzk - Faktura Sprzedaży zaliczkowa końcowa", "FSzk")
    doksp(6) = New Wybor_Opcji.StrDaneOpcjiPozycje(4063232, "FM - Faktura Sprzedaży Marża", "FM")
    doksp(7) = New Wybor_Opcji.StrDaneOpcjiPozycje(393216, "KFS - Korekta Faktury Sprzedaży", "KFS")
    doksp(8) = New Wybor_Opcji.StrDaneOpcjiPozycje(393217, "KFSn - Korekta Faktury Sprzedaży do nieistniejącego", "KFSn")
    doksp(9) = New Wybor_Opcji.StrDaneOpcjiPozycje(393218, "KFSz - Korekta Faktury Sprzedaży zaliczkowej", "KFSz")
    doksp(10) = New Wybor_Opcji.StrDaneOpcjiPozycje(1376258, "PAi - Paragon Imienny", "PAi")

    doksp(11) = New Wybor_Opcji.StrDaneOpcjiPozycje(65536, "FZ - Faktura zakupu", "FZ")
    doksp(12) = New Wybor_Opcji.StrDaneOpcjiPozycje(65537, "FZz - Faktura zakupu zbiorca", "FZz")
    doksp(13) = New Wybor_Opcji.StrDaneOpcjiPozycje(327680, "KFZ - Korekta faktury zakupu", "KFZ")
    doksp(14) = New Wybor_Opcji.StrDaneOpcjiPozycje(327681, "KFZn - Korekta faktury zakupu do nieistniejącego", "KFZn")

    ' Set before Init so the setting is already in place when Init builds the link text.
    opc_Dokumenty.TekstLinkaBezSpacji = True
    ' This Init runs only if the earlier setup succeeded, and its own result is ignored. The
    ' preselection loop below runs either way.
    If ret Then opc_Dokumenty.Init(Me.lk_Dokumenty, "Wybierz dokumenty", doksp, False, "dowolna", False, ToolTip1, False)
    ' Checks every document type except ids 65536, 65537, 327680 and 327681 (labelled FZ, FZz,
    ' KFZ, KFZn), so the 11 sales entries start checked.
    For dt = 0 To doksp.Length - 1
      If doksp(dt).OpcId <> 65536 And doksp(dt).OpcId <> 65537 And doksp(dt).OpcId <> 327680 And doksp(dt).OpcId <> 327681 Then
        opc_Dokumenty.ZaznaczID(doksp(dt).OpcId, False)
      End If
    Next

  End Sub

  Private Sub bt_Wylicz_Click(sender As System.Object, e As System.EventArgs) Handles bt_Wylicz.Click
    Dim sSqlS As String = ""
    Dim sSqlR As String = ""

    ' Column part of the inner query. A row whose ob_TowRodzaj has bit 16 set adds 0; other rows
    ' add their value multiplied by ob_Znak.
    sSqlS = "SELECT K.kh_Id, K.kh_Symbol as Symbol, A.adr_Nazwa as Nazwa, A.adr_Adres as Adres, A.adr_Miejscowosc as Miasto, A.adr_NIP as NIP, " +
            "SUM(CASE WHEN (V.ob_TowRodzaj&16)>0 THEN 0 ELSE V.ob_WartNetto * V.ob_Znak END) as WartN, " +
            "SUM(CASE WHEN (V.ob_TowRodzaj&16)>0 THEN 0 ELSE V.ob_WartBrutto * V.ob_Znak END) as WartB " + NewLine(1)
    ' sSqlR holds the FROM, WHERE and GROUP BY text shared by both halves of the UNION. Any change
    ' here applies to the sales and purchase views alike.
    sSqlR = "FROM dbo.vwZstSprzWgKhnt V INNER JOIN dbo.dok__Dokument D ON V.dok_id=D.dok_id LEFT JOIN dbo.tw__Towar T ON V.ob_TowId=T.tw_id " +
            "LEFT JOIN dbo.kh__Kontrahent K ON K.kh_id=V.dok_PlatnikId LEFT JOIN dbo.adr__Ewid A ON (A.adr_TypAdresu=1 AND A.adr_IdObiektu=V.dok_PlatnikId) " + NewLine(1)

    sSqlR = sSqlR + "LEFT JOIN dbo.sl_GrupaKh GK ON GK.grk_id=K.kh_IdGrupa " + NewLine(1)

    ' Mask 31 keeps rows with any of the low five bits set. Rows whose only set bit is 16 still
    ' pass, so their contractor can appear with 0 totals.
    sSqlR = sSqlR + "WHERE K.kh_Jednorazowy=0 AND V.dok_Status<>2 AND (V.dok_DataWyst BETWEEN " + dt2str(Okres.DataOd, Daty2StrEnum.Dt2StrSQLCast) + " AND " + dt2str(Okres.DataDo, Daty2StrEnum.Dt2StrSQLCast) + ") AND V.ob_TowRodzaj & 31 > 0 " + NewLine(1)

    ' ISNULL maps a contractor with no group to 0, so such contractors match only if 0 is among
    ' the selected ids.
    If Not opc_GrupaKh.IsDowolneChecked Then sSqlR = sSqlR + " AND ISNULL (K.kh_IdGrupa, 0) IN (" + opc_GrupaKh.ZaznaczoneIdSQLStr + ") " + NewLine(1)
    If Not opc_CechaKh.IsDowolneChecked Then sSqlR = sSqlR + " AND K.kh_id IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_IdCecha IN (" + opc_CechaKh.ZaznaczoneIdSQLStr + ")) " + NewLine(1)
    If Not opc_GrupaTw.IsDowolneChecked Then sSqlR = sSqlR + " AND ISNULL (T.tw_IdGrupa, 0) IN (" + opc_GrupaTw.ZaznaczoneIdSQLStr + ") " + NewLine(1)
    If Not opc_CechaTw.IsDowolneChecked Then sSqlR = sSqlR + " AND T.tw_id IN (SELECT cht_IdTowar FROM dbo.tw_CechaTw WHERE cht_IdCecha IN (" + opc_CechaTw.ZaznaczoneIdSQLStr + ")) " + NewLine(1)
    If Not opc_Magazyn.IsDowolneChecked Then sSqlR = sSqlR + " AND ISNULL (V.dok_MagId, 0) IN (" + opc_Magazyn.ZaznaczoneIdSQLStr + ") " + NewLine(1)

    ' Unlike the filters above, this one is always added, with no IsDowolneChecked test.
    sSqlR = sSqlR + "AND (dbo.fnMAKE_DOKPARAM(V.dok_Typ, V.dok_Podtyp) IN (" + opc_Dokumenty.ZaznaczoneIdSQLStr + ")) " + NewLine(1)

    If LWybraneTw.Count > 0 Then
      sSqlR = sSqlR & " AND (V.ob_TowId  IN ("
      Dim liTw As String = ""
      For Each t As Integer In LWybraneTw
        ' Joins the ids with commas, so {5, 9, 12} becomes "5,9,12".
        liTw = liTw & If(liTw.Length > 0, ",", "") & t.ToString
      Next
      sSqlR = sSqlR + liTw + ")) " + NewLine(1)
    End If

    sSqlR = sSqlR + "GROUP BY K.kh_Id, kh_Symbol, A.adr_Nazwa, A.adr_Adres, A.adr_Miejscowosc, A.adr_NIP"
    Dim sSql As String = ""
    ' The second half is the same text with the view name swapped to vwZstZakWgKhnt. The outer
    ' GROUP BY adds both halves per contractor, so 1000 from sales plus 200 from purchases gives
    ' WartN = 1200.
    sSql = "SELECT kh_Id, Symbol, Nazwa, Adres, Miasto, NIP, SUM(WartN) As WartN, SUM(WartB) As WartB  " +
           "FROM (" + sSqlS + sSqlR + NewLine(1) + "UNION ALL " + (sSqlS + sSqlR).Replace("vwZstSprzWgKhnt", "vwZstZakWgKhnt") + ") AS A "
    sSql = sSql + "GROUP BY kh_Id, Symbol, Nazwa, Adres, Miasto, NIP "
    ' The minimum applies to net value only and only when it is above zero. ToString follows the
    ' current culture, so a comma decimal separator is turned into a dot, for example 1500,50
    ' becomes 1500.50.
    If num_obrotMin.Value > 0 Then sSql = sSql + " HAVING SUM(WartN)>" + num_obrotMin.Value.ToString.Replace(",", ".") + " "
    sSql = sSql + "ORDER BY Nazwa, Symbol"

    ' Unbinding first keeps the old results off the grid while the query runs and after a failure.
    dgv_dok.DataSource = Nothing
    Me.Cursor = Cursors.WaitCursor

    ' The grid is bound and its columns set up only when sql_Select returns True. Otherwise the
    ' grid stays empty.
    If sql_Select(Form1.Myconn.SqlConn, True, DtDane, sSql, "Błąd wyliczenia danych", Nothing, 1500, Nothing) Then

      dgv_dok.DataSource = DtDane
      dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
      ' Columns are looked up by the aliases from the SELECT, so renaming an alias there breaks
      ' these lines. Adres, Miasto and NIP keep their default settings.
      dgv_dok.Columns.Item("kh_Id").Visible = False
      dgv_dok.Columns.Item("Symbol").Visible = True
      dgv_dok.Columns.Item("Symbol").FillWeight = 80
      dgv_dok.Columns.Item("Nazwa").Visible = True
      dgv_dok.Columns.Item("Nazwa").FillWeight = 150

      dgv_dok.Columns.Item("WartN").Visible = True
      dgv_dok.Columns.Item("WartN").HeaderText = "Wart. Netto"
      dgv_dok.Columns.Item("WartN").DefaultCellStyle.Format = "###,###,###,##0.00"
      dgv_dok.Columns.Item("WartN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      dgv_dok.Columns.Item("WartN").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
      dgv_dok.Columns.Item("WartN").Resizable = DataGridViewTriState.NotSet
      dgv_dok.Columns.Item("WartN").Width = 110

      dgv_dok.Columns.Item("WartB").Visible = True
      dgv_dok.Columns.Item("WartB").HeaderText = "Wart. Brutto"
      dgv_dok.Columns.Item("WartB").DefaultCellStyle.Format = "###,###,###,##0.00"
      dgv_dok.Columns.Item("WartB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      dgv_dok.Columns.Item("WartB").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
      dgv_dok.Columns.Item("WartB").Resizable = DataGridViewTriState.NotSet
      dgv_dok.Columns.Item("WartB").Width = 110

    End If

    ' Reached whether or not the query succeeded, so the wait cursor is always cleared.
    Me.Cursor = Cursors.Default

  End Sub


  ''' <summary>
  ''' Only closes the form. DtDane and the selections stay in this form's Public and Friend fields.
  ''' </summary>
  Private Sub bt_uzyj_Click(sender As System.Object, e As System.EventArgs) Handles bt_uzyj.Click
    Me.Close()
  End Sub
End Class
