''' <summary>
''' Lets the user pick rows for the mode held in Rodzaj (InfoFS, InfoNal, WezwanieEmail or KSeF) and
''' hands the ticked ones back through RowResult and WynikOK. Load restores the saved filter choices
''' and takes a base query from Form1. UstawDGV rebuilds DtDok from the database and folds it into
''' DtKh, one row per PlatnikId; it is reached through lk_Odswiez_LinkClicked whenever a filter
''' changes. The Zaznacz tick lives in both tables, and the click, key and menu handlers keep a DtKh
''' row's tick in step with the DtDok rows of the same PlatnikId. Sposob 1 shows only the document
''' grid, Sposob 2 adds the grouped grid, which filters the documents, and closing the form writes
''' the filter choices back for the next Load.
''' </summary>
Public Class fm_WyborPozycjiDodanie

    ''' <summary>
    ''' Must be set before the form loads, because Load picks the saved-setting keys, the base query
    ''' and the visible filters from it; any value other than the four handled cases makes Load
    ''' close the form.
    ''' </summary>
    Friend Rodzaj As Form1.IdWiadomosciEnum
    ''' <summary>
    ''' Passed to Form1.DodajWezwaniaAutomatSQL in the WezwanieEmail case; nothing in this form
    ''' changes it from -1.
    ''' </summary>
    Private WzorzecId As Integer = -1
    ''' <summary>
    ''' Result for the caller: the DtDok rows ticked when OK was pressed, or an empty array after
    ''' Cancel or before any choice.
    ''' </summary>
    Friend RowResult As DataRow() = {}
    ''' <summary>
    ''' True only after OK, so a caller should read RowResult only when this is set.
    ''' </summary>
    Friend WynikOK As Boolean = False
    ''' <summary>
    ''' Load passes this date to the InfoFS, KSeF and WezwanieEmail query builders, so a caller's
    ''' value must be in place before the form loads.
    ''' </summary>
    Friend DataWys As Date = Date.Now
    ''' <summary>
    ''' Rows of the last UstawDGV query; the wrapper query puts the Zaznacz tick first, which is why
    ''' the redraw loops address it as column 0.
    ''' </summary>
    Private DtDok As New DataTable
    ''' <summary>
    ''' Flags of the group in IdGrupyFlag, read once in Load only to fill cmbM_Flaga.
    ''' </summary>
    Private DtFlagi As New DataTable
    ''' <summary>
    ''' One row per PlatnikId found in DtDok, built in UstawDGV; its MagId column holds the count of
    ''' DtDok rows for that id, and its Zaznacz is kept in step with them.
    ''' </summary>
    Private DtKh As New DataTable
    ''' <summary>
    ''' Its DataOd and DataDo become the outer BETWEEN on Data in UstawDGV; its period kind is saved
    ''' on close.
    ''' </summary>
    Private ReadOnly CmbM_Okres As New GT_WyborDaty
    Private ReadOnly CmbM_Mag As New GT_WyborMagazynu
    Private ReadOnly cmbM_Wysl As New ComboMenuBox
    Private ReadOnly cmbM_Zgoda As New ComboMenuBox
    Private ReadOnly cmbM_Nal As New ComboMenuBox
    Private ReadOnly cmbM_Flaga As New ComboMenuBox
    ''' <summary>
    ''' Display choice: id 1 shows only the document grid, id 2 adds the grouped grid; most handlers
    ''' branch on this id.
    ''' </summary>
    Private ReadOnly cmbM_Sposob As New ComboMenuBox
    Private ReadOnly cmbM_KSeF As New ComboMenuBox
    ''' <summary>
    ''' Type choice shown for InfoFS and KSeF; its option ids are dok_Typ values placed straight
    ''' into the query.
    ''' </summary>
    Private ReadOnly cmbM_TypDok As New Wybor_Opcji

    Private Sub bt_Ok_Click(sender As Object, e As EventArgs) Handles bt_Ok.Click
        ' Select reads the whole table, not the filtered view. Ticked rows hidden by a filter or
        ' by the payer choice are returned as well. A tick set in code on the current row is an open
        ' edit of that row under Mono until the edit is ended.
        Me.BindingContext(DtDok).EndCurrentEdit()
        RowResult = DtDok.Select("Zaznacz=1")
        WynikOK = True
        Me.Close()
    End Sub
    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        ' Cancel returns no rows even when some were ticked.
        RowResult = {}
        WynikOK = False
        Me.Close()
    End Sub
    Private Sub fm_WyborPozycjiDodanie_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F8 opens the search panel, or closes it through the same handler as its close button
        ' when it is already open.
        If e.KeyCode = Keys.F8 Then
            If PanelF8.Visible = True Then
                Call bt_F8_Zamknij_Click(Nothing, Nothing)
            Else
                PanelF8.Visible = True
                tx_F8.Focus()
                tx_F8.SelectAll()
                ' With no CancelButton, Esc in the search box reaches tx_F8's key handler instead
                ' of closing the form; bt_F8_Zamknij_Click gives bt_Anuluj back.
                Me.CancelButton = Nothing
            End If
        End If
        ' F5 reloads; lk_Odswiez_LinkClicked does nothing until Load has set LInit.
        If e.KeyCode = Keys.F5 Then
            Call lk_Odswiez_LinkClicked(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Switches the split layout between the two views and sets DtDok's filter to match; registered
    ''' as cmbM_Sposob's callback and also called at the end of Load, after the first data load.
    ''' </summary>
    Private Sub ZmianaSposobuWyswietlania()
        Dim PlId As Integer

        If cmbM_Sposob.WybraneId = 2 Then
            'w.g. Kontrahentów
            dgv_kh.Visible = False
            dgv_kh.ScrollBars = ScrollBars.None
            Application.DoEvents()
            ' Both panels open, each kept at least 150 pixels wide.
            SplCont1.Panel1Collapsed = False
            SplCont1.Panel1MinSize = 150
            SplCont1.Panel2Collapsed = False
            SplCont1.Panel2MinSize = 150
            ' Only the first selected DtKh row counts, because the loop exits after one row: its
            ' documents become the only ones shown, a PlatnikId of zero or less shows none through
            ' the filter 1=0, and a DBNull PlatnikId or no selection leaves the filter as it was.
            For Each xrow As DataGridViewRow In dgv_kh.SelectedRows
                If Not IsDBNull(xrow.Cells("PlatnikId").Value) Then
                    PlId = CInt(xrow.Cells("PlatnikId").Value)
                    If PlId > 0 Then
                        DtDok.DefaultView.RowFilter = "PlatnikId=" & PlId.ToString
                    Else
                        DtDok.DefaultView.RowFilter = "1=0"
                    End If
                End If
                Exit For
            Next
            dgv_kh.Visible = True
            dgv_kh.ScrollBars = ScrollBars.Both
            Application.DoEvents()
            dgv_kh.Refresh()
            dgv_dok.Refresh()
            Application.DoEvents()
        Else
            'w.g. Dokumentów
            SplCont1.Panel1Collapsed = True
            SplCont1.Panel1MinSize = 0
            SplCont1.Panel2Collapsed = False
            SplCont1.Panel2MinSize = 150
            DtDok.DefaultView.RowFilter = ""

        End If

        ' An open F8 search is applied again, since that handler sets the row filters of both
        ' tables for the current view.
        If PanelF8.Visible Then Call bt_F8_OK_Click(Nothing, Nothing)
    End Sub
#Region "zmienne globalne"
    ''' <summary>
    ''' Set at the end of Load from the setup result; until then lk_Odswiez_LinkClicked ignores
    ''' every call, including filter callbacks that fire while the saved choices are being applied.
    ''' </summary>
    Private LInit As Boolean = False
    ''' <summary>
    ''' Base query parts from Form1, chosen per mode in Load; UstawDGV wraps sSelect and sFrom, adds
    ''' its own conditions and appends sOrder, and never reads sWhere.
    ''' </summary>
    Private cSql As New Form1.cZapytanieSQL
    ''' <summary>
    ''' Group used to load DtFlagi: 4 for InfoFS and KSeF, 1 for InfoNal and WezwanieEmail.
    ''' </summary>
    Private IdGrupyFlag As String = ""
    ''' <summary>
    ''' True only while both grids are bound and laid out; grid handlers check it so clicks and row
    ''' changes during a rebuild leave the tables alone.
    ''' </summary>
    Private PrgInit As Boolean = False
    ''' <summary>
    ''' Shared by Load and UstawDGV; whichever of them starts the bar also stops it.
    ''' </summary>
    Private ReadOnly PgInfoDodanie As New ProgresInfoBar
#End Region
    ''' <summary>
    ''' Saves each filter choice with Form1.SetRegData under a key per mode, for Load to read back
    ''' next time; each mode saves only the filters it uses.
    ''' </summary>
    Private Sub fm_WyborPozycjiDodanie_Close(sender As Object, e As EventArgs) Handles Me.Closed
        Dim lOkres As Integer
        ' No chosen period is stored as -1, which Load turns back into an unspecified period.
        If CmbM_Okres.WybranyRodzajOkresu = enumWyborDatyOkresy.BrakWyboru Then
            lOkres = -1
        Else
            lOkres = CmbM_Okres.WybranyRodzajOkresu
        End If
        ' Period kinds 8, 9 and 10 are stored as kind 7.
        If lOkres = 10 Or lOkres = 9 Or lOkres = 8 Then lOkres = 7
        Select Case Rodzaj
            Case Form1.IdWiadomosciEnum.InfoFS
                Call Form1.SetRegData("DokDodajFlFS", cmbM_Flaga.WybraneId)
                Call Form1.SetRegData("DokDodajWyFS", cmbM_Wysl.WybraneId)
                Call Form1.SetRegData("DokDodajZgFS", cmbM_Zgoda.WybraneId)
                Call Form1.SetRegData("DokDodajSpFS", cmbM_Sposob.WybraneId)
                Call Form1.SetRegData("DokDodajKSeFFS", cmbM_KSeF.WybraneId)
                ' The type choice is stored as a string of ids, which Load reads back with
                ' GetRegDataStr.
                Call Form1.SetRegData("DokDodajTpFS", cmbM_TypDok.ZaznaczoneIdStrToSplit)
                Call Form1.SetRegData("DokDodajMgFS", CmbM_Mag.MagazynId)
                Call Form1.SetRegData("DokDodajOkrFS", lOkres)
            Case Form1.IdWiadomosciEnum.InfoNal
                Call Form1.SetRegData("DokDodajFlNal", cmbM_Flaga.WybraneId)
                Call Form1.SetRegData("DokDodajNalNal", cmbM_Nal.WybraneId)
                Call Form1.SetRegData("DokDodajOkrNal", lOkres)
                Call Form1.SetRegData("DokDodajWyNal", cmbM_Wysl.WybraneId)
                Call Form1.SetRegData("DokDodajZgNal", cmbM_Zgoda.WybraneId)
                Call Form1.SetRegData("DokDodajSpNal", cmbM_Sposob.WybraneId)
                Call Form1.SetRegData("DokDodajMgNal", CmbM_Mag.MagazynId)
            Case Form1.IdWiadomosciEnum.WezwanieEmail
                Call Form1.SetRegData("DokDodajFlWez", cmbM_Flaga.WybraneId)
                Call Form1.SetRegData("DokDodajNalWez", cmbM_Nal.WybraneId)
                Call Form1.SetRegData("DokDodajOkrWez", lOkres)
                Call Form1.SetRegData("DokDodajWyWez", cmbM_Wysl.WybraneId)
                Call Form1.SetRegData("DokDodajZgWez", cmbM_Zgoda.WybraneId)
                Call Form1.SetRegData("DokDodajSpWez", cmbM_Sposob.WybraneId)
                Call Form1.SetRegData("DokDodajMgWez", CmbM_Mag.MagazynId)
            Case Form1.IdWiadomosciEnum.KSeF
                Call Form1.SetRegData("DokDodajFlKSeF", cmbM_Flaga.WybraneId)
                Call Form1.SetRegData("DokDodajOkrKSeF", lOkres)
                Call Form1.SetRegData("DokDodajTpKSeF", cmbM_TypDok.ZaznaczoneIdStrToSplit)
                Call Form1.SetRegData("DokDodajSpKSef", cmbM_Sposob.WybraneId)
                Call Form1.SetRegData("DokDodajMgKSeF", CmbM_Mag.MagazynId)
        End Select
    End Sub

    ''' <summary>
    ''' Sizes the window, builds the filter controls, restores the saved choices for Rodzaj,
    ''' prepares the base query and loads the data; each setup step runs only while InitOK is still
    ''' True, and one failure skips the rest and ends in an error message.
    ''' </summary>
    Private Sub fm_WyborPozycjiDodanie_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim InitOK As Boolean
        Dim OpcjeTypy As New List(Of Wybor_Opcji.StrDaneOpcjiPozycje)
        Dim ScR As Rectangle
        Dim ScW, ScH As Integer
        Dim OkresId, MagId, FlagaId, Zgoda, Wysylki, Sposob, ksFormat As Integer
        Dim NaleznoscId As Integer
        Dim TypDok As String = ""

        ' Working area of the screen that contains the form's location.
        ScR = Screen.GetWorkingArea(Me.Location)
        ScW = Int(ScR.Width * 0.8)
        ScH = Int(ScR.Height * 0.8)
        ' Each side grows to at least 80% of the working area; e.g. a 1920x1040 area gives a
        ' minimum of 1536x832, while a larger designed size is kept.
        Me.Size = New Size(If(Me.Size.Width < ScW, ScW, Me.Size.Width), If(Me.Size.Height < ScH, ScH, Me.Size.Height))
        ' Centres the window in that working area.
        Me.Location = New Point(ScR.X + Int((ScR.Width - Me.Size.Width) / 2), ScR.Y + Int((ScR.Height - Me.Size.Height) / 2))

        ' Visual styles are turned off so the header style applies, and a selected header keeps
        ' its normal colour.
        dgv_dok.EnableHeadersVisualStyles = False
        dgv_dok.ColumnHeadersDefaultCellStyle.SelectionBackColor = dgv_dok.ColumnHeadersDefaultCellStyle.BackColor
        dgv_kh.EnableHeadersVisualStyles = False
        dgv_kh.ColumnHeadersDefaultCellStyle.SelectionBackColor = dgv_kh.ColumnHeadersDefaultCellStyle.BackColor

        ' True when VStr5 contains 2, 3 or 4, or in KSeF mode. These are substring tests: e.g.
        ' VStr5 "2,6" in InfoFS offers FS (id 2) and KFS (id 6) only. KSeF mode always offers FS
        ' and KFS and never PAi, WZ or KM.
        If Not (Not Form1.konfFS.VStr5.Contains("2") AndAlso Not Form1.konfFS.VStr5.Contains("3") AndAlso Not Form1.konfFS.VStr5.Contains("4")) OrElse Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
            OpcjeTypy.Add(Wybor_Opcji.PozycjaOpcji(2, "FS", ""))
        End If
        If Form1.konfFS.VStr5.Contains("6") OrElse Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
            OpcjeTypy.Add(Wybor_Opcji.PozycjaOpcji(6, "KFS", ""))
        End If
        If Form1.konfFS.VStr5.Contains("7") AndAlso Not Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
            ' PAi gets option id 21, which UstawDGV turns into a special type-and-subtype
            ' condition.
            OpcjeTypy.Add(Wybor_Opcji.PozycjaOpcji(21, "PAi", ""))
        End If
        If (Form1.konfFS.VStr5.Contains("8") OrElse Form1.konfFS.VStr5.Contains("9")) AndAlso Not Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
            OpcjeTypy.Add(Wybor_Opcji.PozycjaOpcji(11, "WZ", ""))
        End If
        If Form1.konfFS.VStr5.Contains("10") AndAlso Not Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
            OpcjeTypy.Add(Wybor_Opcji.PozycjaOpcji(44, "KM", ""))
        End If
        ' Each control is bound to its link label; the callbacks registered here call
        ' lk_Odswiez_LinkClicked, so a later change of choice reloads the data once LInit is True.
        InitOK = CmbM_Okres.Init(lk_Okres, enumWyborDatyOkresy.Nieokreslony)
        If InitOK Then CmbM_Okres.DodajUruchomienieProceduryPoZmianieDaty(AddressOf Me.lk_Odswiez_LinkClicked)
        If InitOK Then InitOK = CmbM_Mag.Init(lk_Magazyn, Form1.Myconn.SqlConn, -1, True)
        If InitOK Then CmbM_Mag.DodajUruchomienieProceduryPoZmianieMagazynu(AddressOf Me.lk_Odswiez_LinkClicked)
        If InitOK Then InitOK = cmbM_TypDok.Init(lk_Dokument, "Wybierz Dokumenty", OpcjeTypy, True, "dowolna", False, Nothing, False)
        If InitOK Then InitOK = cmbM_TypDok.ZaznaczID(-1, True)
        If InitOK Then cmbM_TypDok.DodajUruchomienieProceduryPoKliknieciu(AddressOf Me.lk_Odswiez_LinkClicked)
        If InitOK Then InitOK = cmbM_Sposob.Init(lk_sposob, False, "(dowolny)", False, "(brak)", False)
        If InitOK Then InitOK = cmbM_Sposob.Dodaj({"w.g. Dokumentów", "w.g. Kontrahentów"}, 1, -2)
        ' The display choice calls ZmianaSposobuWyswietlania instead, which changes layout and
        ' filters without querying.
        If InitOK Then cmbM_Sposob.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf Me.ZmianaSposobuWyswietlania)
        If InitOK Then InitOK = cmbM_KSeF.Init(lk_KSeF, True, "(dowolny)", True, "Niewysłany", False)
        If InitOK Then InitOK = cmbM_KSeF.Dodaj({"Wysłany"}, 1, -2)
        If InitOK Then cmbM_KSeF.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf Me.lk_Odswiez_LinkClicked)
        If InitOK Then InitOK = cmbM_Nal.Init(lk_Naleznosci, True, "(dowolny)", False, "(brak)", False)
        If InitOK Then InitOK = cmbM_Nal.Dodaj({"Przeterminowane", "Terminowe"}, 1, -2)
        ' cmbM_Nal, cmbM_Wysl and cmbM_Zgoda start at (dowolny); the saved choices replace that
        ' further down.
        If InitOK Then InitOK = cmbM_Nal.WybierzDowolny()
        If InitOK Then cmbM_Nal.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf Me.lk_Odswiez_LinkClicked)
        If InitOK Then InitOK = cmbM_Wysl.Init(lk_Wyslane, True, "(dowolny)", False, "(brak)", False)
        If InitOK Then InitOK = cmbM_Wysl.Dodaj({"Wysłane", "Niewysłane"}, 1, -2)
        If InitOK Then InitOK = cmbM_Wysl.WybierzDowolny()
        If InitOK Then cmbM_Wysl.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf Me.lk_Odswiez_LinkClicked)
        If InitOK Then InitOK = cmbM_Zgoda.Init(lk_ZgodaWysylka, True, "(dowolny)", False, "(brak)", False)
        If InitOK Then InitOK = cmbM_Zgoda.Dodaj({"Wyrażona, podany e-mail"}, 1, -2)
        If InitOK Then InitOK = cmbM_Zgoda.WybierzDowolny()
        If InitOK Then cmbM_Zgoda.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf Me.lk_Odswiez_LinkClicked)

        ' Started here so that UstawDGV, finding the bar already working, neither restarts nor
        ' stops it during the first load.
        PgInfoDodanie.PgStart(True, True, Me, "Wyliczanie dokumentów")
        Select Case Rodzaj

            Case Form1.IdWiadomosciEnum.InfoFS
                ' Saved choices for InfoFS; each is checked and replaced below when out of range.
                FlagaId = Form1.GetRegData("DokDodajFlFS")
                OkresId = Form1.GetRegData("DokDodajOkrFS")
                Zgoda = Form1.GetRegData("DokDodajZgFS")
                Sposob = Form1.GetRegData("DokDodajSpFS")
                Wysylki = Form1.GetRegData("DokDodajWyFS")
                ksFormat = Form1.GetRegData("DokDodajKSeFFS")
                MagId = Form1.GetRegData("DokDodajMgFS")
                TypDok = Form1.GetRegDataStr("DokDodajTpFS")
                ' The KSeF filter link is hidden for GTWersja below 7100.
                If Form1.Myconn.GTWersja < 7100 Then
                    lk_KSeF.Visible = False
                    lb_KSeF.Visible = False
                End If
                lb_Dokument.Visible = True : lk_Dokument.Visible = True
                lb_Naleznosci.Visible = False : lk_Naleznosci.Visible = False
                ' The Replace turns Ilosc into a 0/1 bit, so in InfoFS and KSeF the cmbM_Wysl
                ' filter and the Wysłano column tell only whether a document was sent, not how
                ' often.
                cSql = Form1.DodajFakturyAutomatSQL(DataWys, False)
                cSql.sSelect = cSql.sSelect.Replace("ISNULL (Ilosc,0) as Ilosc", "CAST (CASE WHEN ISNULL (Ilosc,0)=0 THEN 0 ELSE 1 END as bit) as Ilosc")
                cSql.sOrder = "ORDER BY Data DESC,MagId,dok_Typ,Nr DESC"
                ' When VStr5 contains 10, flag values come through a subquery that negates the
                ' object id for group 16, so those rows join where dok_Id equals the negated id;
                ' otherwise groups 4, 5, 6 and 12 join directly.
                If Form1.konfFS.VStr5.Contains("10") Then
                    cSql.sFrom += Wspolne_RALSAZA.NewLine(1) + "LEFT JOIN (" +
                                "SELECT flw_IdGrupyFlag, flw_TypObiektu, CASE WHEN flw_IdGrupyFlag=16 THEN flw_IdObiektu*-1 ELSE flw_IdObiektu END AS flw_IdObiektu, flw_IdFlagi, flw_Komentarz, flw_IdUzytkownika " +
                                "FROM dbo.fl_Wartosc) FW ON (D.dok_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag IN (4,5,6,12,16)) " +
                                "LEFT JOIN dbo.fl__Flagi F ON FW.flw_IdFlagi=F.flg_Id"
                Else
                    cSql.sFrom += Wspolne_RALSAZA.NewLine(1) + "LEFT JOIN dbo.fl_Wartosc FW ON (D.dok_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag IN (4,5,6,12)) " +
                                "LEFT JOIN dbo.fl__Flagi F ON FW.flw_IdFlagi=F.flg_Id"
                End If
                ' Rows with no flag get flg_Numer -1 and empty texts; the (brak) flag filter in
                ' UstawDGV relies on that -1.
                cSql.sSelect += ", ISNULL (flg_Numer,-1) as flg_Numer , ISNULL (flg_Text,'') as flg_Text, ISNULL (flw_Komentarz,'') as flg_Komentarz"
                ' The builder's WHERE part is dropped; UstawDGV supplies every condition through
                ' req and CSql0.
                cSql.sWhere = ""
                IdGrupyFlag = "4"
                ' Only -1, 1 and 2 are kept; any other saved value, e.g. 0 or 5, becomes 2.
                If Wysylki < -1 Or Wysylki > 2 Or Wysylki = 0 Then Wysylki = 2
                ' A saved type list is ticked again; when none of its ids is among the current
                ' options, the initial choice made above is restored.
                If TypDok.Length > 0 Then
                    Call cmbM_TypDok.ZaznaczID(TypDok)
                    If cmbM_TypDok.ZaznaczoneID.Length = 0 Then Call cmbM_TypDok.ZaznaczID(-1, True)
                End If
            Case Form1.IdWiadomosciEnum.InfoNal
                FlagaId = Form1.GetRegData("DokDodajFlNal")
                OkresId = Form1.GetRegData("DokDodajOkrNal")
                Wysylki = Form1.GetRegData("DokDodajWyNal")
                Zgoda = Form1.GetRegData("DokDodajZgNal")
                Sposob = Form1.GetRegData("DokDodajSpNal")
                MagId = Form1.GetRegData("DokDodajMgNal")
                NaleznoscId = Form1.GetRegData("DokDodajNalNal")
                ksFormat = -1
                ' Only -1, 1 and 2 are kept; anything else selects -1 here.
                If NaleznoscId < -1 Or NaleznoscId > 2 Or NaleznoscId = 0 Then NaleznoscId = -1
                lb_Naleznosci.Visible = True : lk_Naleznosci.Visible = True
                lk_KSeF.Visible = False
                lb_KSeF.Visible = False
                ' This builder gets a fixed date in 2199 instead of DataWys.
                cSql = Form1.DodajNaleznosciAutomatSQL(New Date(2199, 12, 31), True)
                cSql.sSelect += ", ISNULL (flg_Numer,-1) as flg_Numer , ISNULL (flg_Text,'') as flg_Text, ISNULL (flw_Komentarz,'') as flg_Komentarz"
                IdGrupyFlag = "1"
                cSql.sOrder = "ORDER BY Nazwa, Symbol, Termin"
                ' Rows join flags of group 1 through V.nzf_Id.
                cSql.sFrom += Wspolne_RALSAZA.NewLine(1) + " LEFT JOIN fl_Wartosc FW ON (V.nzf_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag=1) " +
                            "LEFT JOIN fl__Flagi F ON FW.flw_IdFlagi=F.flg_Id"
                cSql.sWhere = ""
                If Wysylki < -1 Or Wysylki > 2 Or Wysylki = 0 Then Wysylki = -1
                If InitOK Then InitOK = cmbM_Nal.WybierzOpcjeID(NaleznoscId)
            Case Form1.IdWiadomosciEnum.WezwanieEmail
                FlagaId = Form1.GetRegData("DokDodajFlWez")
                OkresId = Form1.GetRegData("DokDodajOkrWez")
                Zgoda = Form1.GetRegData("DokDodajZgWez")
                Sposob = Form1.GetRegData("DokDodajSpWez")
                Wysylki = Form1.GetRegData("DokDodajWyWez")
                MagId = Form1.GetRegData("DokDodajMgWez")
                NaleznoscId = Form1.GetRegData("DokDodajNalWez")
                ksFormat = -1
                ' Unlike InfoNal, an out-of-range saved value selects option id 1 here.
                If NaleznoscId < -1 Or NaleznoscId > 2 Or NaleznoscId = 0 Then NaleznoscId = 1
                lb_Naleznosci.Visible = True : lk_Naleznosci.Visible = True
                lk_KSeF.Visible = False
                lb_KSeF.Visible = False
                cSql = Form1.DodajWezwaniaAutomatSQL(DataWys, WzorzecId)
                cSql.sSelect += ", ISNULL (flg_Numer,-1) as flg_Numer , ISNULL (flg_Text,'') as flg_Text, ISNULL (flw_Komentarz,'') as flg_Komentarz"
                cSql.sOrder = "ORDER BY Nazwa, Symbol, Termin"
                cSql.sFrom += Wspolne_RALSAZA.NewLine(1) + " LEFT JOIN fl_Wartosc FW On (V.nzf_Id=FW.flw_IdObiektu And FW.flw_IdGrupyFlag=1) " +
                            "LEFT JOIN fl__Flagi F On FW.flw_IdFlagi=F.flg_Id"
                cSql.sWhere = ""
                IdGrupyFlag = "1"
                If InitOK Then InitOK = cmbM_Nal.WybierzOpcjeID(NaleznoscId)
                If Wysylki < -1 Or Wysylki > 2 Or Wysylki = 0 Then Wysylki = 2
            ' KSeF hides the consent, KSeF and cmbM_Wysl filters and fixes their values to -1, and
            ' joins only flag groups 4 and 5.
            Case Form1.IdWiadomosciEnum.KSeF
                lb_ZgodaWysylka.Visible = False
                lk_ZgodaWysylka.Visible = False
                lk_KSeF.Visible = False
                lb_KSeF.Visible = False
                lb_Wyslane.Visible = False
                lk_Wyslane.Visible = False
                FlagaId = Form1.GetRegData("DokDodajFlKSeF")
                OkresId = Form1.GetRegData("DokDodajOkrKSeF")
                Zgoda = -1
                Sposob = Form1.GetRegData("DokDodajSpKSef")
                Wysylki = -1
                ksFormat = -1
                MagId = Form1.GetRegData("DokDodajMgKSeF")
                TypDok = Form1.GetRegDataStr("DokDodajTpKSeF")
                lb_Dokument.Visible = True : lk_Dokument.Visible = True
                lb_Naleznosci.Visible = False : lk_Naleznosci.Visible = False
                cSql = Form1.DodajFakturyAutomatSQL(DataWys, True)
                cSql.sSelect = cSql.sSelect.Replace("ISNULL (Ilosc,0) as Ilosc", "CAST (CASE WHEN ISNULL (Ilosc,0)=0 THEN 0 ELSE 1 END as bit) as Ilosc")
                cSql.sOrder = "ORDER BY Data DESC,MagId,dok_Typ,Nr DESC"
                cSql.sFrom += Wspolne_RALSAZA.NewLine(1) + " LEFT JOIN dbo.fl_Wartosc FW ON (D.dok_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag IN (4,5)) " +
                            "LEFT JOIN dbo.fl__Flagi F ON FW.flw_IdFlagi=F.flg_Id"
                cSql.sSelect += ", ISNULL (flg_Numer,-1) as flg_Numer , ISNULL (flg_Text,'') as flg_Text, ISNULL (flw_Komentarz,'') as flg_Komentarz"
                cSql.sWhere = ""
                IdGrupyFlag = "4"
                If TypDok.Length > 0 Then
                    Call cmbM_TypDok.ZaznaczID(TypDok)
                    If cmbM_TypDok.ZaznaczoneID.Length = 0 Then Call cmbM_TypDok.ZaznaczID(-1, True)
                End If
            ' Any other Rodzaj closes the form with WynikOK False.
            Case Else
                WynikOK = False
                Me.Close()
        End Select

        ' A saved period below -2 becomes kind 7; -1 and -2 are kept and give an unspecified
        ' period further down.
        If OkresId < -2 Then OkresId = 7
        ' KSeF choice outside -1..1, MagId of 0 or below -1, consent outside -1, 1, 2 and Sposob
        ' outside 1..2 are reset to safe defaults: -1 for the first three, 1 for Sposob.
        If ksFormat < -1 OrElse ksFormat > 1 Then ksFormat = -1
        If MagId < -1 Or MagId = 0 Then MagId = -1
        If InitOK Then CmbM_Mag.WybierzMagazyn(MagId)
        If Zgoda < -1 Or Zgoda > 2 Or Zgoda = 0 Then Zgoda = -1
        If InitOK Then cmbM_KSeF.WybierzOpcjeID(ksFormat)
        If InitOK Then InitOK = cmbM_Zgoda.WybierzOpcjeID(Zgoda)
        If InitOK Then InitOK = cmbM_Wysl.WybierzOpcjeID(Wysylki)
        If Sposob < 1 Or Sposob > 2 Then Sposob = 1
        If InitOK Then InitOK = cmbM_Sposob.WybierzOpcjeID(Sposob)
        If InitOK Then
            ' Negative period kinds show an unspecified period.
            If OkresId < 0 Then
                CmbM_Okres.ZmienOkresWyswietlany(enumWyborDatyOkresy.Nieokreslony, Nothing, Nothing, True)
            Else
                CmbM_Okres.ZmienOkresWyswietlany(OkresId, Nothing, Nothing, True)
            End If
        End If
        ' Reads the flags of IdGrupyFlag sorted by text, for the flag filter.
        If InitOK Then InitOK = Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, DtFlagi, "SELECT flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=" + IdGrupyFlag.ToString + " ORDER BY flg_Text", "Błąd odczytu flag", Nothing, 1500, Nothing)
        If InitOK Then InitOK = cmbM_Flaga.Init(lk_Flaga, True, "(dowolna)", True, "(brak)", False)
        If InitOK Then
            For Each xrow As DataRow In DtFlagi.Rows
                ' Each flag shows the icon for its number Mod 100, e.g. flag 104 uses icon 4;
                ' dgv_dok_CellFormatting uses the same mapping.
                If InitOK Then InitOK = cmbM_Flaga.Dodaj(CStr(xrow("flg_Text")), CInt(xrow("flg_Numer")), False, Form1.bmFlagaImage(CInt((xrow("flg_Numer")) Mod 100)), "")
            Next
        End If
        ' A saved flag that no longer exists falls back to (dowolna) instead of failing the setup.
        If InitOK Then
            If FlagaId < 0 Then
                InitOK = cmbM_Flaga.WybierzDowolny()
            Else
                InitOK = cmbM_Flaga.WybierzOpcjeID(FlagaId)
                If InitOK = False Then InitOK = cmbM_Flaga.WybierzDowolny()
            End If
        End If

        ' Registered after the saved flag is chosen, as the last callback.
        If InitOK Then cmbM_Flaga.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf Me.lk_Odswiez_LinkClicked)
        ' LInit is set before the first reload so lk_Odswiez_LinkClicked runs it; on failure it
        ' stays False and later filter changes never query the database.
        LInit = InitOK
        ' Data is loaded first so that ZmianaSposobuWyswietlania can filter DtDok by the row
        ' selected in the freshly bound grouped grid.
        If InitOK Then Call lk_Odswiez_LinkClicked(Nothing, Nothing)
        If InitOK Then Call ZmianaSposobuWyswietlania()
        If Not InitOK Then Call Wspolne_RALSAZA.blad("Bład inicjalizacji komponentów filtrów. Uruchom opcję ponownie", Nothing, Nothing, Nothing)

        PgInfoDodanie.PgStop()
        Call Wspolne_RALSAZA.MeTopMost(Me)
    End Sub

    ''' <summary>
    ''' Applies the search text as a LIKE on Symbol or Nazwa after passing it through str2sql; e.g.
    ''' ab gives Symbol Like '%ab%' OR Nazwa LIKE '%ab%'. The grouped view filters DtKh and shows
    ''' all of DtDok; the document view filters DtDok and clears DtKh's filter.
    ''' </summary>
    Private Sub bt_F8_OK_Click(sender As Object, e As EventArgs) Handles bt_F8_OK.Click
        If cmbM_Sposob.WybraneId = 2 Then
            'w.g. Kontrahentów
            DtDok.DefaultView.RowFilter = ""
            DtKh.DefaultView.RowFilter = "Symbol Like '%" & Wspolne_RALSAZA.str2sql(tx_F8.Text.Trim) & "%' OR Nazwa LIKE '%" & Wspolne_RALSAZA.str2sql(tx_F8.Text.Trim) & "%'"
        Else
            'w.g. Dokumentów
            DtDok.DefaultView.RowFilter = "Symbol Like '%" & Wspolne_RALSAZA.str2sql(tx_F8.Text.Trim) & "%' OR Nazwa LIKE '%" & Wspolne_RALSAZA.str2sql(tx_F8.Text.Trim) & "%'"
            DtKh.DefaultView.RowFilter = ""
        End If
    End Sub

    ''' <summary>
    ''' Double-click on any data cell toggles the selected document rows; a row without PlatnikId
    ''' and any click during a rebuild are ignored.
    ''' </summary>
    Private Sub dgv_dok_DblClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseDoubleClick
        If PrgInit AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("PlatnikId").Value) Then
                Call WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A single click toggles only in column 0, the Zaznacz column, going through
    ''' dgv_dok_UstawWybrane so the DtKh tick follows.
    ''' </summary>
    Private Sub dgv_dok_CellClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseClick
        If PrgInit AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
            If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("PlatnikId").Value) Then
                Call WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub dgv_dok_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_dok.KeyDown
        ' Space toggles every selected document row and updates the matching DtKh rows.
        If e.KeyCode = Keys.Space Then Call WybierzZaznaczoneToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Sets, clears or, with Odwroc, inverts the tick of each DtDok row passing the current view
    ''' filter, then updates the DtKh ticks; Wartosc is ignored when Odwroc is True. Column 0 of
    ''' both grids is redrawn at the end, since the rows were changed in the tables and not through
    ''' the cells.
    ''' </summary>
    Private Sub dgv_dok_UstawAll(Odwroc As Boolean, Wartosc As Boolean)
        'alt.a=Zaznaczanie wszystkich
        'alt.b=Zaznaczanie wszystkich
        Dim L2 As Boolean = False
        Dim PlId, Id As Integer
        Dim x As Boolean
        Dim Tb_VPlatnikZaz As Integer() = {}
        Dim lrow As DataRow
        PlId = -1
        ' Select with the view's RowFilter yields only the rows now shown, so rows hidden by a
        ' search or a PlatnikId filter keep their ticks.
        For Each lrow In DtDok.Select(DtDok.DefaultView.RowFilter)
            If Odwroc Then
                L2 = If(IsDBNull(lrow("Zaznacz")), False, CBool(lrow("Zaznacz")))
                L2 = Not L2
            Else
                L2 = Wartosc
            End If
            lrow("Zaznacz") = L2
            ' Tb_VPlatnikZaz collects each PlatnikId that now has a ticked row, without
            ' duplicates; e.g. ticking rows of ids 5, 5 and 7 gives {5, 7}.
            If Not IsDBNull(lrow("PlatnikId")) Then
                PlId = CInt(lrow("PlatnikId"))
                If L2 Then
                    For Each Id In Tb_VPlatnikZaz
                        x = False
                        If Id = PlId Then
                            x = True
                            Exit For
                        End If
                    Next
                    If Not x Then
                        Id = Tb_VPlatnikZaz.Length
                        ReDim Preserve Tb_VPlatnikZaz(Id)
                        Tb_VPlatnikZaz(Id) = PlId
                    End If
                End If
            End If
        Next
        ' Document view: each DtKh row is ticked exactly when its id is in the collected list, so
        ' unticking all visible rows unticks every DtKh row.
        If cmbM_Sposob.WybraneId = 1 Then
            'w.g. dokumentów
            For Each dgvrow As DataRow In DtKh.Rows
                If Not IsDBNull(dgvrow("PlatnikId")) Then
                    PlId = CInt(dgvrow("PlatnikId"))
                    x = False
                    For Each Id In Tb_VPlatnikZaz
                        If Id = PlId Then
                            x = True
                            Exit For
                        End If
                    Next
                End If
                dgvrow("Zaznacz") = x
            Next
        Else
            'w.g. kontrahentów
            For Each dgvrow As DataRow In DtKh.Rows
                ' Grouped view: the rows shown normally share one PlatnikId, so PlId, taken from
                ' the last row processed, names the DtKh row that takes the new value.
                If Not IsDBNull(dgvrow("PlatnikId")) AndAlso PlId = dgvrow("PlatnikId") Then dgvrow("Zaznacz") = L2
            Next
        End If

        ' Column 0 is Zaznacz in both grids; UpdateCellValue redraws it from the changed rows.
        For Id = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, Id)
        Next
        For Id = 0 To dgv_kh.Rows.Count - 1
            dgv_kh.UpdateCellValue(0, Id)
        Next
    End Sub
    ''' <summary>
    ''' In the grouped view, entering a DtKh row limits the document grid to its PlatnikId; a DBNull
    ''' or an id of zero or less shows nothing through the filter 1=0. Setting CurrentCell at the
    ''' end of UstawDGV also reaches here, once PrgInit is True.
    ''' </summary>
    Private Sub dgv_kh_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_kh.RowEnter
        'd.ższa sekcja sprzwia że podczas wciskania DEL kursor nie skacze na koniec listy.
        Dim PlId As Integer = -1

        If PrgInit = True Then
            If Not SplCont1.Panel1Collapsed = True Then
                If Not IsDBNull(dgv_kh.Rows(e.RowIndex).Cells("PlatnikId").Value) Then
                    PlId = CInt(dgv_kh.Rows(e.RowIndex).Cells("PlatnikId").Value)
                End If
                If PlId > 0 Then
                    DtDok.DefaultView.RowFilter = "PlatnikId=" & PlId.ToString
                Else
                    DtDok.DefaultView.RowFilter = "1=0"
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Flips the tick of the DtKh row with this id and gives every DtDok row with the same
    ''' PlatnikId the new value, whatever filter is active; ids of zero or less are ignored, and
    ''' UpdDgv False skips the document grid redraw.
    ''' </summary>
    Private Sub dgv_kh_CellPoprawFI(PlatnikId As Integer, Optional UpdDgv As Boolean = True)
        Dim L2 As Boolean
        If PlatnikId > 0 Then
            For Each dgvrow As DataRow In DtKh.Rows
                If Not IsDBNull(dgvrow("PlatnikId")) AndAlso dgvrow("PlatnikId") = PlatnikId Then
                    If IsDBNull(dgvrow("Zaznacz")) Then
                        L2 = False
                    Else
                        L2 = CBool(dgvrow("Zaznacz"))
                    End If
                    ' E.g. a ticked DtKh row becomes unticked, and so do all its documents,
                    ' including those ticked one by one.
                    L2 = Not L2
                    For Each dgvrow2 As DataRow In DtDok.Rows
                        If dgvrow2("PlatnikId") = PlatnikId Then
                            dgvrow2("Zaznacz") = L2
                        End If
                    Next
                    dgvrow("Zaznacz") = L2
                    If UpdDgv Then
                        For FDI As Integer = 0 To dgv_dok.Rows.Count - 1
                            dgv_dok.UpdateCellValue(0, FDI)
                        Next
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets, clears or inverts every DtKh tick and copies each new value to all DtDok rows with
    ''' that PlatnikId; DtKh rows with a DBNull PlatnikId are left as they are.
    ''' </summary>
    Private Sub dgv_kh_UstawAll(Odwroc As Boolean, Wartosc As Boolean)
        Dim L2 As Boolean
        Dim PlId As Integer
        For Each dgvrow As DataRow In DtKh.Rows
            If Odwroc Then
                L2 = If(IsDBNull(dgvrow("Zaznacz")), False, CBool(dgvrow("Zaznacz")))
                L2 = Not L2
            Else
                L2 = Wartosc
            End If
            If Not IsDBNull(dgvrow("PlatnikId")) Then
                PlId = CInt(dgvrow("PlatnikId"))
                For Each dgvrow2 As DataRow In DtDok.Rows
                    If Not IsDBNull(dgvrow2("PlatnikId")) AndAlso dgvrow2("PlatnikId") = PlId Then
                        dgvrow2("Zaznacz") = L2
                    End If
                Next
                dgvrow("Zaznacz") = L2
            End If
        Next
        For FDI As Integer = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, FDI)
        Next
        For FDI As Integer = 0 To dgv_kh.Rows.Count - 1
            dgv_kh.UpdateCellValue(0, FDI)
        Next
    End Sub
    ''' <summary>
    ''' A click in column 0 toggles the DtKh row and its documents; every column of this grid is
    ''' read-only, so ticks here change only through these handlers.
    ''' </summary>
    Private Sub dgv_kh_CellPopraw(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_kh.CellMouseClick

        If PrgInit = True AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
            'aktualizacja
            If Not IsDBNull(dgv_kh.Rows(e.RowIndex).Cells("PlatnikId").Value) Then
                Call dgv_kh_CellPoprawFI(CInt(dgv_kh.Rows(e.RowIndex).Cells("PlatnikId").Value))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click on any cell of a DtKh row toggles it the same way.
    ''' </summary>
    Private Sub dgv_kh_DblClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_kh.CellMouseDoubleClick
        If PrgInit = True AndAlso e.RowIndex >= 0 Then
            'aktualizacja
            If Not IsDBNull(dgv_kh.Rows(e.RowIndex).Cells("PlatnikId").Value) Then
                Call dgv_kh_CellPoprawFI(CInt(dgv_kh.Rows(e.RowIndex).Cells("PlatnikId").Value))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Space toggles each selected DtKh row once, with the ids collected first; both grids are
    ''' redrawn after any key, not only Space.
    ''' </summary>
    Private Sub dgv_kh_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_kh.KeyDown
        Dim irow As DataGridViewRow
        Dim ilist As New List(Of Integer)
        If e.KeyCode = Keys.Space Then
            For Each irow In dgv_kh.SelectedRows
                If irow.Selected = True AndAlso Not IsDBNull(irow.Cells("PlatnikId").Value) Then ilist.Add(CInt(irow.Cells("PlatnikId").Value))
            Next
        End If
        For Each irow2 As Integer In ilist
            Call dgv_kh_CellPoprawFI(irow2)
        Next
        For FDI As Integer = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, FDI)
        Next
        For FDI As Integer = 0 To dgv_kh.Rows.Count - 1
            dgv_kh.UpdateCellValue(0, FDI)
        Next
    End Sub

    ''' <summary>
    ''' Clears the search text and the filter of the table the current view searches; the panel
    ''' stays open.
    ''' </summary>
    Private Sub bt_F8_Czysc_Click(sender As Object, e As EventArgs) Handles bt_F8_Czysc.Click
        tx_F8.Text = ""
        If cmbM_Sposob.WybraneId = 1 Then
            DtDok.DefaultView.RowFilter = ""
        Else
            DtKh.DefaultView.RowFilter = ""
        End If
    End Sub

    ''' <summary>
    ''' Enter runs the search and Esc closes the panel; SuppressKeyPress keeps the key from reaching
    ''' the text box.
    ''' </summary>
    Private Sub tx_F8_TextChanged(sender As Object, e As KeyEventArgs) Handles tx_F8.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Call bt_F8_OK_Click(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            Call bt_F8_Zamknij_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Removes the search filter from the current view's table, returns focus to the document grid
    ''' and gives Esc back to the Cancel button.
    ''' </summary>
    Private Sub bt_F8_Zamknij_Click(sender As Object, e As EventArgs) Handles bt_F8_Zamknij.Click
        If cmbM_Sposob.WybraneId = 1 Then
            DtDok.DefaultView.RowFilter = ""
        Else
            DtKh.DefaultView.RowFilter = ""
        End If
        PanelF8.Visible = False
        dgv_dok.Focus()
        Me.CancelButton = bt_Anuluj
    End Sub

    ''' <summary>
    ''' Document menu: tick all, untick all and invert act only on the rows that pass the current
    ''' filter.
    ''' </summary>
    Private Sub ZaznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItem.Click
        Call dgv_dok_UstawAll(False, True)
    End Sub

    Private Sub OdznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdznaczWszystkieToolStripMenuItem.Click
        Call dgv_dok_UstawAll(False, False)
    End Sub

    ''' <summary>
    ''' Grouped menu: tick all, untick all and invert act on every DtKh row together with its
    ''' documents.
    ''' </summary>
    Private Sub ZaznaczWszystkieToolStripMenuItemKh_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItemKh.Click
        Call dgv_kh_UstawAll(False, True)
    End Sub
    Private Sub OdznaczWszystkieToolStripMenuItemKh_Click(sender As Object, e As EventArgs) Handles OdznaczWszystkieToolStripMenuItemKh.Click
        Call dgv_kh_UstawAll(False, False)
    End Sub
    Private Sub OdwrocZaznacznieToolStripMenuItemKh_Click(sender As Object, e As EventArgs) Handles OdwrocZaznacznieToolStripMenuItemKh.Click
        Call dgv_kh_UstawAll(True, False)
    End Sub
    ''' <summary>
    ''' Ticks, never unticks, each selected DtKh row and every DtDok row with the same PlatnikId.
    ''' </summary>
    Private Sub WybierzZaznaczoneToolStripMenuItemKh_Click(sender As Object, e As EventArgs) Handles WybierzZaznaczoneToolStripMenuItemKh.Click
        Dim iRowNumKh As Integer
        Dim iList As New List(Of Integer)
        For Each irow As DataGridViewRow In dgv_kh.SelectedRows
            If irow.Selected = True AndAlso Not IsDBNull(irow.Cells("PlatnikId").Value) Then iList.Add(CInt(irow.Cells("PlatnikId").Value))
        Next
        For Each FDI As Integer In iList
            For Each dgvrow As DataRow In DtKh.Rows
                If Not IsDBNull(dgvrow("PlatnikId")) AndAlso FDI = dgvrow("PlatnikId") Then
                    For Each dgvrow2 As DataRow In DtDok.Rows
                        If Not IsDBNull(dgvrow2("PlatnikId")) AndAlso dgvrow2("PlatnikId") = FDI Then
                            dgvrow2("Zaznacz") = True
                        End If
                    Next
                    dgvrow("Zaznacz") = True
                End If
            Next
        Next

        For iRowNumKh = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, iRowNumKh)
        Next
        For iRowNumKh = 0 To dgv_kh.Rows.Count - 1
            dgv_kh.UpdateCellValue(0, iRowNumKh)
        Next
    End Sub

    ''' <summary>
    ''' Opens the grouped menu just below the link.
    ''' </summary>
    Private Sub lk_ZaznaczKh_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_ZaznaczKh.LinkClicked
        Dim lln1 As LinkLabel = DirectCast(sender, LinkLabel)
        CMnu_ZaznaczKh.Show(lln1, 0, lln1.Height)
    End Sub
    Private Sub lk_Zaznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_ZaznaczDok.LinkClicked
        Dim lln1 As LinkLabel = DirectCast(sender, LinkLabel)
        CMnu_Zaznacz.Show(lln1, 0, lln1.Height)
    End Sub

    ''' <summary>
    ''' Sets or inverts the tick of each selected document row through its grid cell, then
    ''' recomputes the DtKh row of each PlatnikId touched: it is ticked when any DtDok row of that
    ''' id is ticked. E.g. with rows A ticked and B unticked for id 7, ticking B keeps 7 ticked, and
    ''' unticking A leaves it unticked.
    ''' </summary>
    Private Sub dgv_dok_UstawWybrane(Odwroc As Boolean, Wartosc As Boolean)
        Dim L2 As Boolean
        Dim iList As New List(Of Integer)
        Dim L3 As Boolean
        For Each irow As DataGridViewRow In dgv_dok.SelectedRows
            ' Rows without dok_id are skipped; an id is collected for each changed row, so a DtKh
            ' row can be recomputed more than once.
            If irow.Selected AndAlso Not IsDBNull(irow.Cells("dok_id").Value) Then
                If Odwroc Then
                    L2 = If(IsDBNull(irow.Cells("Zaznacz").Value), False, CBool(irow.Cells("Zaznacz").Value))
                    L2 = Not L2
                Else
                    L2 = Wartosc
                End If
                irow.Cells("Zaznacz").Value = L2

                If Not IsDBNull(irow.Cells("PlatnikId").Value) Then iList.Add(CInt(irow.Cells("PlatnikId").Value))
            End If
        Next
        For Each FDI As Integer In iList
            For Each dgvrow As DataRow In DtKh.Rows
                If Not IsDBNull(dgvrow("PlatnikId")) AndAlso FDI = dgvrow("PlatnikId") Then
                    L3 = False
                    For Each dgvrow2 As DataRow In DtDok.Rows
                        If Not IsDBNull(dgvrow2("PlatnikId")) AndAlso dgvrow2("PlatnikId") = FDI Then
                            If CBool(dgvrow2("Zaznacz")) Then L3 = True
                        End If
                    Next
                    dgvrow("Zaznacz") = L3
                End If
            Next
        Next

        For FDI As Integer = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(0, FDI)
        Next
        For FDI As Integer = 0 To dgv_kh.Rows.Count - 1
            dgv_kh.UpdateCellValue(0, FDI)
        Next

    End Sub
    ''' <summary>
    ''' This inverts the selected rows; Wartosc is not used when Odwroc is True.
    ''' </summary>
    Private Sub WybierzZaznaczoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WybierzZaznaczoneToolStripMenuItem.Click
        Call dgv_dok_UstawWybrane(True, True)
    End Sub

    ''' <summary>
    ''' Inverts every row passing the current filter; Wartosc is not used.
    ''' </summary>
    Private Sub OdwróćZaznacznieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdwrocZaznacznieToolStripMenuItem.Click
        Call dgv_dok_UstawAll(True, True)
    End Sub

    ''' <summary>
    ''' Fills the image columns; flw, ksFD and ksST must all exist in the grid, since their indexes
    ''' are looked up on every call.
    ''' </summary>
    Private Sub dgv_dok_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_dok.CellFormatting
        Dim ToolTipText As String = ""
        ' A flg_Numer above 0 shows the icon for the number Mod 100; the tooltip is the flag
        ' comment when one is set, otherwise the flag text, and it is cleared for rows without a
        ' flag.
        If e.ColumnIndex = dgv_dok.Columns("flw").Index Then
            If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("flg_Numer").Value) AndAlso dgv_dok.Rows(e.RowIndex).Cells("flg_Numer").Value > 0 Then
                e.Value = Form1.bmFlagaImage(CInt(dgv_dok.Rows(e.RowIndex).Cells("flg_Numer").Value Mod 100))
                ToolTipText = dgv_dok.Rows(e.RowIndex).Cells("flg_Text").Value.ToString.Trim
                If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("flg_Komentarz").Value) AndAlso Not String.IsNullOrEmpty(CStr(dgv_dok.Rows(e.RowIndex).Cells("flg_Komentarz").Value)) Then
                    ToolTipText = dgv_dok.Rows(e.RowIndex).Cells("flg_Komentarz").Value.ToString.Trim
                End If
            End If
            dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = ToolTipText
        End If
        Dim idoks As Integer

        ' KSeFFormat codes 0 to 3 get an icon and a tooltip from Form1; other values keep the
        ' cell's own value.
        If e.ColumnIndex = dgv_dok.Columns("ksFD").Index AndAlso Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("KSeFFormat").Value) Then
            idoks = CInt(dgv_dok.Rows(e.RowIndex).Cells("KSeFFormat").Value)
            If idoks >= 0 AndAlso idoks < 4 Then
                e.Value = Form1.bmKSeFFormaDok(idoks)
                dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = Form1.KSeFFormaDok(idoks)
            End If
        End If

        ' KSeFStatus codes 0 to 8 are handled the same way.
        If e.ColumnIndex = dgv_dok.Columns("ksST").Index AndAlso Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("KSeFStatus").Value) Then
            idoks = CInt(dgv_dok.Rows(e.RowIndex).Cells("KSeFStatus").Value)
            If idoks >= 0 AndAlso idoks < 9 Then
                e.Value = Form1.bmKSeFStatus(idoks)
                dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = Form1.KSeFStatus(idoks)
            End If
        End If
        ' An image cell with no picture is drawn empty (Mono cannot convert a null to an image).
        If TypeOf dgv_dok.Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso (e.Value Is Nothing OrElse IsDBNull(e.Value)) Then e.Value = Nothing : e.FormattingApplied = True
    End Sub

    ''' <summary>
    ''' Also the callback of every filter control except the display choice, so it does nothing
    ''' until Load has set LInit.
    ''' </summary>
    Private Sub lk_Odswiez_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Odswiez.LinkClicked
        If LInit Then UstawDGV()
    End Sub
    ''' <summary>
    ''' Rebuilds both tables from the database with the current filters, rebinds and lays out the
    ''' grids, and restores the current row. The panels are disabled during the work and get their
    ''' former Enabled states back at the end, even when a query fails.
    ''' </summary>
    Private Sub UstawDGV()

        Dim CSql0 As String
        Dim req As String = ""
        Dim ncsql As String
        Dim FocusPlatnikId As Integer = -1
        Dim WyswCh As Wspolne_RALSAZA.PolaWlasne
        Dim MemPanelMenuEnabled, MemPanelF8Enabled, MempanelKhOdswiezEnabled, MemPanelDownEnabled, MemSplCont1Enabled As Boolean

        MemPanelMenuEnabled = PanelMenu.Enabled
        MemPanelF8Enabled = PanelF8.Enabled
        MempanelKhOdswiezEnabled = PanelKhOdswiez.Enabled
        MemPanelDownEnabled = PanelDown.Enabled
        MemSplCont1Enabled = SplCont1.Enabled
        PanelMenu.Enabled = False
        PanelF8.Enabled = False
        PanelKhOdswiez.Enabled = False
        PanelDown.Enabled = False
        SplCont1.Enabled = False
        'Okres---------------------------------------------------------------------
        CSql0 = "WHERE Data BETWEEN " + Wspolne_RALSAZA.dt2str(CmbM_Okres.DataOd, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrSQLCast) +
                " AND " + Wspolne_RALSAZA.dt2str(CmbM_Okres.DataDo, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrSQLCast)
        Select Case Rodzaj
            Case Form1.IdWiadomosciEnum.InfoFS
                ' With specific types chosen, id 21 is swapped for 999 in the list and added back
                ' as dok_Typ 21 with dok_PodTyp 2; e.g. ids 2,21 give AND (dok_Typ IN (2,999) OR
                ' (D.dok_Typ=21 AND D.dok_PodTyp=2)). With (dowolna) the types come from
                ' Form1.WybraneDokumenty, and dok_Status 2 is left out either way.
                If cmbM_TypDok.Visible AndAlso Not cmbM_TypDok.IsDowolneChecked Then
                    req += " AND (dok_Typ IN (" + cmbM_TypDok.ZaznaczoneIdSQLStr.Replace("21", "999") + ")" +
                                (If(cmbM_TypDok.ZaznaczoneIdSQLStr.Contains("21"), " OR (D.dok_Typ=21 AND D.dok_PodTyp=2))", ")")) +
                                " AND D.dok_Status <> 2 "
                Else
                    req += " AND dbo.fnMAKE_DOKPARAM(D.dok_Typ, D.dok_Podtyp) IN " + Form1.WybraneDokumenty() + " AND D.dok_Status<>2 "
                End If
                ' With consent set to anything but (dowolny), the row must carry feature VInt5
                ' when it is above 0, must meet the contact-field condition, and must pass the
                ' kh_EFakturyZgoda rule.
                If Not cmbM_Zgoda.WybranaOpcjaDowolny Then
                    If Form1.konfFS.VInt5 > 0 Then req += " AND D.dok_PlatnikId IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_idCecha=" + Form1.konfFS.VInt5.ToString + ")" + System.Environment.NewLine
                    If Form1.konfFS.VBool1 Or Form1.konfFS.VInt6 > -1000 Then
                        req += " And ("
                        ' E.g. with VBool1 set and a field found for VInt6 this adds And (LEN
                        ' (ISNULL (kh_EMail,''))>0 OR LEN (ISNULL (field,''))>0); the field part
                        ' is added only when PodajNazwePola returns an IDPola above -1000.
                        If Form1.konfFS.VBool1 Then req += "LEN (ISNULL (kh_EMail,''))>0"
                        If Form1.konfFS.VInt6 > -1000 Then
                            WyswCh = Form1.PodajNazwePola(Form1.konfFS.VInt6)
                            If WyswCh.IDPola > -1000 Then
                                req += (If(Form1.konfFS.VBool1, " OR ", "")) + "LEN (ISNULL (" + WyswCh.PoleSQL + ",''))>0"
                            End If
                        End If
                        req += ")" + System.Environment.NewLine
                    End If
                    ' VBool6 requires kh_EFakturyZgoda 1 with its date on or before dok_DataWyst;
                    ' otherwise rows with kh_EFakturyZgoda 0 also pass.
                    If Form1.konfFS.VBool6 Then
                        req += " AND (K.kh_EFakturyZgoda=1 AND D.dok_DataWyst>=K.kh_EFakturyData) " + Wspolne_RALSAZA.NewLine(1)
                    Else
                        req += " AND (K.kh_EFakturyZgoda=0 OR (K.kh_EFakturyZgoda=1 AND D.dok_DataWyst>=K.kh_EFakturyData)) " + Wspolne_RALSAZA.NewLine(1)
                    End If

                End If
            Case Form1.IdWiadomosciEnum.InfoNal
                ' InfoNal: nzf_TypObiektu 1, Rozliczenie 0 or 1, nzf_Typ 39 or 40, a nonzero
                ' naleznoscSplaty, and nzf_Status 1 when konfNal.VBool4 is set.
                req += " AND V.nzf_TypObiektu=1 AND V.Rozliczenie IN (0, 1) AND V.nzf_Typ IN (39 ,40)" +
                    If(Form1.konfNal.VBool4, " AND V.nzf_Status=1", "") + " AND ISNULL (naleznoscSplaty,0)<>0" + System.Environment.NewLine
                If Not cmbM_Zgoda.WybranaOpcjaDowolny Then
                    ' Feature VInt5 includes matching rows when VInt8 is 1 and excludes them
                    ' otherwise.
                    If Form1.konfNal.VInt5 > 0 Then req += " AND V.nzf_IdObiektu " + If(Form1.konfNal.VInt8 = 1, "", "NOT ") + "IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_idCecha=" + Form1.konfNal.VInt5.ToString + ")" + System.Environment.NewLine
                    If Form1.konfNal.VBool1 Or Form1.konfNal.VInt6 > -1000 Then
                        req += " AND ("
                        If Form1.konfNal.VBool1 Then req += "LEN (ISNULL (kh_EMail,''))>0"
                        If Form1.konfNal.VInt6 > -1000 Then
                            WyswCh = Form1.PodajNazwePola(Form1.konfNal.VInt6)
                            If WyswCh.IDPola > -1000 Then
                                req += (If(Form1.konfNal.VBool1, " OR ", "")) + "LEN (ISNULL (" + WyswCh.PoleSQL + ",''))>0"
                            End If
                        End If
                        req += ")" + System.Environment.NewLine
                    End If
                End If
            Case Form1.IdWiadomosciEnum.WezwanieEmail
                ' WezwanieEmail keeps only nzf_Typ 39 and uses its own settings: VBool5 for
                ' status, VInt1 with VInt9 for the feature, and VBool2 with VInt2 for the contact
                ' fields.
                req += " AND V.nzf_TypObiektu=1 AND V.Rozliczenie IN (0, 1) AND V.nzf_Typ = 39" +
                    If(Form1.konfNal.VBool5, " AND V.nzf_Status=1", "") + System.Environment.NewLine
                If Not cmbM_Zgoda.WybranaOpcjaDowolny Then
                    If Form1.konfNal.VInt1 > 0 Then req += " AND V.nzf_IdObiektu " + If(Form1.konfNal.VInt9 = 1, "", "NOT ") + "IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_idCecha=" + Form1.konfNal.VInt1.ToString + ")" + System.Environment.NewLine
                    If Form1.konfNal.VBool2 Or Form1.konfNal.VInt2 > -1000 Then
                        req += " AND ("
                        If Form1.konfNal.VBool2 Then req += "LEN (ISNULL (kh_EMail,''))>0"
                        If Form1.konfNal.VInt2 > -1000 Then
                            WyswCh = Form1.PodajNazwePola(Form1.konfNal.VInt2)
                            If WyswCh.IDPola > -1000 Then
                                req += (If(Form1.konfNal.VBool2, " OR ", "")) + "LEN (ISNULL (" + WyswCh.PoleSQL + ",''))>0"
                            End If
                        End If
                        req += ")" + System.Environment.NewLine
                    End If
                End If
            Case Form1.IdWiadomosciEnum.KSeF
                ' KSeF: dok_Typ 2 and 6 only, without type 2 subtype 1, not dok_Status 2, with a
                ' KSeF status from Form1.lKSEFStatusyDoWysylki and a dok_FormaDokumentowania above
                ' 0.
                req += "AND dok_Typ IN (2,6) AND NOT (dok_Typ=2 AND dok_PodTyp=1) AND dok_Status<>2 AND dok_StatusKSeF IN (" + String.Join(",", Form1.lKSEFStatusyDoWysylki) + ") AND dok_FormaDokumentowania>0"
                If cmbM_TypDok.Visible AndAlso Not cmbM_TypDok.IsDowolneChecked Then
                    req += " AND (dok_Typ IN (" + cmbM_TypDok.ZaznaczoneIdSQLStr.Replace("21", "999") + "))"
                End If
        End Select

        ' True when the bar is already running, as during the first load from Load; then this
        ' method neither starts nor stops it.
        Dim x As Boolean = If(PgInfoDodanie IsNot Nothing, PgInfoDodanie.ProgressWork, False)


        ' Outside InfoFS, option id 1 keeps rows with DniSp above 0 and any other option keeps
        ' rows with DniSp 0.
        If Not Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then
            If Not cmbM_Nal.WybranaOpcjaDowolny Then CSql0 += " AND ISNULL (DniSp,0)" + If(cmbM_Nal.WybraneId = 1, ">0", "=0")
        End If

        ' Remembers the current row before the tables are cleared: its dok_id in the document
        ' view, its PlatnikId in the grouped view. The column-count check skips this while the
        ' grid holds no data columns.
        If cmbM_Sposob.WybraneId = 1 Then
            'w. g. dokumentów
            If dgv_dok.DataSource IsNot Nothing AndAlso dgv_dok.SelectedRows.Count > 0 Then
                If DtDok.Columns.Count > 5 Then
                    FocusPlatnikId = CInt(dgv_dok.SelectedRows(0).Cells("dok_id").Value)
                End If
            End If
        Else
            'w. g. kontrahentów
            If dgv_kh.DataSource IsNot Nothing AndAlso dgv_kh.SelectedRows.Count > 0 Then
                If dgv_kh.Columns.Count > 5 Then
                    FocusPlatnikId = CInt(dgv_kh.SelectedRows(0).Cells("PlatnikId").Value)
                End If
            End If
        End If

        ' MagID and flag filters go into CSql0; the flag choice (brak) compares with -1, the value
        ' the inner select gives rows without a flag.
        If Not CmbM_Mag.MagazynDowolny Then CSql0 += " AND ISNULL (MagID,0)=" & CmbM_Mag.MagazynId.ToString
        If Not cmbM_Flaga.WybranaOpcjaDowolny Then CSql0 += " AND ISNULL (flg_Numer,0)=" & If(cmbM_Flaga.WybranaOpcjaBrak, -1, cmbM_Flaga.WybraneId).ToString
        ' Option id 1 keeps Ilosc above 0 and any other option keeps Ilosc 0.
        If Not cmbM_Wysl.WybranaOpcjaDowolny Then CSql0 += " AND Ilosc" + If(cmbM_Wysl.WybraneId = 1, ">0", "=0")
        If Not cmbM_Zgoda.WybranaOpcjaDowolny Then

            ' Extra condition on the field chosen by konf.VInt2: with VInt3 0 it must be empty;
            ' otherwise a field of TypPola 7 must be 0 or null, and any other field must not read
            ' NIE or 1, compared in upper case.
            If Form1.konf.VInt2 > -1000 Then
                WyswCh = Form1.PodajNazwePola(Form1.konf.VInt2)
                If WyswCh.IDPola > -1000 Then
                    If Form1.konf.VInt3 = 0 Then
                        req += "  AND LEN (ISNULL (CAST (" + WyswCh.PoleSQL + " As varchar),''))=0"
                    Else
                        If WyswCh.TypPola = 7 Then
                            req += "   AND ISNULL (" + WyswCh.PoleSQL + ",0)=0"
                        Else
                            req += "   AND UPPER (ISNULL (CAST (" + WyswCh.PoleSQL + " as varchar),'')) NOT IN ('NIE','1')"
                        End If
                    End If
                End If
            End If
        End If
        ' Only for InfoFS and GTWersja 7100 or above; below 7200 it tests dok_StatusGeneracjiKSeF,
        ' from 7200 dok_StatusKSeF.
        If Not cmbM_KSeF.WybranaOpcjaDowolny AndAlso Rodzaj = Form1.IdWiadomosciEnum.InfoFS AndAlso Not (Form1.Myconn.GTWersja < 7100) Then
            If Form1.Myconn.GTWersja < 7200 Then
                req += " AND dok_StatusGeneracjiKSeF=" + cmbM_KSeF.WybraneId.ToString
            Else
                req += " AND dok_StatusKSeF=" + cmbM_KSeF.WybraneId.ToString
            End If
        End If

        ' PrgInit goes False before the grids are unbound, so their handlers ignore events until
        ' the new data is laid out.
        PrgInit = False
        dgv_dok.DataSource = Nothing
        ' the image columns added for Byte() fields under Mono go with the data source, as the grid's own do
        dgv_dok.Columns.Clear()
        dgv_kh.DataSource = Nothing
        ' Rows and columns are both cleared so each table takes the schema of its new query.
        DtDok.Clear()
        DtDok.Rows.Clear()
        DtDok.Columns.Clear()
        DtKh.Clear()
        DtKh.Rows.Clear()
        DtKh.Columns.Clear()
        Application.DoEvents()
        dgv_dok.Visible = False
        dgv_kh.Visible = False
        ' The wrapper adds Zaznacz, a 0 bit, as column 0 and lets CSql0 filter on the inner column
        ' names; WHERE 1=1 lets every req part begin with AND.
        ncsql = "SELECT CAST (0 As bit) As Zaznacz, S.* FROM (" + cSql.sSelect + Wspolne_RALSAZA.NewLine(1) + cSql.sFrom + Wspolne_RALSAZA.NewLine(1) +
            "WHERE 1=1 " + req +
            ") As S"

        If Not x Then PgInfoDodanie.PgStart(True, True, Me, "")
        PgInfoDodanie.ProgressInfo("Wyliczanie dokumentów")
        PgInfoDodanie.ProgressPercent(10)

        ' OPTION (RECOMPILE) makes SQL Server plan the query for these filter values on each run.
        ' On failure the tables stay empty, and only the final show-and-restore steps run.
        If Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, DtDok, ncsql + System.Environment.NewLine + CSql0 + System.Environment.NewLine + cSql.sOrder + " OPTION (RECOMPILE)", "Błąd przygotowania tabeli dokumentów", Nothing, 1500, Nothing) Then
            DtKh.Clear()
            PgInfoDodanie.ProgressInfo("Wyliczanie Kontrahentów")
            PgInfoDodanie.ProgressPercent(60)
            ' WHERE 1=0 returns columns but no rows: DtKh takes its names from the aliases and its
            ' types from the dok__Dokument fields.
            ncsql = "SELECT CAST (0 As bit) As Zaznacz, dok_id as PlatnikId, dok_NrPelny as Nazwa, dok_NrPelny as Symbol, dok_NrPelny as NIP, dok_DataWyst as DataOstWys, dok_Nr as DniSp, dok_NrPelny as Email, dok_WartNetto as WartN, dok_WartNetto as WartB, dok_nr as MagId FROM dbo.dok__Dokument WHERE 1=0"
            System.Windows.Forms.Application.DoEvents()
            If Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, DtKh, ncsql, "Błąd przygotowania tabeli kontrahentów", Nothing, 1500, Nothing) Then
                Dim lcount, i, PlId As Integer
                Dim lrow As DataRow
                lcount = DtDok.Rows.Count
                i = 1
                ' The dictionary finds the DtKh row of each PlatnikId without searching the table;
                ' CInt fails on a DBNull PlatnikId, so every DtDok row needs one.
                Dim dictKh As New Dictionary(Of Integer, DataRow)(lcount)
                Dim lrowkh As DataRow
                For Each lrow In DtDok.Rows
                    PlId = CInt(lrow("PlatnikId"))
                    lrowkh = Nothing
                    ' The first row of a PlatnikId creates its DtKh row: texts default to empty,
                    ' values to 0, a DataOstWys before 2000-01-01 becomes DBNull, and MagId starts
                    ' the count at 1.
                    If Not dictKh.TryGetValue(PlId, lrowkh) Then
                        'Nie znaleziono rekordu dodajemy nowy rekord
                        lrowkh = DtKh.NewRow()
                        'podstawowe dane
                        lrowkh("zaznacz") = False
                        lrowkh("PlatnikId") = lrow("PlatnikId")
                        lrowkh("Nazwa") = If(IsDBNull(lrow("Nazwa")), "", lrow("Nazwa"))
                        lrowkh("Symbol") = If(IsDBNull(lrow("Symbol")), "", lrow("Symbol"))
                        lrowkh("NIP") = If(IsDBNull(lrow("NIP")), "", lrow("NIP"))
                        lrowkh("DataOstWys") = If(IsDBNull(lrow("DataOstWys")) OrElse lrow("DataOstWys") < New Date(2000, 1, 1), DBNull.Value, lrow("DataOstWys"))
                        lrowkh("DniSp") = lrow("DniSp")
                        lrowkh("Email") = If(IsDBNull(lrow("Email")), "", lrow("Email"))
                        lrowkh("WartN") = If(IsDBNull(lrow("WartN")), 0, lrow("WartN"))
                        lrowkh("WartB") = If(IsDBNull(lrow("WartB")), 0, lrow("WartB"))
                        lrowkh("MagId") = 1
                        DtKh.Rows.Add(lrowkh)
                        dictKh(PlId) = lrowkh
                    Else
                        '-------------------------------
                        If Not IsDBNull(lrow("DataOstWys")) Then
                            If IsDBNull(lrowkh("DataOstWys")) OrElse lrow("DataOstWys") > lrowkh("DataOstWys") Then
                                lrowkh("DataOstWys") = lrow("DataOstWys")
                            End If
                        End If
                        If Not IsDBNull(lrow("DniSp")) AndAlso lrow("DniSp") > 0 Then
                            If IsDBNull(lrowkh("DniSp")) OrElse (Not IsDBNull(lrowkh("DniSp")) AndAlso lrow("DniSp") > lrowkh("DniSp")) Then
                                lrowkh("DniSp") = lrow("DniSp")
                            End If
                        End If
                        With lrowkh
                            .Item("WartN") += If(IsDBNull(lrow("WartN")), 0, lrow("WartN"))
                            .Item("WartB") += If(IsDBNull(lrow("WartB")), 0, lrow("WartB"))
                            .Item("MagId") += 1
                        End With
                    End If
                    ' Aggregation moves the bar from 60 towards 95 percent, updated every 10 rows;
                    ' e.g. row 100 of 200 gives 60 + Int(17.5) = 77.
                    If (i Mod 10) = 0 Then
                        PgInfoDodanie.ProgressPercent(60 + Int(i / lcount * 35))
                    End If
                    i += 1
                Next
                dgv_dok.DataSource = DtDok
                dgv_kh.DataSource = DtKh
                PgInfoDodanie.ProgressInfo("Ustawianie kolumn")
                PgInfoDodanie.ProgressPercent(95)
                ' Every column starts hidden and read-only and the layout below shows the wanted
                ' ones; nothing makes DtKh's Zaznacz editable again.
                For Each cp As DataColumn In DtKh.Columns
                    dgv_kh.Columns(cp.ColumnName).Visible = False
                    dgv_kh.Columns(cp.ColumnName).ReadOnly = True
                Next
                For Each cp As DataColumn In DtDok.Columns
                    ' Mono's grid makes no column for a Byte() field (.NET makes an image column)
                    If dgv_dok.Columns(cp.ColumnName) Is Nothing Then dgv_dok.Columns.Add(New DataGridViewImageColumn With {.Name = cp.ColumnName, .DataPropertyName = cp.ColumnName})
                    dgv_dok.Columns(cp.ColumnName).Visible = False
                    dgv_dok.Columns(cp.ColumnName).ReadOnly = True
                Next
                dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' Zaznacz is the only editable column of the document grid.
                dgv_dok.Columns("Zaznacz").Visible = True : dgv_dok.Columns("Zaznacz").HeaderText = "Wybierz" : dgv_dok.Columns("Zaznacz").DisplayIndex = 0
                dgv_dok.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("Zaznacz").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Zaznacz").Width = 60
                dgv_dok.Columns("Zaznacz").ReadOnly = False
                dgv_dok.Columns("Data").Visible = True : dgv_dok.Columns("Data").HeaderText = "Data" : dgv_dok.Columns("Data").DisplayIndex = 1
                dgv_dok.Columns("Data").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("Data").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("Data").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Data").Width = 75
                dgv_dok.Columns("Dokum").Visible = True : dgv_dok.Columns("Dokum").HeaderText = "Dokumument" : dgv_dok.Columns("Dokum").FillWeight = 100 : dgv_dok.Columns("Dokum").DisplayIndex = 2
                dgv_dok.Columns("Symbol").Visible = True : dgv_dok.Columns("Symbol").HeaderText = "Symbol" : dgv_dok.Columns("Symbol").FillWeight = 100 : dgv_dok.Columns("Symbol").DisplayIndex = 3
                dgv_dok.Columns("Nazwa").Visible = True : dgv_dok.Columns("Nazwa").HeaderText = "Nazwa" : dgv_dok.Columns("Nazwa").FillWeight = 150 : dgv_dok.Columns("Nazwa").DisplayIndex = 4
                dgv_dok.Columns("WartN").Visible = True
                ' InfoFS labels the two values net and gross; the other modes label them as the
                ' original and the remaining amount.
                If Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then dgv_dok.Columns("WartN").HeaderText = "Wart. Netto" Else dgv_dok.Columns("WartN").HeaderText = "Wartość pierwotna"
                dgv_dok.Columns("WartN").DisplayIndex = 5
                ' Thousands grouping with two decimals, e.g. 1234567.5 shows as 1,234,567.50 under
                ' an English culture.
                dgv_dok.Columns("WartN").DefaultCellStyle.Format = "###,###,###,##0.00" : dgv_dok.Columns("WartN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgv_dok.Columns("WartN").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("WartN").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("WartN").Width = 100
                dgv_dok.Columns("WartB").Visible = True
                If Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then dgv_dok.Columns("WartB").HeaderText = "Wart. Brutto" Else dgv_dok.Columns("WartB").HeaderText = "Pozostało Do zapłaty"
                dgv_dok.Columns("WartB").DisplayIndex = 6
                dgv_dok.Columns("WartB").DefaultCellStyle.Format = "###,###,###,##0.00" : dgv_dok.Columns("WartB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgv_dok.Columns("WartB").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("WartB").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("WartB").Width = 100
                dgv_dok.Columns("Waluta").DisplayIndex = 7
                dgv_dok.Columns("Waluta").Visible = True : dgv_dok.Columns("Waluta").HeaderText = "Waluta"
                dgv_dok.Columns("Waluta").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("Waluta").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("Waluta").Width = 45
                dgv_dok.Columns("Waluta").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' Termin and DniSp are shown only for InfoNal and WezwanieEmail.
                If Rodzaj <> Form1.IdWiadomosciEnum.InfoFS AndAlso Not Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
                    dgv_dok.Columns("Termin").Visible = True : dgv_dok.Columns("Termin").HeaderText = "Termin"
                    dgv_dok.Columns("Termin").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("Termin").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("Termin").Resizable = DataGridViewTriState.NotSet
                    dgv_dok.Columns("Termin").DisplayIndex = 8
                    dgv_dok.Columns("Termin").Width = 75
                    dgv_dok.Columns("DniSp").Visible = True : dgv_dok.Columns("DniSp").HeaderText = "Dni sp."
                    dgv_dok.Columns("DniSp").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("DniSp").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("DniSp").Resizable = DataGridViewTriState.NotSet
                    dgv_dok.Columns("DniSp").DisplayIndex = 9
                    dgv_dok.Columns("DniSp").Width = 75
                End If
                ' Hidden in KSeF; elsewhere the header adds razy when Ilosc is a count rather than
                ' the InfoFS 0/1 bit.
                If Not Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
                    dgv_dok.Columns("Ilosc").Visible = True : dgv_dok.Columns("Ilosc").HeaderText = "Wysłano" + If(Rodzaj <> Form1.IdWiadomosciEnum.InfoFS, " razy", "")
                    dgv_dok.Columns("Ilosc").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("Ilosc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("Ilosc").Resizable = DataGridViewTriState.NotSet
                    dgv_dok.Columns("Ilosc").DisplayIndex = 10
                    dgv_dok.Columns("Ilosc").Width = 60
                End If
                dgv_dok.Columns("Email").Visible = True : dgv_dok.Columns("Email").HeaderText = "E-mail" : dgv_dok.Columns("Email").FillWeight = 120 : dgv_dok.Columns("Email").DisplayIndex = 11
                ' KSeF shows KSeFTermin in place of DataOstWys, at the same display position.
                If Rodzaj = Form1.IdWiadomosciEnum.KSeF Then
                    dgv_dok.Columns("KSeFTermin").Visible = True : dgv_dok.Columns("KSeFTermin").HeaderText = "KSeF Termin Wys."
                    dgv_dok.Columns("KSeFTermin").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("KSeFTermin").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("KSeFTermin").Resizable = DataGridViewTriState.NotSet
                    dgv_dok.Columns("KSeFTermin").DisplayIndex = 12
                    dgv_dok.Columns("KSeFTermin").Width = 75
                Else
                    dgv_dok.Columns("DataOstWys").Visible = True : dgv_dok.Columns("DataOstWys").HeaderText = "Data Ost. Wysyłki"
                    dgv_dok.Columns("DataOstWys").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("DataOstWys").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("DataOstWys").Resizable = DataGridViewTriState.NotSet
                    dgv_dok.Columns("DataOstWys").DisplayIndex = 12
                    dgv_dok.Columns("DataOstWys").Width = 75
                End If
                ' NullValue Nothing keeps an image cell empty when CellFormatting sets no icon.
                dgv_dok.Columns("flw").Visible = True : dgv_dok.Columns("flw").HeaderText = "FW"
                dgv_dok.Columns("flw").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("flw").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("flw").DefaultCellStyle.NullValue = Nothing : dgv_dok.Columns("flw").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("flw").DisplayIndex = 13
                dgv_dok.Columns("flw").Width = 30

                dgv_dok.Columns("ksST").Visible = True : dgv_dok.Columns("ksST").HeaderText = "KSeF Status"
                dgv_dok.Columns("ksST").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("ksST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("ksST").DefaultCellStyle.NullValue = Nothing : dgv_dok.Columns("ksST").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("ksST").DisplayIndex = 14
                dgv_dok.Columns("ksST").Width = 40

                dgv_dok.Columns("ksFD").Visible = True : dgv_dok.Columns("ksFD").HeaderText = "Forma dok."
                dgv_dok.Columns("ksFD").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_dok.Columns("ksFD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("ksFD").DefaultCellStyle.NullValue = Nothing : dgv_dok.Columns("ksFD").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("ksFD").DisplayIndex = 15
                dgv_dok.Columns("ksFD").Width = 70
                '-----------------------------------------------------------------------------------------------------------------------------------------------
                dgv_kh.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgv_kh.Columns("Zaznacz").Visible = True : dgv_kh.Columns("Zaznacz").HeaderText = "Wybierz" : dgv_kh.Columns("Zaznacz").DisplayIndex = 0
                dgv_kh.Columns("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_kh.Columns("Zaznacz").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_kh.Columns("Zaznacz").Resizable = DataGridViewTriState.NotSet
                dgv_kh.Columns("Zaznacz").Width = 60
                dgv_kh.Columns("Symbol").Visible = True : dgv_kh.Columns("Symbol").HeaderText = "Symbol" : dgv_kh.Columns("Symbol").FillWeight = 120 : dgv_kh.Columns("Symbol").DisplayIndex = 1
                dgv_kh.Columns("Nazwa").Visible = True : dgv_kh.Columns("Nazwa").HeaderText = "Nazwa" : dgv_kh.Columns("Nazwa").FillWeight = 210 : dgv_kh.Columns("Nazwa").DisplayIndex = 2
                dgv_kh.Columns("NIP").Visible = True : dgv_kh.Columns("NIP").HeaderText = "NIP" : dgv_kh.Columns("NIP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_kh.Columns("NIP").FillWeight = 80 : dgv_kh.Columns("NIP").DisplayIndex = 3
                dgv_kh.Columns("Email").Visible = True : dgv_kh.Columns("Email").HeaderText = "E-mail" : dgv_kh.Columns("Email").FillWeight = 130 : dgv_kh.Columns("Email").DisplayIndex = 4
                dgv_kh.Columns("WartN").Visible = True
                If Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then dgv_kh.Columns("WartN").HeaderText = "Wart. Netto" Else dgv_kh.Columns("WartN").HeaderText = "Wartość pierwotna"
                dgv_kh.Columns("WartN").DisplayIndex = 5
                dgv_kh.Columns("WartN").DefaultCellStyle.Format = "###,###,###,##0.00" : dgv_kh.Columns("WartN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgv_kh.Columns("WartN").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_kh.Columns("WartN").Resizable = DataGridViewTriState.NotSet : dgv_kh.Columns("WartN").Width = 100
                dgv_kh.Columns("WartB").Visible = True
                If Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then dgv_kh.Columns("WartB").HeaderText = "Wart. Brutto" Else dgv_kh.Columns("WartB").HeaderText = "Pozostało Do zapłaty"
                dgv_kh.Columns("WartB").DisplayIndex = 6
                dgv_kh.Columns("WartB").DefaultCellStyle.Format = "###,###,###,##0.00" : dgv_kh.Columns("WartB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgv_kh.Columns("WartB").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_kh.Columns("WartB").Resizable = DataGridViewTriState.NotSet : dgv_kh.Columns("WartB").Width = 100
                If Not Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then
                    dgv_kh.Columns("DniSp").Visible = True : dgv_kh.Columns("DniSp").HeaderText = "Max Dni spóźnienia"
                    dgv_kh.Columns("DniSp").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_kh.Columns("DniSp").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_kh.Columns("DniSp").Resizable = DataGridViewTriState.NotSet
                    dgv_kh.Columns("DniSp").DisplayIndex = 7
                    dgv_kh.Columns("DniSp").Width = 75
                End If
                ' MagId holds the row count built in the aggregation loop above.
                dgv_kh.Columns("MagId").Visible = True : dgv_kh.Columns("MagId").HeaderText = "Ilość dokumentów"
                dgv_kh.Columns("MagId").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_kh.Columns("MagId").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_kh.Columns("MagId").Resizable = DataGridViewTriState.NotSet
                dgv_kh.Columns("MagId").DisplayIndex = 8
                dgv_kh.Columns("MagId").Width = 75
                If Not Rodzaj = Form1.IdWiadomosciEnum.InfoFS Then
                    dgv_kh.Columns("DataOstWys").Visible = True : dgv_kh.Columns("DataOstWys").HeaderText = "Data Ostatniej Wysyłki"
                    dgv_kh.Columns("DataOstWys").AutoSizeMode = DataGridViewAutoSizeColumnMode.None : dgv_kh.Columns("DataOstWys").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_kh.Columns("DataOstWys").Resizable = DataGridViewTriState.NotSet
                    dgv_kh.Columns("DataOstWys").DisplayIndex = 9
                    dgv_kh.Columns("DataOstWys").Width = 75
                End If
                ' PrgInit goes True before the current row is set, so in the grouped view
                ' dgv_kh_RowEnter filters the documents to the chosen PlatnikId.
                PrgInit = True


                ' An open search is applied again to the new tables.
                If PanelF8.Visible = True Then Call bt_F8_OK_Click(Nothing, Nothing)

                ' The remembered row is found again by dok_id or PlatnikId; in the grouped view
                ' the first row is chosen when it is gone, so the documents shown belong to that
                ' row.
                If cmbM_Sposob.WybraneId = 1 Then
                    If FocusPlatnikId > 0 Then
                        For Each drow As DataGridViewRow In dgv_dok.Rows
                            If drow.Cells("dok_id").Value = FocusPlatnikId Then
                                dgv_dok.CurrentCell = drow.Cells("zaznacz")
                                Exit For
                            End If
                        Next
                    End If
                Else
                    Dim x2 As Boolean = False
                    If FocusPlatnikId > 0 Then
                        For Each Drow As DataGridViewRow In dgv_kh.Rows
                            If Drow.Cells("PlatnikId").Value = FocusPlatnikId Then
                                x2 = True
                                dgv_kh.CurrentCell = Drow.Cells("zaznacz")
                                Exit For
                            End If
                        Next
                    End If
                    If x2 = False AndAlso dgv_kh.Rows.Count > 0 Then dgv_kh.CurrentCell = dgv_kh.Rows(0).Cells("zaznacz")
                End If

            End If
        End If
        ' These steps run whether or not the queries succeeded.
        dgv_dok.Visible = True
        dgv_kh.Visible = True
        If x = False Then PgInfoDodanie.PgStop()
        PanelMenu.Enabled = MemPanelMenuEnabled
        PanelF8.Enabled = MemPanelF8Enabled
        PanelKhOdswiez.Enabled = MempanelKhOdswiezEnabled
        PanelDown.Enabled = MemPanelDownEnabled
        SplCont1.Enabled = MemSplCont1Enabled
    End Sub

End Class
