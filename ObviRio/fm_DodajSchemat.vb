''' <summary>
''' Dialog for defining one schema entry: the caller fills the Param fields and RodzajWzorca before
''' showing it, Load builds every selector and preselects from those fields, and the caller reads
''' the fields back when ParamWynikOK is True. RodzajWzorca 1 shows the top panel with print type
''' and print template. Picking a print type runs PoZmianieTypuWzorca, which refills the template
''' list and toggles the warehouse controls. OK checks the choices in a fixed order, shows a tooltip
''' on the first failing one and closes only when all pass. Cancel closes with ParamWynikOK False.
''' </summary>
Public Class fm_DodajSchemat

    Friend OpcWzorzecWydruku As New ComboMenuBox
    Friend OpcTypWydruku As New ComboMenuBox
    Friend OpcWaluta As New ComboMenuBox
    Friend OpcCechaKh As New ComboMenuBox
    Friend OpcKategoria As New ComboMenuBox
    Friend OpcPanstwo As New ComboMenuBox
    Friend OpcWzorzecWysylki As New ComboMenuBox
    Friend OpcUwagiPodtytEmail As New ComboMenuBox

    Friend OpcMagazyn As New GT_WyborMagazynu

    ''' <summary>
    ''' Load reads these to preselect each selector. OK writes the chosen values back into them. The
    ''' -999 defaults on print type and template are simply passed to WybierzOpcjeID when the caller
    ''' leaves them unset.
    ''' </summary>
    Public ParamIdWpisu As Integer = -1
    Public ParamTypWydruku As Integer = -999
    Public ParamWzorzecWydruku As Integer = -999
    Public ParamWzorzecWysylki As Integer = -1
    Public ParamMagazyn As Integer = -1
    Public ParamKategoria As Integer = -1
    Public ParamCechaKh As Integer = -1
    Public ParamPanstwo As Integer = -1
    Public ParamWaluta As String = ""
    Public ParamHtmId As Integer = -1
    Public ParamDokDefiniowalny As Integer = 0
    Public RodzajWzorca As Integer = 1 ' 1 - Naleznosc, 2 - Wysyłka faktur, 3 - Wysyłka Wezwań
    Public ParamiPar1 As Integer = 0
    Public ParamsPar1 As String = ""

    ''' <summary>
    ''' Set True only by a fully validated OK. Every other way of closing leaves it False.
    ''' </summary>
    Public ParamWynikOK As Boolean = False
    ''' <summary>
    ''' Handler for changes of the print type. The template list is always cleared first. It is
    ''' refilled only for a positive type id, from Form1.DTWzorceWydr rows whose wzw_Typ equals that
    ''' id. For a zero or negative type the list stays empty and the warehouse controls keep their
    ''' state.
    ''' </summary>
    Private Sub PoZmianieTypuWzorca()
        OpcWzorzecWydruku.Czysc()
        Dim CzyscType As Integer = OpcTypWydruku.WybraneId
        If CzyscType > 0 Then
            For Each dr As DataRow In Form1.DTWzorceWydr.Rows
                If dr("wzw_Typ") = CzyscType Then
                    OpcWzorzecWydruku.Dodaj(dr("wzw_Nazwa"), dr("wzw_id"))
                End If
            Next
            ' For type 143 the warehouse is reset to -1 and its link and label are disabled. Any
            ' other positive type re-enables them.
            If CzyscType = 143 Then
                OpcMagazyn.WybierzMagazyn(-1)
                lk_Magazyn.Enabled = False
                lb_Magazyn.Enabled = False
            Else
                lk_Magazyn.Enabled = True
                lb_Magazyn.Enabled = True
            End If
        End If
    End Sub

    Private Sub bt_Ok_Click(sender As Object, e As EventArgs) Handles bt_Ok.Click
        ' Only the first failing check shows a tooltip, so this order decides which message the
        ' user sees. For example, RodzajWzorca 1 with no print type stops here even if other
        ' choices are also invalid.
        If RodzajWzorca = 1 AndAlso OpcTypWydruku.WybraneId < 0 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_TypWydruku, ToolTip1, "Wybierz typ wzorca wydruku", True, 1.5D)
        ElseIf RodzajWzorca = 1 AndAlso OpcWzorzecWydruku.WybraneId < 0 AndAlso OpcWzorzecWysylki.WybraneId < 0 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_WzorzecWydruku, ToolTip1, "Wybierz wzorzec wydruku albo wzorzec wysyłki Email", True, 1.5D)
        ElseIf OpcMagazyn.MagazynId < -1 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_Magazyn, ToolTip1, "Wybierz magazyn", True, 1.5D)
        ElseIf OpcCechaKh.WybraneId < -1 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_CechaKh, ToolTip1, "Wybierz cechę kontrahenta", True, 1.5D)
        ElseIf OpcWaluta.WybraneId < -1 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_Waluta, ToolTip1, "Wybierz walutę dokumentu", True, 1.5D)
        ElseIf OpcKategoria.WybraneId < -1 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_Kategoria, ToolTip1, "Wybierz kategorię dokumentu", True, 1.5D)
        ElseIf OpcPanstwo.WybraneId < -1 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_Panstwo, ToolTip1, "Wybierz państwo kontrahenta", True, 1.5D)
        ElseIf RodzajWzorca > 1 AndAlso OpcWzorzecWysylki.WybraneId < 0 Then
            Call Wspolne_RALSAZA.TipShowUni(lk_WzorzecWysylki, ToolTip1, "Wybierz wzorzec wysyłki", True, 1.5D)
        ElseIf OpcUwagiPodtytEmail.WybraneId > 0 AndAlso String.IsNullOrEmpty(tx_UwagiPodtytulEmail.Text) Then
            Call Wspolne_RALSAZA.TipShowUni(tx_UwagiPodtytulEmail, ToolTip1, "Wpisz wartość lub wybierz brak filtrowania", True, 1.5D)
        Else
            ' All checks passed, so the selections are copied into the Param fields for the
            ' caller.
            ParamWynikOK = True
            ParamCechaKh = OpcCechaKh.WybraneId
            ParamMagazyn = OpcMagazyn.MagazynId
            ' Currency is returned by name, not id. The "any" option becomes an empty string,
            ' which Load turns back into WybierzDowolny.
            ParamWaluta = If(OpcWaluta.WybranaOpcjaDowolny, "", OpcWaluta.WybranaNazwa)
            ParamPanstwo = OpcPanstwo.WybraneId
            ParamKategoria = OpcKategoria.WybraneId
            ParamWzorzecWysylki = OpcWzorzecWysylki.WybraneId
            ParamiPar1 = OpcUwagiPodtytEmail.WybraneId
            ParamsPar1 = tx_UwagiPodtytulEmail.Text
            ' Other kinds keep the print values Load already set, for example -2 and -1 when
            ' RodzajWzorca is 2.
            If RodzajWzorca = 1 Then
                ParamTypWydruku = OpcTypWydruku.WybraneId
                ParamWzorzecWydruku = OpcWzorzecWydruku.WybraneId
            End If
            Me.Close()
        End If
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        ParamWynikOK = False
        Me.Close()
    End Sub

    Private Sub fm_DodajSchemat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim wynik As Boolean = True
        If RodzajWzorca = 1 Then

            PanelTop.Visible = True

            ' Each step runs only while every earlier one succeeded, so one failure skips the rest
            ' of the chain.
            If wynik Then wynik = OpcWzorzecWydruku.Init(lk_WzorzecWydruku, True, "Wzorzec wydruku domyślny", False, "(brak)", False)
            Application.DoEvents()

            If wynik Then wynik = OpcTypWydruku.Init(lk_TypWydruku, False, "(dowolny)", False, "(brak)", False)
            If wynik Then wynik = OpcTypWydruku.Dodaj(Form1.DTTypWydruku, "wtp_Id", "wtp_Nazwa", -2, "")
            ' The change handler is attached before the stored type is selected.
            If wynik Then OpcTypWydruku.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf PoZmianieTypuWzorca)
            If wynik Then OpcTypWydruku.WybierzOpcjeID(ParamTypWydruku)

        Else
            PanelTop.Visible = False
            ' Non-invoice kinds store a negative print type derived from the kind: 2 gives -2 and
            ' 3 gives -3.
            ParamTypWydruku = -1 * RodzajWzorca
            ParamWzorzecWydruku = -1
        End If


        ' Assigned without checking wynik, so the warehouse selector is set up even after an
        ' earlier failure, and its result restarts the chain.
        wynik = OpcMagazyn.Init(lk_Magazyn, Form1.Myconn.SqlConn, -1, True)

        Application.DoEvents()

        If wynik Then wynik = OpcWaluta.Init(lk_Waluta, True, "(dowolna)", False, "(brak)", False)
        If wynik Then wynik = OpcWaluta.Dodaj(Form1.DtWaluty, "wl_Id", "wl_Symbol", -2, "")

        If wynik Then wynik = OpcCechaKh.Init(lk_CechaKh, True, "(dowolna)", False, "(brak)", False)
        If wynik Then wynik = OpcCechaKh.Dodaj(Form1.DtKhCecha, "ckh_id", "ckh_nazwa", -2, "")


        If wynik Then wynik = OpcKategoria.Init(lk_Kategoria, True, "(dowolna)", False, "(brak)", False)
        If wynik Then wynik = OpcKategoria.Dodaj(Form1.DtKategorie, "kat_Id", "Kat_Nazwa", -2, "")


        Application.DoEvents()

        If wynik Then wynik = OpcPanstwo.Init(lk_Panstwo, True, "(dowolne)", True, "Inne niż Polska", False)
        ' Polska is relabelled to also cover "undefined", and pa_id 1 is sorted first, ahead of
        ' the alphabetical rest.
        If wynik Then wynik = OpcPanstwo.Dodaj(Form1.Myconn.SqlConn, "SELECT pa_id, CASE WHEN pa_Nazwa='Polska' THEN 'Polska lub niezdefiniowane' ELSE pa_Nazwa END as pa_Nazwa FROM dbo.sl_Panstwo ORDER BY CASE WHEN pa_id=1 THEN 0 ELSE 1 END, pa_Nazwa", "pa_id", "pa_Nazwa", -2, Nothing, "")

        If wynik Then wynik = OpcWzorzecWysylki.Init(lk_WzorzecWysylki, True, "(domyślny)", False, "(brak)", False)
        ' Only email templates whose htm_TypW equals RodzajWzorca are listed.
        If wynik Then wynik = OpcWzorzecWysylki.Dodaj(Form1.Myconn.SqlConn, "SELECT htm_id, htm_Nazwa FROM dbo.ralsaza_EmailHTMLNal WHERE htm_TypW=" & RodzajWzorca.ToString, "htm_id", "htm_Nazwa", -2, Nothing, "")

        If wynik Then wynik = OpcUwagiPodtytEmail.Init(lk_UwagiPodtytulEmail, False, "", True, "Brak filtru Uwagi,Podtytul,Email", False)
        If wynik Then wynik = OpcUwagiPodtytEmail.Dodaj(New String() {"Podtytuł ZAWIERA", "Podtytuł ROZPOCZYNA się od", "Uwagi ZAWIERAJA", "Uwagi ROZPOCZYNAJĄ się od", "Email ZAWIERA"}, 1, -2)
        If wynik Then OpcUwagiPodtytEmail.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf PoZmianieUwagiPodtytEmail)
        tx_UwagiPodtytulEmail.Text = ParamsPar1

        If wynik Then OpcCechaKh.WybierzOpcjeID(ParamCechaKh)
        If wynik Then OpcMagazyn.WybierzMagazyn(ParamMagazyn)
        If wynik Then OpcKategoria.WybierzOpcjeID(ParamKategoria)
        If wynik Then OpcPanstwo.WybierzOpcjeID(ParamPanstwo)
        If wynik Then OpcWzorzecWysylki.WybierzOpcjeID(ParamWzorzecWysylki)
        If wynik Then OpcUwagiPodtytEmail.WybierzOpcjeID(ParamiPar1)
        If wynik Then
            ' An empty or whitespace-only currency selects the "any" option. Anything else is
            ' matched by name.
            If String.IsNullOrEmpty(ParamWaluta.Trim) Then
                OpcWaluta.WybierzDowolny()
            Else
                OpcWaluta.WybierzOpcjeNazwa(ParamWaluta)
            End If
        End If
        Application.DoEvents()

        ' The stored print template is selected last, after the stored print type has been
        ' selected and its templates listed.
        If wynik And RodzajWzorca = 1 Then OpcWzorzecWydruku.WybierzOpcjeID(ParamWzorzecWydruku)
    End Sub

    ''' <summary>
    ''' The text box and its label are visible only for a filter id of 1 or more. This matches OK,
    ''' which demands text only when the id is above 0.
    ''' </summary>
    Sub PoZmianieUwagiPodtytEmail()
        If OpcUwagiPodtytEmail.WybraneId < 1 Then
            tx_UwagiPodtytulEmail.Visible = False
            lb_UwagiPodtytulEmail.Visible = False
        Else
            tx_UwagiPodtytulEmail.Visible = True
            lb_UwagiPodtytulEmail.Visible = True
        End If
    End Sub

End Class
