' Builds the dispatch window's send log and its list of outgoing items, as part of the Form1
' class. reload_log assembles a SQL query from the period and the two log filter combos, binds the
' result to dgv_log, hides every column and then shows and lays out a fixed set of them. The add
' buttons take the message kind from the radio buttons and do nothing while a dispatch of that
' kind is running. Otherwise they append rows to the shared DTDok table from a selection dialog,
' from a contractor list (mailing) or through the automatic loaders. Duplicates are kept out by
' dok_id, and for mailing optionally also by the joined email string.
Option Explicit On

Imports ObviRio.JR.Utils.GUI.Forms

Partial Public Class Form1
  Inherits Form

  Private Sub reload_log()
    Dim sql As String = ""
    ' The upper bound is moved to 23:59:59 of the period's last day so that BETWEEN also takes in
    ' entries logged during that day, not only those at its midnight.
    Dim Col_Do As New DateTime(GT_Okres.DataDo.Year, GT_Okres.DataDo.Month, GT_Okres.DataDo.Day, 23, 59, 59)
    ' Nothing is queried or changed unless PrgInit is set, and the grid then keeps whatever it
    ' last showed.
    If PrgInit Then
      sql = "Select eml_DateTime, eml_dokNrPelny, adr_Nazwa, adr_Symbol, Case When eml_Status=1 Then 'OK' ELSE 'BŁĄD' END as Status, " + NewLine(1)
      sql &= "CASE eml_Rodzaj WHEN 1 THEN 'Faktura' WHEN 2 THEN 'Należności' WHEN 3 THEN 'Wezwanie' WHEN 5 THEN 'Informacje' WHEN 6 THEN 'KSeF' END as Rodzaj, " + NewLine(1)
      sql &= "eml_Info, htm_Nazwa, eml_Email, eml_Opis, CAST (CASE WHEN eml_opis IS NULL THEN 0 ELSE 1 END as bit) as eml_OpisJest " + NewLine(1)
      sql &= "FROM dbo.ralsaza_LogWysylkiEmailNal L LEFT JOIN dbo.adr__Ewid A ON L.eml_dokPlatnikId=A.adr_idObiektu AND A.adr_TypAdresu=1" + NewLine(1)
      sql &= "LEFT JOIN dbo.ralsaza_EmailHTMLNal W ON L.eml_htmId=W.htm_id " + NewLine(1)
      ' The status combo's id is shifted down by one before comparing: id 1 filters eml_Status=0
      ' (shown as BŁĄD) and id 2 filters eml_Status=1 (shown as OK). Choosing the 'any' option
      ' leaves the status filter out entirely, and the same holds for the kind filter on the next
      ' line.
      sql &= "WHERE eml_DateTime BETWEEN " & dt2str(GT_Okres.DataOd, Daty2StrEnum.Dt2StrSQL) & " AND " & dt2str(Col_Do, Daty2StrEnum.Dt2StrSQLCzas) & If(Not CmbM_LogStatus.WybranaOpcjaDowolny, " AND eml_Status=" & (CmbM_LogStatus.WybraneId - 1).ToString, "") & " " + NewLine(1)
      sql &= If(Not CmbM_RodzajWysylki.WybranaOpcjaDowolny, " AND eml_Rodzaj=" & CmbM_RodzajWysylki.WybraneId.ToString, "") & " " + NewLine(1)
      sql &= "ORDER BY eml_DateTime DESC"
      ' On a failed read the earlier rows are cleared rather than kept, so a failed reload leaves
      ' an empty grid instead of a log that no longer matches the filters.
      If sql_Select(Myconn.SqlConn, True, DTLog, sql, "Błąd odczytu LOGu wysyłki", Nothing, 1500, Nothing) Then
        dgv_log.DataSource = DTLog
        ' Every column, including any added here, is first hidden and made read-only. Only the
        ' columns named below are shown again, so a new field in the query stays invisible until
        ' it gets its own block.
        For Each col As DataColumn In DTLog.Columns
          ' Mono's grid makes no column for a Byte() field (.NET makes an image column)
          If dgv_log.Columns(col.ColumnName) Is Nothing Then dgv_log.Columns.Add(New DataGridViewImageColumn With {.Name = col.ColumnName, .DataPropertyName = col.ColumnName})
          dgv_log.Columns(col.ColumnName).Visible = False
          dgv_log.Columns(col.ColumnName).ReadOnly = True
        Next
        ' In Fill mode the visible columns with a FillWeight share the width left by the
        ' fixed-width ones in proportion to their weights. With weights 120, 170, 200, 100 and
        ' 100, the Firma column gets 170/690, roughly a quarter of that space.
        dgv_log.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgv_log.Columns("eml_DateTime").Visible = True
        dgv_log.Columns("eml_DateTime").HeaderText = "Data wyst."
        dgv_log.Columns("eml_DateTime").DisplayIndex = 0
        dgv_log.Columns("eml_DateTime").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_log.Columns("eml_DateTime").Resizable = DataGridViewTriState.NotSet
        dgv_log.Columns("eml_DateTime").Width = 110
        dgv_log.Columns("eml_DateTime").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_log.Columns("eml_dokNrPelny").Visible = True
        dgv_log.Columns("eml_dokNrPelny").HeaderText = "Numer dokumentu"
        dgv_log.Columns("eml_dokNrPelny").FillWeight = 120
        dgv_log.Columns("eml_dokNrPelny").DisplayIndex = 1
        dgv_log.Columns("eml_dokNrPelny").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_log.Columns("adr_Nazwa").Visible = True
        dgv_log.Columns("adr_Nazwa").HeaderText = "Firma"
        dgv_log.Columns("adr_Nazwa").FillWeight = 170
        dgv_log.Columns("adr_Nazwa").DisplayIndex = 2

        dgv_log.Columns("Rodzaj").Visible = True
        dgv_log.Columns("Rodzaj").HeaderText = "Rodzaj"
        dgv_log.Columns("Rodzaj").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_log.Columns("Rodzaj").Resizable = DataGridViewTriState.NotSet
        dgv_log.Columns("Rodzaj").Width = 75
        dgv_log.Columns("Rodzaj").DisplayIndex = 3
        dgv_log.Columns("Rodzaj").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_log.Columns("Status").Visible = True
        dgv_log.Columns("Status").HeaderText = "Status"
        dgv_log.Columns("Status").DisplayIndex = 4
        dgv_log.Columns("Status").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_log.Columns("Status").Resizable = DataGridViewTriState.NotSet
        dgv_log.Columns("Status").Width = 70
        dgv_log.Columns("Status").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_log.Columns("eml_Info").Visible = True
        dgv_log.Columns("eml_Info").HeaderText = "Uwagi"
        dgv_log.Columns("eml_Info").FillWeight = 200
        dgv_log.Columns("eml_Info").DisplayIndex = 5
        dgv_log.Columns("eml_Info").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        dgv_log.Columns("htm_Nazwa").Visible = True
        dgv_log.Columns("htm_Nazwa").HeaderText = "Wzorzec E-mail"
        dgv_log.Columns("htm_Nazwa").FillWeight = 100
        dgv_log.Columns("htm_Nazwa").DisplayIndex = 6
        dgv_log.Columns("htm_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgv_log.Columns("eml_Email").Visible = True
        dgv_log.Columns("eml_Email").HeaderText = "Adres E-mail / Nr KSeF"
        dgv_log.Columns("eml_Email").FillWeight = 100
        dgv_log.Columns("eml_Email").DisplayIndex = 7
        dgv_log.Columns("eml_Email").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        dgv_log.Columns("eml_OpisJest").Visible = True
        dgv_log.Columns("eml_OpisJest").HeaderText = "Opis"
        dgv_log.Columns("eml_OpisJest").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_log.Columns("eml_OpisJest").Resizable = DataGridViewTriState.NotSet
        dgv_log.Columns("eml_OpisJest").Width = 40
        dgv_log.Columns("eml_OpisJest").DisplayIndex = 8
        dgv_log.Columns("eml_OpisJest").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' While the F8 panel is shown, its OK handler is run again after the rebind.
        If PanelLog_F8.Visible Then
          bt_F8_OK_Click(Nothing, Nothing)
        End If
      Else
        DTLog.Rows.Clear()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Each kind radio button rebuilds the document grid through UstawDGV, and only the KSeF button
  ''' passes False as the second argument.
  ''' </summary>
  Private Sub rb_fs_kfs_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_fs_kfs.CheckedChanged
    UstawDGV(True, True)
  End Sub

  Private Sub rb_nal_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_nal.CheckedChanged
    UstawDGV(True, True)
  End Sub

  Private Sub rb_wez_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_wez.CheckedChanged
    UstawDGV(True, True)
  End Sub

  Private Sub rb_Mailing_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_Mailing.CheckedChanged
    UstawDGV(True, True)
  End Sub

  Private Sub rb_KSeF_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_KSeF.CheckedChanged
    UstawDGV(True, False)
  End Sub

  Private Sub bt_dodaj_dok_Click(sender As Object, e As EventArgs) Handles bt_dodaj_dok.Click

    'dodaje dokument do wysyłki
    Dim dr As DataRow
    Dim DodanoJuz As Boolean

    ' If several radio buttons were checked, the last check would win; with none checked the kind
    ' stays InfoFS.
    Dim RodzajWiadomosci As IdWiadomosciEnum = IdWiadomosciEnum.InfoFS
    If rb_Mailing.Checked Then RodzajWiadomosci = IdWiadomosciEnum.Mailing
    If rb_fs_kfs.Checked Then RodzajWiadomosci = IdWiadomosciEnum.InfoFS
    If rb_nal.Checked Then RodzajWiadomosci = IdWiadomosciEnum.InfoNal
    If rb_wez.Checked Then RodzajWiadomosci = IdWiadomosciEnum.WezwanieEmail
    If rb_KSeF.Checked Then RodzajWiadomosci = IdWiadomosciEnum.KSeF

    ' sprawdzam czy trwa wysylka (dla danego rodzaju) 
    If SprawdzCzyTrwaWysylka(pSynchAutomat, RodzajWiadomosci) Then
      Exit Sub
    End If

    If rb_Mailing.Checked Then
      ' An id of -1 is the default-template entry. Mailing rows all take the one template chosen
      ' here, so a concrete template must be picked first.
      If CmbMFS_Wys.WybraneId = -1 Then
        FlexibleMessageBox.Show("<c><b>UWAGA !!!!</b><cr>Nie jest wybrany wzorzec wysyłki mailingu (jest wybrany <red><b>DOMYŚLNY</b></red>)<cr>Przed dodaniem kontrahentów proszę wybrać konkretny wzorzec wysyłki<cr><cr>A jeśli go nie ma to porszę utworzyć w konfiguracji programu.")
        Exit Sub
      Else
        DodajKontrahentow()
      End If
    Else

      ' The dialog gets the kind and the date from dt_auto_dok; a WynikOK of False or an empty
      ' RowResult adds nothing.
      Dim wz As New fm_WyborPozycjiDodanie With {.Rodzaj = RodzajWiadomosci, .DataWys = dt_auto_dok.Value}
      wz.ShowDialog()
      If wz.WynikOK Then
        If wz.RowResult.Length > 0 Then
          ' Each row returned by the dialog is skipped when DTDok already holds its dok_id.
          For Each dw As DataRow In wz.RowResult

            Dim IdDok As Integer = CInt(dw.Item("dok_id"))
            DodanoJuz = False
            For Each dw1 As DataRow In DTDok.Rows
              If dw1.Item("dok_id") = IdDok Then
                DodanoJuz = True
                Exit For
              End If
            Next
            ' For KSeF a row is also skipped unless its KSeFStatus is positive and listed in
            ' lKSEFStatusyDoWysylki. Reusing DodanoJuz lets the single check below drop both
            ' cases.
            If RodzajWiadomosci = IdWiadomosciEnum.KSeF AndAlso Not (lKSEFStatusyDoWysylki.Contains(CInt(dw.Item("KSeFStatus"))) AndAlso dw.Item("KSeFStatus") > 0) Then
              ' jeden ale KSeFStatus RĘCZNY i BŁĄD MOŻE JUŻ BYĆ WYSŁANY 
              DodanoJuz = True
            End If
            If Not DodanoJuz Then
              dr = DTDok.NewRow
              ' Columns are copied by name from the dialog row, so that row has to carry every
              ' column DTDok defines, otherwise the lookup throws.
              For Each kol As DataColumn In DTDok.Columns
                Dim kn As String = kol.ColumnName
                dr.Item(kn) = dw.Item(kn)
              Next
              dr.Item("eml_OpisJest") = False
              dr.Item("eml_Opis") = ""
              ' With the 'any' template option, the template is resolved per document from its
              ' type, subtype, payer, currency, category, store and definition. Missing values
              ' fall back to 0 for payer and definition, -1 for the others, PLN for currency and
              ' an empty recipient.
              If CmbMFS_Wys.WybranaOpcjaDowolny Then
                Dim IdPlatnikaWys As Integer = If(IsDBNull(dw.Item("PlatnikId")), 0, CType(dw.Item("PlatnikId"), Integer))
                Dim IdMagazynuWys As Integer = If(IsDBNull(dw.Item("MagId")), -1, CType(dw.Item("MagId"), Integer))
                Dim IdKategoriiWys As Integer = If(IsDBNull(dw.Item("KatId")), -1, CType(dw.Item("KatId"), Integer))
                Dim IdTypuDokWyys As Integer = If(IsDBNull(dw.Item("dok_Typ")), -1, CType(dw.Item("dok_Typ"), Integer))
                Dim IdPodTypuDokWyys As Integer = If(IsDBNull(dw.Item("dok_PTyp")), -1, CType(dw.Item("dok_PTyp"), Integer))
                Dim IdDefDok As Integer = If(IsDBNull(dw.Item("dok_Def")), 0, CType(dw.Item("dok_Def"), Integer))
                Dim Waluta As String = If(IsDBNull(dw.Item("Waluta")), "PLN", CStr(dw.Item("Waluta")))
                Dim [Do] As String = If(IsDBNull(dw.Item("Email")), "", CType(dw.Item("Email"), String))

                Dim res As cWzorzecWybrany = WzorzecIdWydrHtmlWysylki(IdTypuDokWyys, IdPodTypuDokWyys, IdPlatnikaWys, Waluta, IdKategoriiWys, IdMagazynuWys, IdDefDok, RodzajWiadomosci, PotrzebnyRezultatEnum.IdWzorcaHtmlWysylki, [Do], IdDok)
                dr.Item("eml_WzorzecId") = res.IdWzorcaWysylki
                dr.Item("eml_WzorzecNazwa") = res.NazwaWzorcaWysylki
              Else
                dr.Item("eml_WzorzecId") = CmbMFS_Wys.WybraneId
                dr.Item("eml_WzorzecNazwa") = CmbMFS_Wys.WybranaNazwa
              End If
              DTDok.Rows.Add(dr)
            End If
          Next
        End If
      End If
      wz.Close()
      wz.Dispose()
    End If


    ' Hiding and restoring the scroll bars, with message pumping in between, makes the grid lay
    ' out its scroll bars again for the rows just added.
    dgv_dok.ScrollBars = ScrollBars.None
    Application.DoEvents()
    dgv_dok.ScrollBars = ScrollBars.Both
    Me.Refresh()
    Application.DoEvents()

  End Sub

  Private Sub DodajKontrahentow()
    Dim ListaKh As New List(Of fm_KhList.StrKhResult)
    Dim dr As DataRow
    Dim IdKh As Integer
    Dim DodanoJuz As Boolean = False
    Dim Mail As String
    Dim maillist As New List(Of String)
    Dim Dodaj As Boolean
    Dim EmailHtml As String
    Dim SzukajPole As Boolean
    Dim SzukajIPrzenies As Boolean
    Dim SzukajPominKlientow As Boolean
    Dim PominSamEmail As Boolean
    Dim LicznikLicznikWszystkie As Integer
    Dim LicznikWszystkie As Integer
    Dim WzorzecDomyslny As cWzorzecWybrany
    Dim drw As DataRow = Nothing
    Dim mc As New fm_EdytorWzorow.MailingClassKonfig
    Dim PoleSQL As String

    ' The default mailing template is fetched up front as the fallback for when the combo's id
    ' matches no row of DTWzorceEmail.
    WzorzecDomyslny = DomyslnyWzorzecWysylki(IdWiadomosciEnum.Mailing)

    Dim WzorzecHtmlId As Integer = CmbMFS_Wys.WybraneId
    ' After this loop drw is the matching row, or the last row when none matched, or Nothing for
    ' an empty table; the check below covers all three cases.
    For Each drw In DTWzorceEmail.Rows
      If drw.Item("htm_id") = WzorzecHtmlId Then Exit For
    Next
    If drw Is Nothing OrElse drw.Item("htm_id") <> WzorzecHtmlId Then
      ' prawdopodobnie wybrano WZORZEC DOMYŚLNY
      If WzorzecDomyslny.IdWzorcaWysylki >= 0 Then
        ' The default template's id replaces the chosen one. drw stays Nothing if that id is not
        ' in DTWzorceEmail.
        WzorzecHtmlId = WzorzecDomyslny.IdWzorcaWysylki
        EmailHtml = WzorzecDomyslny.NazwaWzorcaWysylki
        drw = Nothing
        For Each rw As DataRow In DTWzorceEmail.Rows
          If rw.Item("htm_id") = WzorzecHtmlId Then
            drw = rw
            Exit For
          End If
        Next
      Else
        ' With neither the chosen template nor a default one there is nothing to attach to the
        ' rows, so no contractors are added.
        blad("Nie znaleziono wybranego wzorca wysyłki, a brak jest domyślnego", Nothing, Nothing, Nothing)
        Exit Sub
      End If
    Else
      EmailHtml = If(IsDBNull(drw.Item("htm_Nazwa")), "<Brak nazwy>", drw.Item("htm_Nazwa").ToString)
    End If

    SzukajPominKlientow = False
    ' The template type decides whether all of a company's emails are gathered. A null type leaves
    ' that off, as does a missing template row.
    If drw Is Nothing OrElse IsDBNull(drw.Item("htm_WezwanieTyp")) Then
      ' poprzedni wzorzec domyślny 
    Else
      mc.Init(CType(drw.Item("htm_WezwanieTyp"), Integer))
      SzukajPominKlientow = mc.WszystkieEmaileFirmy
    End If

    SzukajIPrzenies = konfMailing.VBool2

    ' Values of -1000 and below mean no extra email field is configured. Otherwise that field's
    ' SQL column name is passed to the contractor list and the field becomes the first email
    ' source.
    If konfMailing.VInt2 > -1000 Then
      PoleSQL = PodajNazwePola(konfMailing.VInt2).PoleSQL
      SzukajPole = True
    Else
      PoleSQL = ""
      SzukajPole = False
    End If

    ListaKh = fm_KhList.GTKhListInit(Me, Myconn.SqlConn, fm_KhList.RodzajKontrahentowEnum.OdbirocyDostawcy, False, True, True, True, False, True, True,
     "", Nothing, PoleSQL, SzukajIPrzenies, SzukajPominKlientow, WzorzecHtmlId, 2)

    ' pomimo istnienia np dodatkowego maila w polu usuniemy KLIENTÓW GDZIE NIE MA WYSYŁKI ANI NA EMAIL NA FORMCIE ANI NA JEGO POLU
    ListaKh = ListaKh.FindAll(Function(p As fm_KhList.StrKhResult) p.khEmailGlowny.Length > 0 Or p.khEmailPole.Length > 0 Or p.khEmailReszta.Length > 0)

    ' Read after the contractor list call, this flag decides whether a contractor whose combined
    ' address already appears in DTDok is left out.
    PominSamEmail = fm_KhList.PominKontrahentowTenSamEmail

    ' wczytaj kolejno ListaKh

    Me.Cursor = Cursors.WaitCursor
    PgInfoMain.PgStart(True, True, Me, "Dodaję kontrahentów")
    Application.DoEvents()
    ' The counter starts at 1 so the last contractor reports 100 percent: the 3rd of 8 gives 37.5,
    ' which CInt rounds to 38. An empty list never enters the loop, so the division never runs
    ' with a zero count.
    LicznikWszystkie = 1
    LicznikLicznikWszystkie = ListaKh.Count
    For Each sr As fm_KhList.StrKhResult In ListaKh
      IdKh = sr.KhId
      DodanoJuz = False
      ' Mailing rows store the contractor id in dok_id, so this compares the contractor with rows
      ' added earlier, whether by this call or a previous one.
      For Each dr In DTDok.Rows
        If dr.Item("dok_id") = IdKh Then
          DodanoJuz = True
          Exit For
        End If
      Next
      If Not DodanoJuz Then
        maillist.Clear()
        ' Sources are combined in this order. First comes the extra field, when configured. Then
        ' the main address, when no field is configured, or when transfer is on and either the
        ' field gave nothing or whole-company gathering is on. Last come the remaining company
        ' addresses, only with whole-company gathering. With a field configured and transfer off,
        ' only the field's addresses are used.
        If SzukajPole Then
          If Not String.IsNullOrEmpty(sr.khEmailPole.Trim) Then
            ListaDodajEmail(maillist, sr.khEmailPole.Trim)
          End If
        End If
        If (SzukajIPrzenies Or Not SzukajPole) AndAlso Not String.IsNullOrEmpty(sr.khEmailGlowny) AndAlso (maillist.Count = 0 Or SzukajPominKlientow) Then
          ListaDodajEmail(maillist, sr.khEmailGlowny)
        End If
        If SzukajPominKlientow AndAlso Not String.IsNullOrEmpty(sr.khEmailReszta) Then
          ListaDodajEmail(maillist, sr.khEmailReszta)
        End If
        Mail = ""
        For Each em As String In maillist
          Mail &= If(String.IsNullOrEmpty(Mail), "", ";") & em
        Next

        Mail = Mail.Trim
        ' ponownie sprawdzić czy nie dodano maila klienta w innym wierszu
        If Not String.IsNullOrEmpty(Mail) Then
          Dodaj = True
          ' The whole joined string is compared case-sensitively, so "a@x;b@x" and "b@x;a@x" count
          ' as different recipients.
          If PominSamEmail Then
            For Each r As DataRow In DTDok.Rows
              If String.Compare(CStr(r.Item("Email")), Mail) = 0 Then
                Dodaj = False
                Exit For
              End If
            Next
          End If
          If Dodaj Then
            dr = DTDok.NewRow
            ' A mailing row has no document behind it, so the contractor id fills dok_id,
            ' PlatnikId and nzf_IdDokumentAuto and the city goes into Dokum. The amounts are zero,
            ' all dates are today and the currency is PLN.
            dr.Item("dok_id") = IdKh
            dr.Item("PlatnikId") = IdKh

            dr.Item("nzf_IdDokumentAuto") = IdKh

            dr.Item("Dokum") = sr.khMiasto
            dr.Item("Symbol") = sr.khSymbol
            dr.Item("Nazwa") = sr.khNazwa
            dr.Item("NIP") = sr.khNIP
            dr.Item("Email") = Mail
            dr.Item("Ilosc") = sr.khIloscWys
            dr.Item("DokumZK") = ""
            dr.Item("eml_OpisJest") = False
            dr.Item("eml_Opis") = ""

            dr.Item("MaxKredyt") = 0

            dr.Item("Data") = Date.Today
            dr.Item("DataOstWys") = Date.Today
            dr.Item("nr") = 1
            dr.Item("WartN") = 0
            dr.Item("WartB") = 0
            dr.Item("PozostaloPLN") = 0
            dr.Item("NalPierwPLN") = 0
            dr.Item("Waluta") = "PLN"
            dr.Item("Termin") = Date.Today
            dr.Item("eml_WzorzecId") = WzorzecHtmlId
            dr.Item("eml_WzorzecNazwa") = EmailHtml
            DTDok.Rows.Add(dr)
          End If
        End If
      End If
      PgInfoMain.ProgressPercent(CInt(LicznikWszystkie / LicznikLicznikWszystkie * 100))
      LicznikWszystkie += 1
    Next
    PgInfoMain.PgStop()

    Me.Cursor = Cursors.Default
    Application.DoEvents()
  End Sub

  Private Sub ListaDodajEmail(ByRef ListaMail As List(Of String), ByVal email As String)
    ' Commas are treated as separators just like semicolons. Pieces without "@" are dropped, and
    ' the rest are trimmed and added only once, so "a@x, b@x;a@x;foo" gives a@x and b@x.
    Dim ls() As String = email.Replace(",", ";").Split(";"c)
    For Each tmpl As String In ls
      If tmpl.Contains("@") AndAlso Not CzyZawartyEmail(ListaMail, tmpl) Then
        ListaMail.Add(tmpl.Trim)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Matching is exact and case-sensitive after trimming the candidate, so "A@x" and "a@x" are both
  ''' kept.
  ''' </summary>
  Private Function CzyZawartyEmail(ListaMail As List(Of String), Email As String) As Boolean
    Dim rv As Boolean = False
    For Each emt As String In ListaMail
      If String.Equals(emt, Email.Trim) Then
        rv = True
        Exit For
      End If
    Next
    Return rv
  End Function

  Private Sub bt_usun_dok_Click(sender As Object, e As EventArgs) Handles bt_usun_dok.Click
    Dim IdDok As Integer
    ' Each selected grid row removes the first DTDok row with the same dok_id. The inner loop
    ' exits right after Remove, so the changed Rows collection is not enumerated further.
    For Each dgvr As DataGridViewRow In dgv_dok.SelectedRows
      If dgvr.Selected Then
        IdDok = CInt(dgvr.Cells("dok_id").Value)
        For Each dr As DataRow In DTDok.Rows
          If dr.Item("dok_id") = IdDok Then
            DTDok.Rows.Remove(dr)
            Exit For
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Switches the main panels, log links and menus on or off together; the refresh and the message
  ''' pump repaint the new state at once.
  ''' </summary>
  Private Sub TrwaInnaOperacja(PrzyciskiWlaczone As Boolean)
    pnl_WysylkaTop.Enabled = PrzyciskiWlaczone
    Panel_DokuData.Enabled = PrzyciskiWlaczone
    PanelLog_Grid.Enabled = PrzyciskiWlaczone
    PanelLog_F8.Enabled = PrzyciskiWlaczone

    lk_Okres.Enabled = PrzyciskiWlaczone
    lk_odswiez.Enabled = PrzyciskiWlaczone
    lk_LogStatus.Enabled = PrzyciskiWlaczone
    lk_LogRodzajWysylki.Enabled = PrzyciskiWlaczone
    PomocToolStripMenuItem.Enabled = PrzyciskiWlaczone
    ProgramToolStripMenuItem.Enabled = PrzyciskiWlaczone
    Me.Refresh()
    Application.DoEvents()
  End Sub

  Private Sub bt_dodaj_dok_automat_Click(sender As Object, e As EventArgs) Handles bt_dodaj_dok_automat.Click
    ' Pobieramy faktury, należności lub ostatnie wezwania automatem

    Dim RodzajWiadomosci As IdWiadomosciEnum = IdWiadomosciEnum.InfoFS
    If rb_Mailing.Checked Then RodzajWiadomosci = IdWiadomosciEnum.Mailing
    If rb_fs_kfs.Checked Then RodzajWiadomosci = IdWiadomosciEnum.InfoFS
    If rb_nal.Checked Then RodzajWiadomosci = IdWiadomosciEnum.InfoNal
    If rb_wez.Checked Then RodzajWiadomosci = IdWiadomosciEnum.WezwanieEmail
    If rb_KSeF.Checked Then RodzajWiadomosci = IdWiadomosciEnum.KSeF

    ' sprawdzam czy trwa wysylka (dla danego rodzaju) 
    If SprawdzCzyTrwaWysylka(pSynchAutomat, RodzajWiadomosci) Then
      Exit Sub
    End If

    ' The status text is saved here and restored in Finally, so both it and the cursor come back
    ' even when a loader throws.
    Dim wartstatus As String = lb_Status.Text
    lb_Status.Text = "Dodawanie dokumentów"
    Me.Cursor = Cursors.WaitCursor

    Try
      SS1.Refresh()
      Application.DoEvents()

      Poprzedni_Rb_Co = -1
      ' Mailing has no branch here, so nothing is added automatically for that kind.
      Select Case RodzajWiadomosci
        Case IdWiadomosciEnum.InfoFS
          DodajFakturyAutomatem(dt_auto_dok.Value)
        Case IdWiadomosciEnum.InfoNal
          ' With the day option on, the chosen date is used and a combo id of 1 sets the overdue
          ' flag. Otherwise a far-future date is passed with the flag set.
          If ch_auto_nal_dzien.Checked Then
            DodajNaleznosciAutomatem(dt_auto_dok.Value, CmbM_auto_nal_dzien.WybraneId = 1)
          Else
            DodajNaleznosciAutomatem(New Date(2199, 12, 31), True)
          End If
        Case IdWiadomosciEnum.WezwanieEmail
          DodajWezwaniaAutomatem(dt_auto_dok.Value, CmbMFS_Wys.WybraneId)
        Case IdWiadomosciEnum.KSeF
          DodajKSeFAutomatem(dt_auto_dok.Value)
      End Select

    Finally
      lb_Status.Text = wartstatus
      SS1.Refresh()
      Me.Cursor = Cursors.Default
    End Try
    Application.DoEvents()
    TipShowUni(bt_dodaj_dok_automat, ToolTip1, "Gotowe", True, 1.5D)
  End Sub

  Private Function DodajNaleznosciAutomatem(dt As Date, Przeterminowane As Boolean) As Boolean

    ' The query's rows are loaded into DTDok through sql_Select; on success a receivables template
    ' is assigned to the loaded rows.
    Dim Sql As String = DodajNaleznosciAutomatSQL(dt, Przeterminowane).ZapytanieSQL
    Dim wynik As Boolean = sql_Select(Myconn.SqlConn, True, DTDok, Sql, Nothing, Nothing, 1500, Nothing)
    If wynik Then
      UstalWzorzecEmailWysylkiHTML(IdWiadomosciEnum.InfoNal)
    Else
      ' In automatic mode no message box is shown, but the failure is always written to the log.
      ' Dates after the cutoff, such as the far-future one, are left out of the text.
      If Not pSynchAutomat Then
        blad("Błąd odczytu należności do dodania do wysyłki" & (If(dt < New Date(2099, 12, 31), " na dzień: " & dt2str(dt, Daty2StrEnum.Dt2StrPolska), "")), Nothing, Nothing, Nothing)
      End If
      LogFL.ZapiszLog("Błąd odczytu należności do dodania do wysyłki" & (If(dt < New Date(2099, 12, 31), " na dzień: " & dt2str(dt, Daty2StrEnum.Dt2StrPolska), "")), True)
    End If

    ' The grid is rebuilt only in interactive mode.
    If Not pSynchAutomat Then UstawDGV(False, False)
    Return wynik
  End Function

End Class
