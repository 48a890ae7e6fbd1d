' Fills the mail-dispatch settings form from the configuration Form1 already holds (konf, konfFS,
' konfNal, konfMailing, konfKsef) and from Form1's lookup tables, after deleting advanced template
' rules that no longer match. Each ComboBoxData wrapper is created first, then filled from a Form1
' table or from the Form1.DTWzorceWydr rows, and only then given its stored id, so this order
' matters. A stored id below zero leaves its check box cleared and its combo unselected, and
' numeric settings outside their range fall back to fixed defaults. The Garlara variant narrows
' the document list and hides tb_Nal, tb_Wez and tb_Mailing, overriding values loaded earlier.
Imports System.Data.SqlClient
Imports ObviRio.Wspolne_RALSAZA
Imports System.Security.Authentication
Imports KomponentTextBoxZDodawaniemTagow
Imports System.Text.Json
Imports System.Net.Http
Imports System.ComponentModel.Design

Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    Private Sub fm_konfiguracja_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' KonfInit stays False while the controls are filled and is set to True only as the last
        ' step of this handler, so anything that checks it can tell loading apart from user edits.
        ' The DELETE below drops a rule in two cases. The first is a rule with wze_TypW > 0 whose
        ' wze_IdWZ is neither a wy_Wzorzec row nor one of the reserved ids -1, 2000000, 2000001 or
        ' 2000002. The second is a rule with a wze_htmId (other than -1) that no longer exists in
        ' ralsaza_EmailHTMLNal. Rules with wze_TypW <= 0 are never removed for their template id.
        ' A NULL wze_htmId counts as -1 and is kept.
        KonfInit = False

        'usuniecie niepoprawnych rozszerzonych konfiguracji wydrukow

        sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_EmailFSWzr WHERE (wze_TypW>0 AND wze_IdWZ NOT IN (SELECT wzw_ID FROM dbo.wy_Wzorzec UNION SELECT -1 as wzw_id UNION SELECT 2000000 as wzw_id UNION SELECT 2000001 as wzw_Id UNION SELECT 2000002 as wzw_Id)) OR (ISNULL (wze_htmId,-1)<>-1 AND wze_htmId NOT IN (SELECT htm_Id FROM ralsaza_EmailHTMLNal))", "Błąd czyszczenia zaawansowanych regół doboru wzorców wydruku/wysyłki", Nothing, Nothing, 1500)

        'inicjalizacja opcji Faktury sprzedaży
        '----------------------------------------------------
        DicFS = New ComboBoxData(Me.cmb_FS_wz_FS)
        ' The template wrappers made here stay empty until the DTWzorceWydr loop further down adds
        ' rows of the matching wzw_Typ. Their stored ids are applied only after that loop, so
        ' SetSelectedID runs on a filled list.
        DicKFS = New ComboBoxData(Me.cmb_FS_wz_KFS)
        DicFSzal = New ComboBoxData(Me.cmb_FS_wz_FSzal)
        DicFSZalN = New ComboBoxData(Me.cmb_FS_wz_FS_zalN)
        DicPAi = New ComboBoxData(Me.cmb_FS_wz_PAI)
        DicWZ = New ComboBoxData(Me.cmb_FS_wz_WZ)
        DicWZV = New ComboBoxData(Me.cmb_FS_wz_WZV)
        DicKmp = New ComboBoxData(Me.cmb_FS_wz_Komp)
        ' The flag and category wrappers are filled from Form1.DTFlagiFS or Form1.DtKategorie just
        ' before each of their selections is set.
        DicFSFlaga = New ComboBoxData(Me.cmb_FS_Flaga)
        DicFSKatWys = New ComboBoxData(Me.cmb_FS_Kat_Wyslij)
        DicFSFlagaWys = New ComboBoxData(Me.cmb_FS_Flaga_Wyslij)
        ' The two KSeF wrappers are filled and selected only at the end of the handler.
        DicKsefFlagaWys = New ComboBoxData(Me.cmb_KSEF_Flaga_Wyslij)
        DicKsefKatWys = New ComboBoxData(Me.cmb_KSEF_Kat_Wyslij)
        '-----------
        DicFsPwEmail = New ComboBoxData(Me.cmb_FS_PoleWlasne_Email)
        ' The code of this handler never adds items to these four own-field e-mail wrappers
        ' itself.
        DicNalPwEmail = New ComboBoxData(Me.cmb_Nal_PoleWlasne_Email)
        DicWezPwEmail = New ComboBoxData(Me.cmb_Wez_PoleWlasne_Email)
        DicMailPwEmail = New ComboBoxData(Me.cmb_Mail_PoleWlasne_Email)

        ' dodatkowe filtrowanie faktur po blokadzie cech
        DicFSKhCecha = New ComboBoxData(Me.cmb_FS_Cecha_Wysji_FS)
        DicNalKhCecha = New ComboBoxData(Me.cmb_Nal_Cecha_Wysji_Nal)
        DicWezKhCecha = New ComboBoxData(Me.cmb_Wez_Cecha_Wysji_Wez)
        'filtrowanie wyciagow bankowych z wezwan
        DicWezRachBank = New ComboBoxData(Me.cmb_Wez_RachBank)
        ' dodatkowe filtrowanie faktur po blokadzie flag
        DicWezFlagaWys = New ComboBoxData(Me.cmb_Wez_Wyslij_Flaga)
        ' Together with DicWezFlagaWys these use Form1.DTFlagiRoz. Their stored ids are
        ' konfMailing.VInt6, VInt7 and VInt8.
        DicWezFlagaPon1 = New ComboBoxData(Me.cmb_Wez_FlagaPon1)
        DicWezFlagaPon2 = New ComboBoxData(Me.cmb_Wez_FlagaPon2)
        DicWezFlagaPon3 = New ComboBoxData(Me.cmb_Wez_FlagaPon3)
        'filtrowanie faktur po przynaleznosci do personelu
        DicPersonel = New ComboBoxData(Me.cmb_Personel)

        'inicjalizacja opcji pola wlasnego
        DicKhPwBrakZgody = New ComboBoxData(Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody)

        LoadTags()
        LoadTagMnu(MnuTag, LMnuTagPoz)

        '--------------------------NALEZNOSCI-----------------------
        If CmbMNalCecha.Init(lk_Nal_Cecha_Wysji_Nal_Tekst, False, "(dowolny)", False, "(brak)", False) Then
            ' Only option ids 1 and 2 exist, so any other stored value, e.g. 0 or 3, is rewritten
            ' to 1 in Form1.konfNal itself before selecting. VInt9 is also normalized here, and
            ' the Wezwania combo below selects VInt9, so that value is only normalized when this
            ' Init succeeds.
            If Form1.konfNal.VInt8 <> 1 And Form1.konfNal.VInt8 <> 2 Then Form1.konfNal.VInt8 = 1
            If Form1.konfNal.VInt9 <> 1 And Form1.konfNal.VInt9 <> 2 Then Form1.konfNal.VInt9 = 1
            CmbMNalCecha.Dodaj("Wysyłaj informację TYLKO do kontrahentów z Cechą", 1, False, Nothing, "")
            CmbMNalCecha.Dodaj("NIE WYSYŁAJ informacji do kontrahentów z Cechą", 2, False, Nothing, "")
            CmbMNalCecha.WybierzOpcjeID(Form1.konfNal.VInt8)
        End If
        '--------------------------WEZWANIA-----------------------
        If CmbMWezCecha.Init(lk_Wez_Cecha_Wysji_Wez_Tekst, False, "(dowolny)", False, "(brak)", False) Then
            ' Uses the same two option ids 1 and 2 as the Naleznosci combo above.
            CmbMWezCecha.Dodaj("Wysyłaj wezwania tylko do kontrahentów z Cechą", 1, False, Nothing, "")
            CmbMWezCecha.Dodaj("NIE WYSYŁAJ wezwaniń do kontrahentów z Cechą", 2, False, Nothing, "")
            CmbMWezCecha.WybierzOpcjeID(Form1.konfNal.VInt9)
        End If

        'konfiguracja wzorcow
        UstawDGVWzorec(Me.dgv_dok_FS, DTFSWzorzecEmail, Form1.IdWiadomosciEnum.InfoFS)
        UstawDGVWzorec(Me.dgv_dok_Nal, DTNalWzorzecEmail, Form1.IdWiadomosciEnum.InfoNal)
        UstawDGVWzorec(Me.dgv_dok_Wez, DTWezWzorzecEmail, Form1.IdWiadomosciEnum.WezwanieEmail)
        UstawDGVWzorec(Me.dgv_dok_Mail, DTMailWzorzecEmail, Form1.IdWiadomosciEnum.Mailing)

        'Inicjalizacja ZIP
        Dim LstZIP() As String = {"Zapisz kopię wysłanej wiadomości i załączników (katalog miesięczny):",
                                  "Zapisz kopię wysłanej wiadomości i załączników (katalog dzienny):",
                                  "Zapisz kopię wysłanej wiadomości i załączników (ZIP miesięczny):",
                                  "Zapisz kopię wysłanej wiadomości i załączników (ZIP dzienny):"}
        ' All four tabs offer the same four save modes from LstZIP, numbered from 1. The stored
        ' mode per tab is konf.VMoney1 to VMoney4 passed through CInt, which rounds half to even,
        ' so 2.5 becomes 2.
        If CmbZipFS.Init(lk_FS_zapisz_html_pdf, False, "(dowolny)", False, "(brak)", False) Then CmbZipFS.Dodaj(LstZIP, 1, CInt(Form1.konf.VMoney1))
        If CmbZipNal.Init(lk_Nal_zapisz_html_pdf, False, "(dowolny)", False, "(brak)", False) Then CmbZipNal.Dodaj(LstZIP, 1, CInt(Form1.konf.VMoney2))
        If CmbZipWez.Init(lk_Wez_zapisz_html_pdf, False, "(dowolny)", False, "(brak)", False) Then CmbZipWez.Dodaj(LstZIP, 1, CInt(Form1.konf.VMoney3))
        If CmbZipMail.Init(lk_Mail_zapisz_html_pdf, False, "(dowolny)", False, "(brak)", False) Then CmbZipMail.Dodaj(LstZIP, 1, CInt(Form1.konf.VMoney4))

        ' A stored quality of 5 to 12 is shown as is. Any other value, e.g. 0 or 20, puts 8 in the
        ' spinner and disables it.
        If Form1.konf.VMoney5 > 4 AndAlso Form1.konf.VMoney5 <= 12 Then
            ch_Ogolne_Crystal_JakoscPDF.Checked = True
            num_Ogolne_Crystal_JakoscPDF.Value = Form1.konf.VMoney5
        Else
            ch_Ogolne_Crystal_JakoscPDF.Checked = False
            num_Ogolne_Crystal_JakoscPDF.Value = 8
            num_Ogolne_Crystal_JakoscPDF.Enabled = False
        End If

        ' Taken as stored, with no trimming or validation.
        tx_email_alert.Text = Form1.konf.VStr1

        ' Retry counts from 0 to 50 are kept. Anything else, such as -1 or 60, shows 5.
        If Form1.konf.VInt4 >= 0 AndAlso Form1.konf.VInt4 <= 50 Then
            num_ilosc_powtorzen.Value = Form1.konf.VInt4
        Else
            num_ilosc_powtorzen.Value = 5
        End If
        ch_Ogolne_Blady_Wysylki.Checked = Form1.konf.VBool2

        ' Values 2 to 5 check the box and load that count. A stored 0, 1 or 6 leaves the box
        ' cleared and the spinner disabled, keeping whatever value the spinner already had.
        If Form1.konf.VInt9 > 1 AndAlso Form1.konf.VInt9 < 6 Then
            ch_MaileAsynchroniczne.Checked = True
            num_MaileAsynchroniczne.Value = Form1.konf.VInt9
            num_MaileAsynchroniczne.Enabled = True
        Else
            ch_MaileAsynchroniczne.Checked = False
            num_MaileAsynchroniczne.Enabled = False
        End If

        ch_FS_PotwierdzeniePrzeczytania.Checked = Form1.konfFS.VBool4
        ch_FS_ZgodaEfaktura.Checked = Form1.konfFS.VBool6

        ' All three recipient boxes read konfFS (VBool7 to VBool9), including the ones on the Nal
        ' and Wez tabs.
        ch_FS_OdbiorcaFS.Checked = Form1.konfFS.VBool7
        ch_Nal_OdbiorcaFS.Checked = Form1.konfFS.VBool8
        ch_Wez_OdbiorcaFS.Checked = Form1.konfFS.VBool9

        ch_FS_NieLaczDokumentow.Checked = Form1.konfFS.VBool10

        ' The read-receipt and priority options for Nal and Wez are kept in konfNal VBool8 to
        ' VBool10.
        ch_Nal_PotwierdzeniePrzeczytania.Checked = Form1.konfNal.VBool8
        ch_Wez_PotwierdzeniePrzeczytania.Checked = Form1.konfNal.VBool9
        ch_Wez_WysokiPriorytet.Checked = Form1.konfNal.VBool10

        ch_Ogolne_Crystal_JakoscPDF.Checked = Form1.konf.VBool4

        ch_Nal_DolaczDokum.Checked = Form1.konf.VBool6
        ch_Wez_DolaczDokum.Checked = Form1.konf.VBool7

        ch_Nal_TylkoFlagaKategoria.Checked = Form1.konf.VBool8

        ' These options are read from konfMailing even though the boxes sit on the Nal and FS
        ' tabs.
        ch_Nal_NieWysylajKFS.Checked = Form1.konfMailing.VBool1

        ch_kghm_PDF.Checked = Form1.konfMailing.VBool3
        ch_kghm_PozZam.Checked = Form1.konfMailing.VBool6
        ch_FS_NrFakturyPlik.Checked = Form1.konfMailing.VBool7
        ' Both the version and the flag must hold. With GTWersja 7000 the box is cleared and,
        ' below, disabled whatever VBool4 says. With 7100 or more it shows VBool4 and stays
        ' enabled.
        ch_FS_KSEF.Checked = (Form1.Myconn.GTWersja >= 7100) AndAlso Form1.konfMailing.VBool4
        If Form1.Myconn.GTWersja < 7100 Then
            'Jeżeli nie mamy starej wersji poziomu emailowania to nie ma sensu wyświetlać tego checkboxa - ustawienie uzupełniane jest automatycznie przez GT
            ch_FS_KSEF.Enabled = False
        Else
            ch_FS_KSEF.Enabled = True
        End If

        'wyslij tylko do kontrahentow z cechami
        DicFSKhCecha.Add(Form1.DtKhCecha, "ckh_id", "ckh_nazwa", "")
        ' The three cecha combos share Form1.DtKhCecha, with ckh_id as key and ckh_nazwa as text.
        ' Their selections are set further down from konfFS.VInt5, konfNal.VInt5 and
        ' konfNal.VInt1.
        DicNalKhCecha.Add(Form1.DtKhCecha, "ckh_id", "ckh_nazwa", "")
        DicWezKhCecha.Add(Form1.DtKhCecha, "ckh_id", "ckh_nazwa", "")

        ' The key column passed here is what SetSelectedID later matches: rb_id against
        ' konfNal.VInt7 and uz_id against konf.VInt5.
        DicWezRachBank.Add(Form1.DTRachBank, "rb_id", "rb_Nazwa", "")
        DicPersonel.Add(Form1.DTPersonel, "uz_id", "uz_Login", "")

        'Informować użytkowników o zgodzie na e-mail        
        ch_Ogolne_CRM_Zgoda_Email.Checked = Form1.konf.VBool1

        ReloadPolaWlasneKonfig()

        ' This query is used later by OpcDok, with Symb as the key column. Only FS (id 2) is
        ' offered in the Garlara variant; the other document types are added only for the
        ' standard variant.
        Dim Sql As String = "SELECT 2 as ID,'FS - Faktura sprzedaży' as Nazwa,'FS' as Symb "
        ' The query always holds the FS row. Without Garlara it grows through UNION to eight rows
        ' with ids 2, 3, 4, 6, 7, 8, 9 and 10.
        If Not Form1.IsGarlara Then
            Sql += "UNION SELECT 3 as ID,'FSzal - Faktura sprzedaży' as Nazwa,'FSzal' as Symb "
            Sql += "UNION SELECT 4 as ID,'FSzalN - Faktura sprzedaży' as Nazwa,'FSzalN' as Symb "
            Sql += "UNION SELECT 6 as ID,'KFS - Korekta Faktury sprzedaży' as Nazwa,'KFS' as Symb "
            Sql += "UNION SELECT 7 as ID,'PAi - Paragon imienny' as Nazwa,'PAi' as Symb "
            Sql += "UNION SELECT 8 as ID,'WZ - Wydanie zewnętrzne' as Nazwa,'WZ' as Symb "
            Sql += "UNION SELECT 9 as ID,'WZv - Wydanie zewnętrzne z VAT' as Nazwa,'WZv' as Symb "
            Sql += "UNION SELECT 10 as ID,'KM - Kompensata' as Nazwa,'KM' as Symb "
        End If
        ' The three warehouse lists run the same sl_Magazyn query. A failed Init shows an error
        ' and calls Me.Close, which returns, so the rest of this handler still runs.
        If Not OpcMagFS.Init(lk_FS_magazyny, "Wybierz Magazyny", Form1.Myconn.SqlConn, "SELECT mag_id As ID, mag_symbol +' - '+mag_nazwa as Nazwa FROM dbo.sl_Magazyn", True, True, "dowolny", False, ToolTip1, Nothing, False) Then
            blad("Bład inicjalizacji słownika magazynów", Nothing, Nothing, Nothing)
            Me.Close()
        Else
            ' The FS selection comes from konfFS.VStrL8. The Nal and Wez lists both read konfNal,
            ' from VStrL8 and VStrL9.
            OpcMagFS.ZaznaczID(Form1.konfFS.VStrL8)
        End If

        If Not OpcMagNal.Init(lk_Nal_magazyny, "Wybierz Magazyny", Form1.Myconn.SqlConn, "SELECT mag_id As ID, mag_symbol +' - '+mag_nazwa as Nazwa FROM dbo.sl_Magazyn", True, True, "dowolny", True, ToolTip1, Nothing, False) Then
            blad("Bład inicjalizacji słownika magazynów", Nothing, Nothing, Nothing)
            Me.Close()
        Else
            OpcMagNal.ZaznaczID(Form1.konfNal.VStrL8)
        End If

        If Not OpcMagWez.Init(lk_Wez_Magazyny, "Wybierz Magazyny", Form1.Myconn.SqlConn, "SELECT mag_id As ID, mag_symbol +' - '+mag_nazwa as Nazwa FROM dbo.sl_Magazyn", True, True, "dowolny", True, ToolTip1, Nothing, False) Then
            blad("Bład inicjalizacji słownika magazynów", Nothing, Nothing, Nothing)
            Me.Close()
        Else
            OpcMagWez.ZaznaczID(Form1.konfNal.VStrL9)
        End If

        'godziny wysyłki
        dt_FS.Value = Form1.PodajDateFSStart()
        ' Each start time comes from its own Form1 helper, not from a configuration field read
        ' here.
        dt_wez.Value = Form1.PodajDateWezStart()
        dt_KSEF.Value = Form1.PodajDateKSeFStart()
        dt_MailKhStart.Value = Form1.PodajDateMailingStart()

        ' A blank or whitespace-only copy address leaves the option off. Otherwise the address is
        ' shown with leading and trailing spaces removed.
        If String.IsNullOrEmpty(Form1.konfFS.VStr2.Trim()) Then
            ch_FS_Kopia_email.Checked = False
            tx_FS_Kopia_email.Text = ""
        Else
            ch_FS_Kopia_email.Checked = True
            tx_FS_Kopia_email.Text = Form1.konfFS.VStr2.Trim()
        End If

        ' A failed Init closes the form in the same way as the warehouse lists, and the handler
        ' keeps running.
        If Not OpcDok.Init(lk_FS_WybierzDokumenty, "Wybierz dokumenty", Form1.Myconn.SqlConn, Sql, False, False, "", False, ToolTip1, "Symb", False) Then
            blad("Bład inicjalizacji słownika dokumentów", Nothing, Nothing, Nothing)
            Me.Close()
        Else
            OpcDok.ZaznaczID(Form1.konfFS.VStr5)
        End If

        ' VStr6 is not trimmed here, so a whitespace-only value still checks the box. There is no
        ' else branch, so an empty value leaves the designer state.
        If Not String.IsNullOrEmpty(Form1.konfFS.VStr6) Then
            ch_FS_PominDomeny.Checked = True
            tx_FS_PominDomeny.Text = Form1.konfFS.VStr6
        End If

        'szablony okreslajace ktore faktury trafia na listy wysylkowe
        DicFSFlaga.Add(Form1.DTFlagiFS, "flg_Id", "flg_Text", "")
        ' A negative flag id means no filter. Zero or above checks the box and selects that id,
        ' and only then is the comment option loaded from VBool3; otherwise the comment option is
        ' forced off.
        If Form1.konfFS.VInt7 < 0 Then
            ch_FS_Flaga.Checked = False
            DicFSFlaga.Unselected()
            ch_FS_FlagaKomentarz.Checked = False
        Else
            ch_FS_Flaga.Checked = True
            DicFSFlaga.SetSelectedID(Form1.konfFS.VInt7)
            ch_FS_FlagaKomentarz.Checked = Form1.konfFS.VBool3
        End If
        DicFSFlagaWys.Add(Form1.DTFlagiFS, "flg_Id", "flg_Text", "")
        ' The send flag and send category follow the same rule: below zero is off, zero and above
        ' is a selected id.
        If Form1.konfFS.VInt8 < 0 Then
            ch_FS_Flaga_Wyslij.Checked = False
            DicFSFlagaWys.Unselected()
        Else
            ch_FS_Flaga_Wyslij.Checked = True
            DicFSFlagaWys.SetSelectedID(Form1.konfFS.VInt8)
        End If
        DicFSKatWys.Add(Form1.DtKategorie, "kat_Id", "kat_Nazwa", "")
        If Form1.konfFS.VInt9 < 0 Then
            ch_FS_Kat_Wyslij.Checked = False
            DicFSKatWys.Unselected()
        Else
            ch_FS_Kat_Wyslij.Checked = True
            DicFSKatWys.SetSelectedID(Form1.konfFS.VInt9)
        End If

        If Form1.konfFS.VInt5 < 0 Then
            ch_FS_Cecha_Wysji_FS.Checked = False
            DicFSKhCecha.Unselected()
        Else
            ch_FS_Cecha_Wysji_FS.Checked = True
            DicFSKhCecha.SetSelectedID(Form1.konfFS.VInt5)
        End If

        ' An empty save path disables both the text box and its browse button. A non-empty path is
        ' shown trimmed, and their Enabled state is left as it is.
        If String.IsNullOrEmpty(Form1.konfFS.VStr3.Trim()) Then
            ch_FS_zapisz_html_pdf.Checked = False
            tx_FS_zapisz_html_pdf.Text = ""
            tx_FS_zapisz_html_pdf.Enabled = False
            bt_FS_zapisz_html_pdf.Enabled = False
        Else
            ch_FS_zapisz_html_pdf.Checked = True
            tx_FS_zapisz_html_pdf.Text = Form1.konfFS.VStr3.Trim()
        End If

        'ponawianie wysyłki z bledem
        ch_FS_powtorzwysylke_blad.Checked = Form1.konfFS.VBool2


        'inicjalizacja FS z poziomu GARLARA - 0 - tylko wzorce mailingu
        Dim nazwaFull As String
        Dim tmpid As String
        ' Each template row goes to the wrapper for its wzw_Typ: 101 to DicFS, 104 to DicPAi, 107
        ' to DicKFS, 117 to DicFSzal, 118 to DicFSZalN, 121 to DicWZ, 122 to DicWZV and 143 to
        ' DicKmp. Rows of any other type are skipped.
        For Each Rw As DataRow In Form1.DTWzorceWydr.Rows
            tmpid = CStr(Rw("wzw_id"))
            ' A default template gets a leading "* ", so a row named Wzor A with wzw_Domyslny true
            ' is listed as "* Wzor A".
            nazwaFull = CStr(If(CBool(Rw("wzw_Domyslny")), "* ", "") + Rw("wzw_Nazwa"))

            Select Case Rw("wzw_Typ")
                Case 101 : DicFS.Add(nazwaFull, CInt(tmpid))

                Case 104 : DicPAi.Add(nazwaFull, CInt(tmpid))

                Case 107 : DicKFS.Add(nazwaFull, CInt(tmpid))

                Case 117 : DicFSzal.Add(nazwaFull, CInt(tmpid))

                Case 118 : DicFSZalN.Add(nazwaFull, CInt(tmpid))

                Case 121 : DicWZ.Add(nazwaFull, CInt(tmpid))

                Case 122 : DicWZV.Add(nazwaFull, CInt(tmpid))

                Case 143 : DicKmp.Add(nazwaFull, CInt(tmpid))

            End Select

        Next

        ' 0: nie wysylaj wogole
        If Form1.konfFS.VInt1 < 0 Then ' otwarcie formularza = -2  - nielegalne
            ' A stored -1 or -2 clears the box and leaves DicFS unselected. A stored 0 or more
            ' selects that template id, and the template selections below follow the same rule.
            ch_FS_wz_FS.Checked = False
            DicFS.Unselected()
        Else
            ch_FS_wz_FS.Checked = True
            DicFS.SetSelectedID(Form1.konfFS.VInt1)
        End If


        If Form1.konfFS.VInt2 < 0 Then ' otwarcie formularza = -2  - nielegalne
            ch_FS_wz_KFS.Checked = False
            DicKFS.Unselected()
        Else
            ch_FS_wz_KFS.Checked = True
            DicKFS.SetSelectedID(Form1.konfFS.VInt2)
        End If

        If Form1.konfFS.VInt3 < 0 Then
            ch_FS_wz_FSzal.Checked = False
            DicFSzal.Unselected()
        Else
            ch_FS_wz_FSzal.Checked = True
            DicFSzal.SetSelectedID(Form1.konfFS.VInt3)
        End If

        If Form1.konfFS.VInt4 < 0 Then
            ch_FS_wz_FS_zalN.Checked = False
            DicFSZalN.Unselected()
        Else
            ch_FS_wz_FS_zalN.Checked = True
            DicFSZalN.SetSelectedID(Form1.konfFS.VInt4)
        End If

        If Form1.konfFS.VInt10 < 0 Then
            ch_FS_wz_PAI.Checked = False
            DicPAi.Unselected()
        Else
            ch_FS_wz_PAI.Checked = True
            DicPAi.SetSelectedID(Form1.konfFS.VInt10)
        End If

        ' The WZ, WZv and KM template ids are stored in konfMailing (VInt3 to VInt5), not in
        ' konfFS like the other invoice templates.
        If Form1.konfMailing.VInt3 < 0 Then
            ch_FS_wz_WZ.Checked = False
            DicWZ.Unselected()
        Else
            ch_FS_wz_WZ.Checked = True
            DicWZ.SetSelectedID(Form1.konfMailing.VInt3)
        End If

        If Form1.konfMailing.VInt4 < 0 Then
            ch_FS_wz_WZV.Checked = False
            DicWZV.Unselected()
        Else
            ch_FS_wz_WZV.Checked = True
            DicWZV.SetSelectedID(Form1.konfMailing.VInt4)
        End If

        If Form1.konfMailing.VInt5 < 0 Then
            ch_FS_wz_Komp.Checked = False
            DicKmp.Unselected()
        Else
            ch_FS_wz_Komp.Checked = True
            DicKmp.SetSelectedID(Form1.konfMailing.VInt5)
        End If

        '------------------ NALEZNOSCI --------------------------------

        If String.IsNullOrEmpty(Form1.konfNal.VStr2.Trim()) Then
            ch_Nal_Kopia_email.Checked = False
            tx_Nal_Kopia_email.Text = ""
        Else
            ch_Nal_Kopia_email.Checked = True
            tx_Nal_Kopia_email.Text = Form1.konfNal.VStr2.Trim()
        End If


        ' The Nal cecha id lives in konfNal.VInt5. Its copy address and save path, from VStr2 and
        ' VStr3, use the same blank-means-off rule as the FS tab.
        If Form1.konfNal.VInt5 < 0 Then
            ch_Nal_Cecha_Wysji_Nal.Checked = False
            DicNalKhCecha.Unselected()
        Else
            ch_Nal_Cecha_Wysji_Nal.Checked = True
            DicNalKhCecha.SetSelectedID(Form1.konfNal.VInt5)
        End If


        If String.IsNullOrEmpty(Form1.konfNal.VStr3.Trim()) Then
            ch_Nal_zapisz_html_pdf.Checked = False
            tx_Nal_zapisz_html_pdf.Text = ""
            tx_Nal_zapisz_html_pdf.Enabled = False
            bt_Nal_zapisz_html_pdf.Enabled = False
        Else
            ch_Nal_zapisz_html_pdf.Checked = True
            tx_Nal_zapisz_html_pdf.Text = Form1.konfNal.VStr3.Trim()
        End If

        '--------------- WEZWANIA ------------------------------
        If String.IsNullOrEmpty(Form1.konfNal.VStr6.Trim()) Then
            ch_Wez_Kopia_email.Checked = False
            tx_Wez_Kopia_email.Text = ""
        Else
            ch_Wez_Kopia_email.Checked = True
            tx_Wez_Kopia_email.Text = Form1.konfNal.VStr6.Trim()
        End If

        ' For Wezwania the cecha id is konfNal.VInt1 and the bank account id is konfNal.VInt7. The
        ' personnel filter reads konf.VInt5.
        If Form1.konfNal.VInt1 < 0 Then ' otwarcie formularza = -2  - nielegalne
            ch_Wez_Cecha_Wysji_Wez.Checked = False
            DicWezKhCecha.Unselected()
        Else
            ch_Wez_Cecha_Wysji_Wez.Checked = True
            DicWezKhCecha.SetSelectedID(Form1.konfNal.VInt1)
        End If

        If Form1.konfNal.VInt7 < 0 Then
            ch_Wez_RachBank.Checked = False
            DicWezRachBank.Unselected()
        Else
            ch_Wez_RachBank.Checked = True
            DicWezRachBank.SetSelectedID(Form1.konfNal.VInt7)
        End If

        If Form1.konf.VInt5 < 0 Then
            ch_Personel.Checked = False
            DicPersonel.Unselected()
        Else
            ch_Personel.Checked = True
            DicPersonel.SetSelectedID(Form1.konf.VInt5)
        End If

        If String.IsNullOrEmpty(Form1.konfNal.VStr5.Trim()) Then
            ch_Wez_zapisz_html_pdf.Checked = False
            tx_Wez_zapisz_html_pdf.Text = ""
            tx_Wez_zapisz_html_pdf.Enabled = False
            bt_Wez_zapisz_html_pdf.Enabled = False
        Else
            ch_Wez_zapisz_html_pdf.Checked = True
            tx_Wez_zapisz_html_pdf.Text = Form1.konfNal.VStr5.Trim()
        End If


        ' The stored index is applied only if it fits the list. For example, 3 with three items is
        ' ignored and the designer selection stays.
        If (Form1.konfNal.VInt4 >= 0 AndAlso Form1.konfNal.VInt4 < Me.cmb_Wez_Dokumenty.Items.Count) Then Me.cmb_Wez_Dokumenty.SelectedIndex = Form1.konfNal.VInt4

        ch_Wez_powtorzwysylke_blad.Checked = Form1.konfNal.VBool3

        ch_Nal_Sciagalne.Checked = Form1.konfNal.VBool4
        ch_Wez_Sciagalne.Checked = Form1.konfNal.VBool5

        ch_Nal_ZapiszWindykacja.Checked = Form1.konfNal.VBool6
        ch_Wez_ZapiszWindykacja.Checked = Form1.konfNal.VBool7

        ' The four flag combos on this tab share Form1.DTFlagiRoz, and any stored id below zero
        ' leaves its box cleared.
        DicWezFlagaWys.Add(Form1.DTFlagiRoz, "flg_Id", "flg_Text", "")
        If Form1.konfNal.VInt10 < 0 Then
            ch_Wez_Wyslij_Flaga.Checked = False
            DicWezFlagaWys.Unselected()
        Else
            ch_Wez_Wyslij_Flaga.Checked = True
            DicWezFlagaWys.SetSelectedID(Form1.konfNal.VInt10)
        End If

        DicWezFlagaPon1.Add(Form1.DTFlagiRoz, "flg_Id", "flg_Text", "")
        If Form1.konfMailing.VInt6 < 0 Then
            ch_Wez_FlagaPon1.Checked = False
            DicWezFlagaPon1.Unselected()
        Else
            ch_Wez_FlagaPon1.Checked = True
            DicWezFlagaPon1.SetSelectedID(Form1.konfMailing.VInt6)
        End If

        DicWezFlagaPon2.Add(Form1.DTFlagiRoz, "flg_Id", "flg_Text", "")
        If Form1.konfMailing.VInt7 < 0 Then
            ch_Wez_FlagaPon2.Checked = False
            DicWezFlagaPon2.Unselected()
        Else
            ch_Wez_FlagaPon2.Checked = True
            DicWezFlagaPon2.SetSelectedID(Form1.konfMailing.VInt7)
        End If

        DicWezFlagaPon3.Add(Form1.DTFlagiRoz, "flg_Id", "flg_Text", "")
        If Form1.konfMailing.VInt8 < 0 Then
            ch_Wez_FlagaPon3.Checked = False
            DicWezFlagaPon3.Unselected()
        Else
            ch_Wez_FlagaPon3.Checked = True
            DicWezFlagaPon3.SetSelectedID(Form1.konfMailing.VInt8)
        End If
        '--------------- WSPOLNE --------------------------------
        If Not String.IsNullOrEmpty(Form1.konfNal.VStr1.Trim()) Then
            ' The watermark text is cut to its first 70 characters. A blank or whitespace-only
            ' value leaves the designer text untouched.
            tx_Nal_DolaczDokum_WaterMark.Text = Microsoft.VisualBasic.Left(Form1.konfNal.VStr1, 70)
        End If
        If Not String.IsNullOrEmpty(Form1.konfNal.VStr4.Trim()) Then
            tx_Wez_DolaczDokum_WaterMark.Text = Microsoft.VisualBasic.Left(Form1.konfNal.VStr4, 70)
        End If

        ' Font sizes outside 0 to 72 and slopes outside 0 to 180 fall back to 55. For example, a
        ' stored size of 90 shows 55.
        If Form1.konfNal.VMoney1 >= 0 AndAlso Form1.konfNal.VMoney1 <= 72 Then
            num_Nal_DolaczDokum_WaterMark_FontSize.Value = Form1.konfNal.VMoney1
        Else
            num_Nal_DolaczDokum_WaterMark_FontSize.Value = 55
        End If
        If Form1.konfNal.VMoney2 >= 0 AndAlso Form1.konfNal.VMoney2 <= 180 Then
            num_Nal_DolaczDokum_WaterMark_Pochyl.Value = Form1.konfNal.VMoney2
        Else
            num_Nal_DolaczDokum_WaterMark_Pochyl.Value = 55
        End If
        If Form1.konfNal.VMoney3 >= 0 AndAlso Form1.konfNal.VMoney3 <= 72 Then
            num_Wez_DolaczDokum_WaterMark_FontSize.Value = Form1.konfNal.VMoney3
        Else
            num_Wez_DolaczDokum_WaterMark_FontSize.Value = 55
        End If
        If Form1.konfNal.VMoney4 >= 0 AndAlso Form1.konfNal.VMoney4 <= 180 Then
            num_Wez_DolaczDokum_WaterMark_Pochyl.Value = Form1.konfNal.VMoney4
        Else
            num_Wez_DolaczDokum_WaterMark_Pochyl.Value = 55
        End If

        ' Any positive amount turns the threshold on. A stored 0 or a negative value shows 0 with
        ' the spinner disabled.
        If Form1.konfNal.VMoney5 > 0 Then
            num_Wez_ProgKwota.Value = Form1.konfNal.VMoney5
            num_Wez_ProgKwota.Enabled = True
            ch_Wez_ProgKwota.Checked = True
        Else
            num_Wez_ProgKwota.Value = 0
            num_Wez_ProgKwota.Enabled = False
            ch_Wez_ProgKwota.Checked = False
        End If

        ' Colour indexes 0 to 8 are used as is. Anything else, such as -1 or 9, selects index 6.
        If Form1.konf.VInt7 >= 0 AndAlso Form1.konf.VInt7 <= 8 Then
            cmb_Nal_DolaczDokum_WaterMark_Color.SelectedIndex = Form1.konf.VInt7
        Else
            cmb_Nal_DolaczDokum_WaterMark_Color.SelectedIndex = 6
        End If

        If Form1.konf.VInt8 >= 0 AndAlso Form1.konf.VInt8 <= 8 Then
            cmb_Wez_DolaczDokum_WaterMark_Color.SelectedIndex = Form1.konf.VInt8
        Else
            cmb_Wez_DolaczDokum_WaterMark_Color.SelectedIndex = 6
        End If

        ch_Nal_DolaczDokum_WaterMark.Checked = Form1.konf.VBool9
        ch_Wez_DolaczDokum_WaterMark.Checked = Form1.konf.VBool10
        '--------------- UPRAWNIENIA UZYTKOWNIKOW-----------------------
        If Not OpcUzUruchom.Init(lk_upr_UruchomProgram, "Wybierz użytkowników", Form1.DTPersonel, "uz_id", "uz_Login", True, "wszyscy", False, ToolTip1, False) Then
            ' The run and configuration permission lists load their selections from konf.VStrL9
            ' and VStrL10 right after Init succeeds.
            blad("Bład inicjalizacji słownika użytkowników", Nothing, Nothing, Nothing)
            Me.Close()
        Else
            OpcUzUruchom.ZaznaczID(Form1.konf.VStrL9)
        End If

        If Not OpcUzKonfig.Init(lk_upr_UruchomKonfiguracje, "Wybierz użytkowników", Form1.DTPersonel, "uz_id", "uz_Login", True, "wszyscy", False, ToolTip1, False) Then
            blad("Bład inicjalizacji słownika użytkowników", Nothing, Nothing, Nothing)
            Me.Close()
        Else
            OpcUzKonfig.ZaznaczID(Form1.konf.VStrL10)
        End If

        ' This list passes False as the sixth argument, unlike the two above. Its selection is
        ' applied separately, only when konfFS.VStrL9 is not blank.
        If Not OpcUzPoprawDok.Init(lk_upr_BlokadaPoprawyDok, "Wybierz użytkowników", Form1.DTPersonel, "uz_id", "uz_Login", False, "wszyscy", False, ToolTip1, False) Then
            blad("Bład inicjalizacji słownika użytkowników", Nothing, Nothing, Nothing)
            Me.Close()
        End If

        ' A blank VStrL9 clears the lock and disables its link and label as well.
        If String.IsNullOrEmpty(Form1.konfFS.VStrL9.Trim()) Then
            ch_upr_BlokadaPoprawyDok.Checked = False
            lk_upr_BlokadaPoprawyDok.Enabled = False
            lb_upr_BlokadaPoprawyDok.Enabled = False
        Else
            ch_upr_BlokadaPoprawyDok.Checked = True
            OpcUzPoprawDok.ZaznaczID(Form1.konfFS.VStrL9)
        End If

        '--------------- MAILING --------------------------------
        If String.IsNullOrEmpty(Form1.konfMailing.VStr6.Trim()) Then
            ch_Mail_zapisz_html_pdf.Checked = False
            tx_Mail_zapisz_html_pdf.Text = ""
            tx_Mail_zapisz_html_pdf.Enabled = False
            bt_Mail_zapisz_html_pdf.Enabled = False
        Else
            ch_Mail_zapisz_html_pdf.Checked = True
            tx_Mail_zapisz_html_pdf.Text = Form1.konfMailing.VStr6.Trim()
        End If

        ' On this tab a blank mailing copy address also disables the text box, unlike the other
        ' tabs.
        If String.IsNullOrEmpty(Form1.konfMailing.VStr1.Trim()) Then
            ch_Mail_Kopia_email.Checked = False
            tx_Mail_Kopia_email.Text = ""
            tx_Mail_Kopia_email.Enabled = False
        Else
            ch_Mail_Kopia_email.Checked = True
            tx_Mail_Kopia_email.Text = Form1.konfMailing.VStr1.Trim()
        End If

        ' Shown as stored, without trimming.
        tx_kghm_KodDostawcy.Text = Form1.konfMailing.VStr5

        ' E-mail accounts are reloaded before the Garlara block below, which then sets
        ' CmbNalEmail, CmbWezEmail and CmbMailEmail to their dowolny choice.
        ReloadKontaEmail()

        ' This branch runs after all values are loaded, so it overrides them. The FSzal, FSzalN,
        ' KFS, KM, PAi, WZ and WZv options are hidden and cleared even when their stored ids were
        ' set above. The Nal and Wez own-field e-mail options are also cleared.
        If Form1.IsGarlara Then
            HideTabPage(Me.tb_Mailing)
            HideTabPage(Me.tb_Nal)
            HideTabPage(Me.tb_Wez)

            ch_kghm_PDF.Visible = True
            ch_kghm_PozZam.Visible = True

            ch_FS_wz_FSzal.Visible = False
            lb_FS_wz_FSzal.Visible = False
            cmb_FS_wz_FSzal.Visible = False
            ch_FS_wz_FSzal.Checked = False
            ch_FS_wz_FS_zalN.Visible = False
            cmb_FS_wz_FS_zalN.Visible = False
            lb_FS_wz_FS_zalN.Visible = False
            ch_FS_wz_FS_zalN.Checked = False

            ch_FS_wz_KFS.Visible = False
            cmb_FS_wz_KFS.Visible = False
            lb_FS_wz_KFS.Visible = False
            ch_FS_wz_KFS.Checked = False

            ch_FS_wz_Komp.Visible = False
            cmb_FS_wz_Komp.Visible = False
            lb_FS_wz_Komp.Visible = False
            ch_FS_wz_Komp.Checked = False

            ch_FS_wz_PAI.Visible = False
            cmb_FS_wz_PAI.Visible = False
            lb_FS_wz_PAI.Visible = False
            ch_FS_wz_PAI.Checked = False

            ch_FS_wz_WZ.Visible = False
            cmb_FS_wz_WZ.Visible = False
            lb_FS_wz_WZ.Visible = False
            ch_FS_wz_WZ.Checked = False

            ch_FS_wz_WZV.Visible = False
            cmb_FS_wz_WZV.Visible = False
            lb_FS_wz_WZV.Visible = False
            ch_FS_wz_WZV.Checked = False
            CmbNalEmail.WybierzDowolny()
            CmbWezEmail.WybierzDowolny()
            CmbMailEmail.WybierzDowolny()
            ch_Nal_PoleWlasne_Email.Checked = False
            ch_Wez_PoleWlasne_Email.Checked = False
        Else
            ' Outside Garlara only tb_FS2 is hidden, and the two kghm check boxes stay invisible.
            HideTabPage(Me.tb_FS2)
            ch_kghm_PDF.Visible = False
            ch_kghm_PozZam.Visible = False
        End If

        tx_KSEF_email_blad.Text = Form1.konfKsef.VStr1
        ' Package sizes from 1 to 100 are kept. A stored 0 or 150 shows 50.
        If Form1.konfKsef.VInt1 >= 1 AndAlso Form1.konfKsef.VInt1 <= 100 Then
            num_KSEF_paczka.Value = Form1.konfKsef.VInt1
        Else
            num_KSEF_paczka.Value = 50
        End If

        ch_KSEF_NieWysylaj.Checked = Form1.konfKsef.VBool1
        ' The two radio buttons are always opposite: VBool3 True checks rb_KSEF_offline_poprz, and
        ' False checks rb_KSEF_offline_dzis.
        rb_KSEF_offline_poprz.Checked = Form1.konfKsef.VBool3
        rb_KSEF_offline_dzis.Checked = Not Form1.konfKsef.VBool3

        DicKsefFlagaWys.Add(Form1.DTFlagiFS, "flg_Id", "flg_Text", "")
        ' Here zero also counts as off. A stored 0 clears the KSeF flag filter, whereas the FS
        ' flag filters above treat 0 as a valid id.
        If Form1.konfKsef.VInt8 <= 0 Then 'Int F_JakaUstawicNieZaznaczac
            ch_KSEF_Flaga_Wyslij.Checked = False
            DicKsefFlagaWys.Unselected()
        Else
            ch_KSEF_Flaga_Wyslij.Checked = True
            DicKsefFlagaWys.SetSelectedID(Form1.konfKsef.VInt8)
        End If

        DicKsefKatWys.Add(Form1.DtKategorie, "kat_Id", "kat_Nazwa", "")
        ' The KSeF category uses the same rule, so only ids of 1 or more are selected.
        If Form1.konfKsef.VInt9 <= 0 Then
            ch_KSEF_Kat_Wyslij.Checked = False
            DicKsefKatWys.Unselected()
        Else
            ch_KSEF_Kat_Wyslij.Checked = True
            DicKsefKatWys.SetSelectedID(Form1.konfKsef.VInt9)
        End If

        KonfInit = True

    End Sub

End Class
