Partial Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_konfiguracja))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gr_email = New System.Windows.Forms.GroupBox()
        Me.bt_EmailPopraw = New System.Windows.Forms.Button()
        Me.bt_EmailUsun = New System.Windows.Forms.Button()
        Me.bt_EmailDodaj = New System.Windows.Forms.Button()
        Me.lb_dgv_email = New System.Windows.Forms.Label()
        Me.dgvEmail = New System.Windows.Forms.DataGridView()
        Me.lb_email_alert = New System.Windows.Forms.Label()
        Me.tx_email_alert = New System.Windows.Forms.TextBox()
        Me.ch_Ogolne_Blady_Wysylki = New System.Windows.Forms.CheckBox()
        Me.MnuTag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tx_KSEF_email_blad = New System.Windows.Forms.TextBox()
        Me.num_KSEF_paczka = New System.Windows.Forms.NumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lk_FS_magazyny = New System.Windows.Forms.LinkLabel()
        Me.bt_Ogolne_PolaDomyslne = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.dt_FS = New System.Windows.Forms.DateTimePicker()
        Me.ch_FS_EmailGlowny = New System.Windows.Forms.CheckBox()
        Me.tbc = New System.Windows.Forms.TabControl()
        Me.tb_Og = New System.Windows.Forms.TabPage()
        Me.gr_og_zapisz = New System.Windows.Forms.GroupBox()
        Me.bt_Ogolne_Zapisz = New System.Windows.Forms.Button()
        Me.bt_Ogolne_Anuluj = New System.Windows.Forms.Button()
        Me.bt_FlagiWlasne = New System.Windows.Forms.Button()
        Me.gr_opcje = New System.Windows.Forms.GroupBox()
        Me.num_Ogolne_Crystal_JakoscPDF = New System.Windows.Forms.NumericUpDown()
        Me.ch_Ogolne_Crystal_JakoscPDF = New System.Windows.Forms.CheckBox()
        Me.num_MaileAsynchroniczne = New System.Windows.Forms.NumericUpDown()
        Me.ch_MaileAsynchroniczne = New System.Windows.Forms.CheckBox()
        Me.ch_Personel = New System.Windows.Forms.CheckBox()
        Me.cmb_Personel = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_RachBank = New System.Windows.Forms.CheckBox()
        Me.cmb_Wez_RachBank = New System.Windows.Forms.ComboBox()
        Me.lb_ilosc_powtorzen = New System.Windows.Forms.Label()
        Me.num_ilosc_powtorzen = New System.Windows.Forms.NumericUpDown()
        Me.gr_Zgody = New System.Windows.Forms.GroupBox()
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody = New System.Windows.Forms.Label()
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc = New System.Windows.Forms.ComboBox()
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody = New System.Windows.Forms.ComboBox()
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody = New System.Windows.Forms.CheckBox()
        Me.bt_Ogolne_zgoda_dla_wszystkich = New System.Windows.Forms.Button()
        Me.ch_Ogolne_CRM_Zgoda_Email = New System.Windows.Forms.CheckBox()
        Me.tb_KSEF = New System.Windows.Forms.TabPage()
        Me.gr_KSEF_konfig = New System.Windows.Forms.GroupBox()
        Me.bt_KSEF_Zapisz = New System.Windows.Forms.Button()
        Me.bt_KSEF_Anuluj = New System.Windows.Forms.Button()
        Me.lb_KSEF_info = New System.Windows.Forms.Label()
        Me.lb_KSEF_email_blad = New System.Windows.Forms.Label()
        Me.lb_KSEF_email_info = New System.Windows.Forms.Label()
        Me.lb_KSEF_start = New System.Windows.Forms.Label()
        Me.dt_KSEF = New System.Windows.Forms.DateTimePicker()
        Me.lb_KSEF_paczka = New System.Windows.Forms.Label()
        Me.lb_KSEF_wysylka_info = New System.Windows.Forms.Label()
        Me.lb_KSEF_info1 = New System.Windows.Forms.Label()
        Me.lb_KSEF_info2 = New System.Windows.Forms.Label()
        Me.lb_KSEF_offline = New System.Windows.Forms.Label()
        Me.rb_KSEF_offline_dzis = New System.Windows.Forms.RadioButton()
        Me.rb_KSEF_offline_poprz = New System.Windows.Forms.RadioButton()
        Me.ch_KSEF_NieWysylaj = New System.Windows.Forms.CheckBox()
        Me.lb_KSEF_ostrzezenie = New System.Windows.Forms.Label()
        Me.ch_KSEF_Flaga_Wyslij = New System.Windows.Forms.CheckBox()
        Me.cmb_KSEF_Flaga_Wyslij = New System.Windows.Forms.ComboBox()
        Me.ch_KSEF_Kat_Wyslij = New System.Windows.Forms.CheckBox()
        Me.cmb_KSEF_Kat_Wyslij = New System.Windows.Forms.ComboBox()
        Me.tb_FS = New System.Windows.Forms.TabPage()
        Me.lb_FS_PominDomeny = New System.Windows.Forms.Label()
        Me.tx_FS_PominDomeny = New System.Windows.Forms.TextBox()
        Me.ch_FS_PominDomeny = New System.Windows.Forms.CheckBox()
        Me.ch_FS_NrFakturyPlik = New System.Windows.Forms.CheckBox()
        Me.ch_FS_KSEF = New System.Windows.Forms.CheckBox()
        Me.lb_FS_wz_Komp = New System.Windows.Forms.Label()
        Me.ch_FS_wz_Komp = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_wz_Komp = New System.Windows.Forms.ComboBox()
        Me.ch_FS_NieLaczDokumentow = New System.Windows.Forms.CheckBox()
        Me.lb_FS_Email = New System.Windows.Forms.Label()
        Me.lk_FS_Email = New System.Windows.Forms.LinkLabel()
        Me.ch_FS_wz_WZV = New System.Windows.Forms.CheckBox()
        Me.lb_FS_wz_WZV = New System.Windows.Forms.Label()
        Me.cmb_FS_wz_WZV = New System.Windows.Forms.ComboBox()
        Me.ch_FS_wz_WZ = New System.Windows.Forms.CheckBox()
        Me.lb_FS_wz_WZ = New System.Windows.Forms.Label()
        Me.cmb_FS_wz_WZ = New System.Windows.Forms.ComboBox()
        Me.lk_FS_zapisz_html_pdf = New System.Windows.Forms.LinkLabel()
        Me.ch_FS_wz_PAI = New System.Windows.Forms.CheckBox()
        Me.lb_FS_wz_PAI = New System.Windows.Forms.Label()
        Me.cmb_FS_wz_PAI = New System.Windows.Forms.ComboBox()
        Me.ch_FS_OdbiorcaFS = New System.Windows.Forms.CheckBox()
        Me.lb_FS_ZgodaEfaktura = New System.Windows.Forms.Label()
        Me.ch_FS_ZgodaEfaktura = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_Kat_Wyslij = New System.Windows.Forms.ComboBox()
        Me.ch_FS_Kat_Wyslij = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_Flaga_Wyslij = New System.Windows.Forms.ComboBox()
        Me.ch_FS_Flaga_Wyslij = New System.Windows.Forms.CheckBox()
        Me.gr_Konfig = New System.Windows.Forms.GroupBox()
        Me.bt_fs_Zapisz = New System.Windows.Forms.Button()
        Me.bt_fs_anuluj = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ch_FS_PotwierdzeniePrzeczytania = New System.Windows.Forms.CheckBox()
        Me.dgv_dok_FS = New System.Windows.Forms.DataGridView()
        Me.bt_fs_wz_reguly = New System.Windows.Forms.Button()
        Me.ch_FS_FlagaKomentarz = New System.Windows.Forms.CheckBox()
        Me.ch_FS_powtorzwysylke_blad = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lk_FS_WybierzDokumenty = New System.Windows.Forms.LinkLabel()
        Me.lb_FS_wz_FS_zalN = New System.Windows.Forms.Label()
        Me.lb_FS_wz_FSzal = New System.Windows.Forms.Label()
        Me.lb_FS_wz_FS = New System.Windows.Forms.Label()
        Me.lb_FS_wz_KFS = New System.Windows.Forms.Label()
        Me.cmb_FS_wz_KFS = New System.Windows.Forms.ComboBox()
        Me.ch_FS_wz_KFS = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_wz_FS_zalN = New System.Windows.Forms.ComboBox()
        Me.ch_FS_wz_FS_zalN = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_wz_FSzal = New System.Windows.Forms.ComboBox()
        Me.ch_FS_wz_FSzal = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_wz_FS = New System.Windows.Forms.ComboBox()
        Me.ch_FS_wz_FS = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_Cecha_Wysji_FS = New System.Windows.Forms.ComboBox()
        Me.ch_FS_Cecha_Wysji_FS = New System.Windows.Forms.CheckBox()
        Me.tx_FS_Kopia_email = New System.Windows.Forms.TextBox()
        Me.ch_FS_Kopia_email = New System.Windows.Forms.CheckBox()
        Me.bt_FS_zapisz_html_pdf = New System.Windows.Forms.Button()
        Me.tx_FS_zapisz_html_pdf = New System.Windows.Forms.TextBox()
        Me.ch_FS_zapisz_html_pdf = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_PoleWlasne_Email = New System.Windows.Forms.ComboBox()
        Me.ch_FS_PoleWlasne_Email = New System.Windows.Forms.CheckBox()
        Me.cmb_FS_Flaga = New System.Windows.Forms.ComboBox()
        Me.ch_FS_Flaga = New System.Windows.Forms.CheckBox()
        Me.bt_FS_PodgladHTML = New System.Windows.Forms.Button()
        Me.bt_FS_Usun = New System.Windows.Forms.Button()
        Me.bt_FS_Popraw = New System.Windows.Forms.Button()
        Me.bt_FS_Dodaj = New System.Windows.Forms.Button()
        Me.bt_FS_email_testowy = New System.Windows.Forms.Button()
        Me.tb_FS2 = New System.Windows.Forms.TabPage()
        Me.tbc_fs2_Pliki = New System.Windows.Forms.TabControl()
        Me.tb2_kghm = New System.Windows.Forms.TabPage()
        Me.ch_kghm_PozZam = New System.Windows.Forms.CheckBox()
        Me.ch_kghm_PDF = New System.Windows.Forms.CheckBox()
        Me.tx_kghm_KodDostawcy = New System.Windows.Forms.TextBox()
        Me.lb_kghm_KodDostawcy = New System.Windows.Forms.Label()
        Me.lb_fs2_info = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bt_fs2_Zapisz = New System.Windows.Forms.Button()
        Me.bt_fs2_anuluj = New System.Windows.Forms.Button()
        Me.tb_Nal = New System.Windows.Forms.TabPage()
        Me.ch_Nal_NieWysylajKFS = New System.Windows.Forms.CheckBox()
        Me.lb_Nal_Email = New System.Windows.Forms.Label()
        Me.lk_Nal_Email = New System.Windows.Forms.LinkLabel()
        Me.bt_Nal_wz_reguly = New System.Windows.Forms.Button()
        Me.lk_Nal_zapisz_html_pdf = New System.Windows.Forms.LinkLabel()
        Me.ch_Nal_OdbiorcaFS = New System.Windows.Forms.CheckBox()
        Me.cmb_Nal_DolaczDokum_WaterMark_Color = New System.Windows.Forms.ComboBox()
        Me.lb_Nal_DolaczDokum_WaterMark_Color = New System.Windows.Forms.Label()
        Me.num_Nal_DolaczDokum_WaterMark_FontSize = New System.Windows.Forms.NumericUpDown()
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize = New System.Windows.Forms.Label()
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl = New System.Windows.Forms.NumericUpDown()
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl = New System.Windows.Forms.Label()
        Me.tx_Nal_DolaczDokum_WaterMark = New System.Windows.Forms.TextBox()
        Me.ch_Nal_DolaczDokum_WaterMark = New System.Windows.Forms.CheckBox()
        Me.ch_Nal_TylkoFlagaKategoria = New System.Windows.Forms.CheckBox()
        Me.ch_Nal_DolaczDokum = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dgv_dok_Nal = New System.Windows.Forms.DataGridView()
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst = New System.Windows.Forms.LinkLabel()
        Me.gr_nal_konfig = New System.Windows.Forms.GroupBox()
        Me.bt_Nal_Zapisz = New System.Windows.Forms.Button()
        Me.bt_Nal_Anuluj = New System.Windows.Forms.Button()
        Me.ch_Nal_PotwierdzeniePrzeczytania = New System.Windows.Forms.CheckBox()
        Me.ch_Nal_ZapiszWindykacja = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lk_Nal_magazyny = New System.Windows.Forms.LinkLabel()
        Me.ch_Nal_Sciagalne = New System.Windows.Forms.CheckBox()
        Me.cmb_Nal_Cecha_Wysji_Nal = New System.Windows.Forms.ComboBox()
        Me.ch_Nal_Cecha_Wysji_Nal = New System.Windows.Forms.CheckBox()
        Me.cmb_Nal_PoleWlasne_Email = New System.Windows.Forms.ComboBox()
        Me.ch_Nal_PoleWlasne_Email = New System.Windows.Forms.CheckBox()
        Me.ch_Nal_EmailGlowny = New System.Windows.Forms.CheckBox()
        Me.tx_Nal_Kopia_email = New System.Windows.Forms.TextBox()
        Me.ch_Nal_Kopia_email = New System.Windows.Forms.CheckBox()
        Me.bt_Nal_zapisz_html_pdf = New System.Windows.Forms.Button()
        Me.tx_Nal_zapisz_html_pdf = New System.Windows.Forms.TextBox()
        Me.ch_Nal_zapisz_html_pdf = New System.Windows.Forms.CheckBox()
        Me.bt_Nal_PodgladHTML = New System.Windows.Forms.Button()
        Me.bt_Nal_Usun = New System.Windows.Forms.Button()
        Me.bt_Nal_Popraw = New System.Windows.Forms.Button()
        Me.bt_Nal_dodaj = New System.Windows.Forms.Button()
        Me.bt_Nal_email_testowy = New System.Windows.Forms.Button()
        Me.tb_Wez = New System.Windows.Forms.TabPage()
        Me.lk_Wez_FlagaPon3 = New System.Windows.Forms.LinkLabel()
        Me.cmb_Wez_FlagaPon3 = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_FlagaPon3 = New System.Windows.Forms.CheckBox()
        Me.lk_Wez_FlagaPon2 = New System.Windows.Forms.LinkLabel()
        Me.cmb_Wez_FlagaPon2 = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_FlagaPon2 = New System.Windows.Forms.CheckBox()
        Me.lk_Wez_FlagaPon1 = New System.Windows.Forms.LinkLabel()
        Me.cmb_Wez_FlagaPon1 = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_FlagaPon1 = New System.Windows.Forms.CheckBox()
        Me.lb_Wez_Email = New System.Windows.Forms.Label()
        Me.lk_Wez_Email = New System.Windows.Forms.LinkLabel()
        Me.bt_Wez_WZ_reguly = New System.Windows.Forms.Button()
        Me.lk_Wez_zapisz_html_pdf = New System.Windows.Forms.LinkLabel()
        Me.ch_Wez_OdbiorcaFS = New System.Windows.Forms.CheckBox()
        Me.num_Wez_ProgKwota = New System.Windows.Forms.NumericUpDown()
        Me.ch_Wez_ProgKwota = New System.Windows.Forms.CheckBox()
        Me.cmb_Wez_DolaczDokum_WaterMark_Color = New System.Windows.Forms.ComboBox()
        Me.lb_Wez_DolaczDokum_WaterMark_Color = New System.Windows.Forms.Label()
        Me.num_Wez_DolaczDokum_WaterMark_FontSize = New System.Windows.Forms.NumericUpDown()
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize = New System.Windows.Forms.Label()
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl = New System.Windows.Forms.NumericUpDown()
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl = New System.Windows.Forms.Label()
        Me.tx_Wez_DolaczDokum_WaterMark = New System.Windows.Forms.TextBox()
        Me.ch_Wez_DolaczDokum_WaterMark = New System.Windows.Forms.CheckBox()
        Me.ch_Wez_DolaczDokum = New System.Windows.Forms.CheckBox()
        Me.cmb_Wez_Wyslij_Flaga = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_Wyslij_Flaga = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.dgv_dok_Wez = New System.Windows.Forms.DataGridView()
        Me.ch_Wez_WysokiPriorytet = New System.Windows.Forms.CheckBox()
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst = New System.Windows.Forms.LinkLabel()
        Me.gr_wez_konfig = New System.Windows.Forms.GroupBox()
        Me.bt_wez_Zapisz = New System.Windows.Forms.Button()
        Me.bt_wez_Anuluj = New System.Windows.Forms.Button()
        Me.ch_Wez_PotwierdzeniePrzeczytania = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lk_Wez_Magazyny = New System.Windows.Forms.LinkLabel()
        Me.ch_Wez_ZapiszWindykacja = New System.Windows.Forms.CheckBox()
        Me.ch_Wez_Sciagalne = New System.Windows.Forms.CheckBox()
        Me.ch_Wez_powtorzwysylke_blad = New System.Windows.Forms.CheckBox()
        Me.lb_Wez_Dokumenty = New System.Windows.Forms.Label()
        Me.cmb_Wez_Dokumenty = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dt_wez = New System.Windows.Forms.DateTimePicker()
        Me.cmb_Wez_Cecha_Wysji_Wez = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_Cecha_Wysji_Wez = New System.Windows.Forms.CheckBox()
        Me.cmb_Wez_PoleWlasne_Email = New System.Windows.Forms.ComboBox()
        Me.ch_Wez_PoleWlasne_Email = New System.Windows.Forms.CheckBox()
        Me.ch_Wez_EmailGlowny = New System.Windows.Forms.CheckBox()
        Me.tx_Wez_Kopia_email = New System.Windows.Forms.TextBox()
        Me.ch_Wez_Kopia_email = New System.Windows.Forms.CheckBox()
        Me.bt_Wez_zapisz_html_pdf = New System.Windows.Forms.Button()
        Me.tx_Wez_zapisz_html_pdf = New System.Windows.Forms.TextBox()
        Me.ch_Wez_zapisz_html_pdf = New System.Windows.Forms.CheckBox()
        Me.bt_Wez_PodgladHTML_PDF = New System.Windows.Forms.Button()
        Me.bt_Wez_PodgladHTML = New System.Windows.Forms.Button()
        Me.bt_Wez_Usun = New System.Windows.Forms.Button()
        Me.bt_Wez_Popraw = New System.Windows.Forms.Button()
        Me.bt_Wez_Dodaj = New System.Windows.Forms.Button()
        Me.bt_Wez_EmailTestowy = New System.Windows.Forms.Button()
        Me.tb_Mailing = New System.Windows.Forms.TabPage()
        Me.lb_Mail_Email = New System.Windows.Forms.Label()
        Me.lk_Mail_Email = New System.Windows.Forms.LinkLabel()
        Me.lk_Mail_zapisz_html_pdf = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dt_MailKhStart = New System.Windows.Forms.DateTimePicker()
        Me.lb_dok_Mail = New System.Windows.Forms.Label()
        Me.dgv_dok_Mail = New System.Windows.Forms.DataGridView()
        Me.gr_Mail_konfig = New System.Windows.Forms.GroupBox()
        Me.bt_Mail_Zapisz = New System.Windows.Forms.Button()
        Me.bt_Mail_Anuluj = New System.Windows.Forms.Button()
        Me.cmb_Mail_PoleWlasne_Email = New System.Windows.Forms.ComboBox()
        Me.ch_Mail_PoleWlasne_Email = New System.Windows.Forms.CheckBox()
        Me.ch_Mail_EmailGlowny = New System.Windows.Forms.CheckBox()
        Me.tx_Mail_Kopia_email = New System.Windows.Forms.TextBox()
        Me.ch_Mail_Kopia_email = New System.Windows.Forms.CheckBox()
        Me.bt_Mail_zapisz_html_pdf = New System.Windows.Forms.Button()
        Me.tx_Mail_zapisz_html_pdf = New System.Windows.Forms.TextBox()
        Me.ch_Mail_zapisz_html_pdf = New System.Windows.Forms.CheckBox()
        Me.bt_Mail_PodgladHTML = New System.Windows.Forms.Button()
        Me.bt_Mail_Usun = New System.Windows.Forms.Button()
        Me.bt_Mail_Popraw = New System.Windows.Forms.Button()
        Me.bt_Mail_Dodaj = New System.Windows.Forms.Button()
        Me.bt_Mail_email_testowy = New System.Windows.Forms.Button()
        Me.tb_Upr = New System.Windows.Forms.TabPage()
        Me.lb_upr_info = New System.Windows.Forms.Label()
        Me.gr_upr_konfig = New System.Windows.Forms.GroupBox()
        Me.bt_upr_Zapisz = New System.Windows.Forms.Button()
        Me.bt_upr_Anuluj = New System.Windows.Forms.Button()
        Me.lb_upr_BlokadaPoprawyDok = New System.Windows.Forms.Label()
        Me.lk_upr_BlokadaPoprawyDok = New System.Windows.Forms.LinkLabel()
        Me.ch_upr_BlokadaPoprawyDok = New System.Windows.Forms.CheckBox()
        Me.lb_upr_UruchomKonfiguracje = New System.Windows.Forms.Label()
        Me.lk_upr_UruchomKonfiguracje = New System.Windows.Forms.LinkLabel()
        Me.lb_upr_UruchomProgram = New System.Windows.Forms.Label()
        Me.lk_upr_UruchomProgram = New System.Windows.Forms.LinkLabel()
        Me.gr_email.SuspendLayout()
        CType(Me.dgvEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_KSEF_paczka, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbc.SuspendLayout()
        Me.tb_Og.SuspendLayout()
        Me.gr_og_zapisz.SuspendLayout()
        Me.gr_opcje.SuspendLayout()
        CType(Me.num_Ogolne_Crystal_JakoscPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_MaileAsynchroniczne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_ilosc_powtorzen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gr_Zgody.SuspendLayout()
        Me.tb_KSEF.SuspendLayout()
        Me.gr_KSEF_konfig.SuspendLayout()
        Me.tb_FS.SuspendLayout()
        Me.gr_Konfig.SuspendLayout()
        CType(Me.dgv_dok_FS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tb_FS2.SuspendLayout()
        Me.tbc_fs2_Pliki.SuspendLayout()
        Me.tb2_kghm.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tb_Nal.SuspendLayout()
        CType(Me.num_Nal_DolaczDokum_WaterMark_FontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Nal_DolaczDokum_WaterMark_Pochyl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_dok_Nal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gr_nal_konfig.SuspendLayout()
        Me.tb_Wez.SuspendLayout()
        CType(Me.num_Wez_ProgKwota, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Wez_DolaczDokum_WaterMark_FontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Wez_DolaczDokum_WaterMark_Pochyl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_dok_Wez, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gr_wez_konfig.SuspendLayout()
        Me.tb_Mailing.SuspendLayout()
        CType(Me.dgv_dok_Mail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gr_Mail_konfig.SuspendLayout()
        Me.tb_Upr.SuspendLayout()
        Me.gr_upr_konfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'gr_email
        '
        Me.gr_email.Controls.Add(Me.bt_EmailPopraw)
        Me.gr_email.Controls.Add(Me.bt_EmailUsun)
        Me.gr_email.Controls.Add(Me.bt_EmailDodaj)
        Me.gr_email.Controls.Add(Me.lb_dgv_email)
        Me.gr_email.Controls.Add(Me.dgvEmail)
        Me.gr_email.Controls.Add(Me.lb_email_alert)
        Me.gr_email.Controls.Add(Me.tx_email_alert)
        Me.gr_email.Location = New System.Drawing.Point(8, 19)
        Me.gr_email.Name = "gr_email"
        Me.gr_email.Size = New System.Drawing.Size(774, 231)
        Me.gr_email.TabIndex = 0
        Me.gr_email.TabStop = False
        Me.gr_email.Text = "Konfiguracja E-maila"
        '
        'bt_EmailPopraw
        '
        Me.bt_EmailPopraw.Image = My.Resources.Resources.Edit_16x16
        Me.bt_EmailPopraw.Location = New System.Drawing.Point(720, 155)
        Me.bt_EmailPopraw.Name = "bt_EmailPopraw"
        Me.bt_EmailPopraw.Size = New System.Drawing.Size(25, 25)
        Me.bt_EmailPopraw.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.bt_EmailPopraw, "Popraw")
        Me.bt_EmailPopraw.UseVisualStyleBackColor = True
        '
        'bt_EmailUsun
        '
        Me.bt_EmailUsun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_EmailUsun.Location = New System.Drawing.Point(720, 124)
        Me.bt_EmailUsun.Name = "bt_EmailUsun"
        Me.bt_EmailUsun.Size = New System.Drawing.Size(25, 25)
        Me.bt_EmailUsun.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.bt_EmailUsun, "Usuń")
        Me.bt_EmailUsun.UseVisualStyleBackColor = True
        '
        'bt_EmailDodaj
        '
        Me.bt_EmailDodaj.Image = My.Resources.Resources.Add_16x16
        Me.bt_EmailDodaj.Location = New System.Drawing.Point(720, 93)
        Me.bt_EmailDodaj.Name = "bt_EmailDodaj"
        Me.bt_EmailDodaj.Size = New System.Drawing.Size(25, 25)
        Me.bt_EmailDodaj.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.bt_EmailDodaj, "Dodaj")
        Me.bt_EmailDodaj.UseVisualStyleBackColor = True
        '
        'lb_dgv_email
        '
        Me.lb_dgv_email.AutoSize = True
        Me.lb_dgv_email.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_dgv_email.Location = New System.Drawing.Point(6, 51)
        Me.lb_dgv_email.Name = "lb_dgv_email"
        Me.lb_dgv_email.Size = New System.Drawing.Size(125, 13)
        Me.lb_dgv_email.TabIndex = 2
        Me.lb_dgv_email.Text = "Definicje Kont Email:"
        '
        'dgvEmail
        '
        Me.dgvEmail.AllowUserToAddRows = False
        Me.dgvEmail.AllowUserToDeleteRows = False
        Me.dgvEmail.AllowUserToResizeColumns = False
        Me.dgvEmail.AllowUserToResizeRows = False
        Me.dgvEmail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEmail.BackgroundColor = System.Drawing.Color.GhostWhite
        Me.dgvEmail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEmail.Location = New System.Drawing.Point(9, 67)
        Me.dgvEmail.MultiSelect = False
        Me.dgvEmail.Name = "dgvEmail"
        Me.dgvEmail.ReadOnly = True
        Me.dgvEmail.RowHeadersVisible = False
        Me.dgvEmail.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvEmail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEmail.Size = New System.Drawing.Size(691, 150)
        Me.dgvEmail.TabIndex = 3
        '
        'lb_email_alert
        '
        Me.lb_email_alert.AutoSize = True
        Me.lb_email_alert.Location = New System.Drawing.Point(6, 25)
        Me.lb_email_alert.Name = "lb_email_alert"
        Me.lb_email_alert.Size = New System.Drawing.Size(91, 13)
        Me.lb_email_alert.TabIndex = 0
        Me.lb_email_alert.Text = "E-mail do Alertów:"
        '
        'tx_email_alert
        '
        Me.tx_email_alert.Location = New System.Drawing.Point(103, 22)
        Me.tx_email_alert.MaxLength = 255
        Me.tx_email_alert.Name = "tx_email_alert"
        Me.tx_email_alert.Size = New System.Drawing.Size(665, 20)
        Me.tx_email_alert.TabIndex = 1
        '
        'ch_Ogolne_Blady_Wysylki
        '
        Me.ch_Ogolne_Blady_Wysylki.AutoSize = True
        Me.ch_Ogolne_Blady_Wysylki.Location = New System.Drawing.Point(11, 138)
        Me.ch_Ogolne_Blady_Wysylki.Name = "ch_Ogolne_Blady_Wysylki"
        Me.ch_Ogolne_Blady_Wysylki.Size = New System.Drawing.Size(510, 17)
        Me.ch_Ogolne_Blady_Wysylki.TabIndex = 8
        Me.ch_Ogolne_Blady_Wysylki.Text = "Wysyłaj na E-mail do Alertów wszystkie informacje o błędach, nawet o błędach wysyłki (np. zły e-mail)"
        Me.ch_Ogolne_Blady_Wysylki.UseVisualStyleBackColor = True
        '
        'MnuTag
        '
        Me.MnuTag.Name = "MnuTag"
        Me.MnuTag.Size = New System.Drawing.Size(61, 4)
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'tx_KSEF_email_blad
        '
        Me.tx_KSEF_email_blad.Location = New System.Drawing.Point(330, 32)
        Me.tx_KSEF_email_blad.Name = "tx_KSEF_email_blad"
        Me.tx_KSEF_email_blad.Size = New System.Drawing.Size(435, 20)
        Me.tx_KSEF_email_blad.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.tx_KSEF_email_blad, "Wiele adresów rozdziel średnikiem. Jeśli puste — używa ogólnego adresu do alertów.")
        '
        'num_KSEF_paczka
        '
        Me.num_KSEF_paczka.Location = New System.Drawing.Point(330, 88)
        Me.num_KSEF_paczka.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.num_KSEF_paczka.Name = "num_KSEF_paczka"
        Me.num_KSEF_paczka.Size = New System.Drawing.Size(45, 20)
        Me.num_KSEF_paczka.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.num_KSEF_paczka, "Podaj liczbę dokumentów w jednej paczce wysyłki KSeF (1-100)")
        Me.num_KSEF_paczka.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(247, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Magazyny z których nastąpi wysyłka dokumentów:"
        '
        'lk_FS_magazyny
        '
        Me.lk_FS_magazyny.AutoSize = True
        Me.lk_FS_magazyny.LinkColor = System.Drawing.Color.Black
        Me.lk_FS_magazyny.Location = New System.Drawing.Point(259, 16)
        Me.lk_FS_magazyny.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_FS_magazyny.Name = "lk_FS_magazyny"
        Me.lk_FS_magazyny.Size = New System.Drawing.Size(96, 13)
        Me.lk_FS_magazyny.TabIndex = 1
        Me.lk_FS_magazyny.TabStop = True
        Me.lk_FS_magazyny.Text = "Wybierz Magazyny"
        '
        'bt_Ogolne_PolaDomyslne
        '
        Me.bt_Ogolne_PolaDomyslne.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ogolne_PolaDomyslne.Location = New System.Drawing.Point(821, 28)
        Me.bt_Ogolne_PolaDomyslne.Name = "bt_Ogolne_PolaDomyslne"
        Me.bt_Ogolne_PolaDomyslne.Size = New System.Drawing.Size(137, 34)
        Me.bt_Ogolne_PolaDomyslne.TabIndex = 3
        Me.bt_Ogolne_PolaDomyslne.Text = "Zalóż pola &własne w kontrahentach"
        Me.bt_Ogolne_PolaDomyslne.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label19.Location = New System.Drawing.Point(6, 66)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(114, 13)
        Me.Label19.TabIndex = 4
        Me.Label19.Text = "Obsługa faktur po:"
        '
        'dt_FS
        '
        Me.dt_FS.CustomFormat = "yyyy-MM-dd"
        Me.dt_FS.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_FS.Location = New System.Drawing.Point(125, 61)
        Me.dt_FS.Name = "dt_FS"
        Me.dt_FS.Size = New System.Drawing.Size(93, 20)
        Me.dt_FS.TabIndex = 5
        '
        'ch_FS_EmailGlowny
        '
        Me.ch_FS_EmailGlowny.AutoSize = True
        Me.ch_FS_EmailGlowny.Enabled = False
        Me.ch_FS_EmailGlowny.Location = New System.Drawing.Point(752, 89)
        Me.ch_FS_EmailGlowny.Name = "ch_FS_EmailGlowny"
        Me.ch_FS_EmailGlowny.Size = New System.Drawing.Size(315, 17)
        Me.ch_FS_EmailGlowny.TabIndex = 12
        Me.ch_FS_EmailGlowny.Text = "Czy brać do wysyłki pod uwagę Email główny w danych firmy"
        Me.ch_FS_EmailGlowny.UseVisualStyleBackColor = True
        '
        'tbc
        '
        Me.tbc.Controls.Add(Me.tb_Og)
        Me.tbc.Controls.Add(Me.tb_KSEF)
        Me.tbc.Controls.Add(Me.tb_FS)
        Me.tbc.Controls.Add(Me.tb_FS2)
        Me.tbc.Controls.Add(Me.tb_Nal)
        Me.tbc.Controls.Add(Me.tb_Wez)
        Me.tbc.Controls.Add(Me.tb_Mailing)
        Me.tbc.Controls.Add(Me.tb_Upr)
        Me.tbc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbc.Location = New System.Drawing.Point(0, 0)
        Me.tbc.Name = "tbc"
        Me.tbc.SelectedIndex = 0
        Me.tbc.Size = New System.Drawing.Size(1143, 746)
        Me.tbc.TabIndex = 0
        '
        'tb_Og
        '
        Me.tb_Og.BackColor = System.Drawing.Color.GhostWhite
        Me.tb_Og.Controls.Add(Me.gr_og_zapisz)
        Me.tb_Og.Controls.Add(Me.bt_FlagiWlasne)
        Me.tb_Og.Controls.Add(Me.gr_opcje)
        Me.tb_Og.Controls.Add(Me.gr_Zgody)
        Me.tb_Og.Controls.Add(Me.gr_email)
        Me.tb_Og.Controls.Add(Me.bt_Ogolne_PolaDomyslne)
        Me.tb_Og.Location = New System.Drawing.Point(4, 22)
        Me.tb_Og.Name = "tb_Og"
        Me.tb_Og.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_Og.Size = New System.Drawing.Size(1135, 720)
        Me.tb_Og.TabIndex = 0
        Me.tb_Og.Text = "Ustawienia Ogólne"
        '
        'gr_og_zapisz
        '
        Me.gr_og_zapisz.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_og_zapisz.Controls.Add(Me.bt_Ogolne_Zapisz)
        Me.gr_og_zapisz.Controls.Add(Me.bt_Ogolne_Anuluj)
        Me.gr_og_zapisz.Location = New System.Drawing.Point(1006, 20)
        Me.gr_og_zapisz.Name = "gr_og_zapisz"
        Me.gr_og_zapisz.Size = New System.Drawing.Size(124, 116)
        Me.gr_og_zapisz.TabIndex = 5
        Me.gr_og_zapisz.TabStop = False
        Me.gr_og_zapisz.Text = "Konfiguracja"
        '
        'bt_Ogolne_Zapisz
        '
        Me.bt_Ogolne_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Ogolne_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_Ogolne_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ogolne_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_Ogolne_Zapisz.Name = "bt_Ogolne_Zapisz"
        Me.bt_Ogolne_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_Ogolne_Zapisz.TabIndex = 3
        Me.bt_Ogolne_Zapisz.Text = "&Zapisz"
        Me.bt_Ogolne_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_Ogolne_Anuluj
        '
        Me.bt_Ogolne_Anuluj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Ogolne_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_Ogolne_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ogolne_Anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_Ogolne_Anuluj.Name = "bt_Ogolne_Anuluj"
        Me.bt_Ogolne_Anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_Ogolne_Anuluj.TabIndex = 4
        Me.bt_Ogolne_Anuluj.Text = "&Anuluj"
        Me.bt_Ogolne_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_FlagiWlasne
        '
        Me.bt_FlagiWlasne.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_FlagiWlasne.Location = New System.Drawing.Point(821, 70)
        Me.bt_FlagiWlasne.Name = "bt_FlagiWlasne"
        Me.bt_FlagiWlasne.Size = New System.Drawing.Size(137, 48)
        Me.bt_FlagiWlasne.TabIndex = 4
        Me.bt_FlagiWlasne.Text = "Zalóż &flagi oznaczające wysyłkę FS/KFS/PAi/WZ/KM"
        Me.bt_FlagiWlasne.UseVisualStyleBackColor = True
        '
        'gr_opcje
        '
        Me.gr_opcje.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_opcje.Controls.Add(Me.num_Ogolne_Crystal_JakoscPDF)
        Me.gr_opcje.Controls.Add(Me.ch_Ogolne_Crystal_JakoscPDF)
        Me.gr_opcje.Controls.Add(Me.num_MaileAsynchroniczne)
        Me.gr_opcje.Controls.Add(Me.ch_MaileAsynchroniczne)
        Me.gr_opcje.Controls.Add(Me.ch_Ogolne_Blady_Wysylki)
        Me.gr_opcje.Controls.Add(Me.ch_Personel)
        Me.gr_opcje.Controls.Add(Me.cmb_Personel)
        Me.gr_opcje.Controls.Add(Me.ch_Wez_RachBank)
        Me.gr_opcje.Controls.Add(Me.cmb_Wez_RachBank)
        Me.gr_opcje.Controls.Add(Me.lb_ilosc_powtorzen)
        Me.gr_opcje.Controls.Add(Me.num_ilosc_powtorzen)
        Me.gr_opcje.Location = New System.Drawing.Point(3, 410)
        Me.gr_opcje.Name = "gr_opcje"
        Me.gr_opcje.Size = New System.Drawing.Size(1124, 204)
        Me.gr_opcje.TabIndex = 2
        Me.gr_opcje.TabStop = False
        Me.gr_opcje.Text = "Opcje programu"
        '
        'num_Ogolne_Crystal_JakoscPDF
        '
        Me.num_Ogolne_Crystal_JakoscPDF.Enabled = False
        Me.num_Ogolne_Crystal_JakoscPDF.Location = New System.Drawing.Point(706, 161)
        Me.num_Ogolne_Crystal_JakoscPDF.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.num_Ogolne_Crystal_JakoscPDF.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.num_Ogolne_Crystal_JakoscPDF.Name = "num_Ogolne_Crystal_JakoscPDF"
        Me.num_Ogolne_Crystal_JakoscPDF.Size = New System.Drawing.Size(40, 20)
        Me.num_Ogolne_Crystal_JakoscPDF.TabIndex = 10
        Me.num_Ogolne_Crystal_JakoscPDF.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'ch_Ogolne_Crystal_JakoscPDF
        '
        Me.ch_Ogolne_Crystal_JakoscPDF.AutoSize = True
        Me.ch_Ogolne_Crystal_JakoscPDF.Location = New System.Drawing.Point(11, 164)
        Me.ch_Ogolne_Crystal_JakoscPDF.Name = "ch_Ogolne_Crystal_JakoscPDF"
        Me.ch_Ogolne_Crystal_JakoscPDF.Size = New System.Drawing.Size(689, 17)
        Me.ch_Ogolne_Crystal_JakoscPDF.TabIndex = 9
        Me.ch_Ogolne_Crystal_JakoscPDF.Text = "Ustaw jakość obrazów (logo) w eksporcie PDF dokumentów Subiekta (wpis do rejestru dla CrystalReports). Zalecana wartość 8 (zakres 5-12)"
        Me.ch_Ogolne_Crystal_JakoscPDF.UseVisualStyleBackColor = True
        '
        'num_MaileAsynchroniczne
        '
        Me.num_MaileAsynchroniczne.Enabled = False
        Me.num_MaileAsynchroniczne.Location = New System.Drawing.Point(479, 57)
        Me.num_MaileAsynchroniczne.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.num_MaileAsynchroniczne.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_MaileAsynchroniczne.Name = "num_MaileAsynchroniczne"
        Me.num_MaileAsynchroniczne.Size = New System.Drawing.Size(40, 20)
        Me.num_MaileAsynchroniczne.TabIndex = 3
        Me.num_MaileAsynchroniczne.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'ch_MaileAsynchroniczne
        '
        Me.ch_MaileAsynchroniczne.AutoSize = True
        Me.ch_MaileAsynchroniczne.Location = New System.Drawing.Point(11, 58)
        Me.ch_MaileAsynchroniczne.Name = "ch_MaileAsynchroniczne"
        Me.ch_MaileAsynchroniczne.Size = New System.Drawing.Size(462, 17)
        Me.ch_MaileAsynchroniczne.TabIndex = 2
        Me.ch_MaileAsynchroniczne.Text = "Wysyłaj E-maile zrównoleglając wysyłkę (szybsza wysyłka maili). Maksymalna ilość wątków: "
        Me.ch_MaileAsynchroniczne.UseVisualStyleBackColor = True
        '
        'ch_Personel
        '
        Me.ch_Personel.AutoSize = True
        Me.ch_Personel.Location = New System.Drawing.Point(11, 112)
        Me.ch_Personel.Name = "ch_Personel"
        Me.ch_Personel.Size = New System.Drawing.Size(389, 17)
        Me.ch_Personel.TabIndex = 6
        Me.ch_Personel.Text = "Wybierz osobę, która będzie używana do logowania w trybie autoamtycznym:"
        Me.ch_Personel.UseVisualStyleBackColor = True
        '
        'cmb_Personel
        '
        Me.cmb_Personel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cmb_Personel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Personel.Enabled = False
        Me.cmb_Personel.FormattingEnabled = True
        Me.cmb_Personel.Items.AddRange(New Object() {"Dokument, który przekroczył ilość dni oraz inne które są przeterminowane", "TYLKO dokument, który przekroczył ilość dni"})
        Me.cmb_Personel.Location = New System.Drawing.Point(406, 110)
        Me.cmb_Personel.Name = "cmb_Personel"
        Me.cmb_Personel.Size = New System.Drawing.Size(607, 21)
        Me.cmb_Personel.TabIndex = 7
        '
        'ch_Wez_RachBank
        '
        Me.ch_Wez_RachBank.AutoSize = True
        Me.ch_Wez_RachBank.Location = New System.Drawing.Point(11, 85)
        Me.ch_Wez_RachBank.Name = "ch_Wez_RachBank"
        Me.ch_Wez_RachBank.Size = New System.Drawing.Size(520, 17)
        Me.ch_Wez_RachBank.TabIndex = 4
        Me.ch_Wez_RachBank.Text = "Wybierz rachunek bankowy do wezwań/informacji o należnościach dla modułu Windykacji w Subekcie: "
        Me.ch_Wez_RachBank.UseVisualStyleBackColor = True
        '
        'cmb_Wez_RachBank
        '
        Me.cmb_Wez_RachBank.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cmb_Wez_RachBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_RachBank.Enabled = False
        Me.cmb_Wez_RachBank.FormattingEnabled = True
        Me.cmb_Wez_RachBank.Items.AddRange(New Object() {"Dokument, który przekroczył ilość dni oraz inne które są przeterminowane", "TYLKO dokument, który przekroczył ilość dni"})
        Me.cmb_Wez_RachBank.Location = New System.Drawing.Point(537, 83)
        Me.cmb_Wez_RachBank.Name = "cmb_Wez_RachBank"
        Me.cmb_Wez_RachBank.Size = New System.Drawing.Size(476, 21)
        Me.cmb_Wez_RachBank.TabIndex = 5
        '
        'lb_ilosc_powtorzen
        '
        Me.lb_ilosc_powtorzen.AutoSize = True
        Me.lb_ilosc_powtorzen.Location = New System.Drawing.Point(8, 31)
        Me.lb_ilosc_powtorzen.Name = "lb_ilosc_powtorzen"
        Me.lb_ilosc_powtorzen.Size = New System.Drawing.Size(146, 13)
        Me.lb_ilosc_powtorzen.TabIndex = 0
        Me.lb_ilosc_powtorzen.Text = "Ilość powtórzeń prób wysyłki:"
        '
        'num_ilosc_powtorzen
        '
        Me.num_ilosc_powtorzen.Location = New System.Drawing.Point(188, 29)
        Me.num_ilosc_powtorzen.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_ilosc_powtorzen.Name = "num_ilosc_powtorzen"
        Me.num_ilosc_powtorzen.Size = New System.Drawing.Size(59, 20)
        Me.num_ilosc_powtorzen.TabIndex = 1
        '
        'gr_Zgody
        '
        Me.gr_Zgody.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_Zgody.Controls.Add(Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody)
        Me.gr_Zgody.Controls.Add(Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc)
        Me.gr_Zgody.Controls.Add(Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody)
        Me.gr_Zgody.Controls.Add(Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody)
        Me.gr_Zgody.Controls.Add(Me.bt_Ogolne_zgoda_dla_wszystkich)
        Me.gr_Zgody.Controls.Add(Me.ch_Ogolne_CRM_Zgoda_Email)
        Me.gr_Zgody.Location = New System.Drawing.Point(3, 276)
        Me.gr_Zgody.Name = "gr_Zgody"
        Me.gr_Zgody.Size = New System.Drawing.Size(1127, 128)
        Me.gr_Zgody.TabIndex = 1
        Me.gr_Zgody.TabStop = False
        Me.gr_Zgody.Text = "Zgoda na wysyłkę E-maili"
        '
        'lb_Ogolne_PoleWlasneKh_Brak_Zgody
        '
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.AutoSize = True
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.Enabled = False
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.Location = New System.Drawing.Point(30, 93)
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.Name = "lb_Ogolne_PoleWlasneKh_Brak_Zgody"
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.Size = New System.Drawing.Size(168, 13)
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.TabIndex = 4
        Me.lb_Ogolne_PoleWlasneKh_Brak_Zgody.Text = "Wartość oznaczająca brak zgody:"
        '
        'cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc
        '
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.Enabled = False
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.FormattingEnabled = True
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.Items.AddRange(New Object() {"Dowolna wartość różna od pustej", "Słowo NIE, Cyfra 1 lub wartość logiczna True/Prawda (dla pól wałsnych typu Flaga)"})
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.Location = New System.Drawing.Point(327, 90)
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.Name = "cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc"
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.Size = New System.Drawing.Size(426, 21)
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.TabIndex = 5
        '
        'cmb_Ogolne_PoleWlasneKh_Brak_Zgody
        '
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.Enabled = False
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.FormattingEnabled = True
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.Location = New System.Drawing.Point(327, 60)
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.Name = "cmb_Ogolne_PoleWlasneKh_Brak_Zgody"
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.Size = New System.Drawing.Size(426, 21)
        Me.cmb_Ogolne_PoleWlasneKh_Brak_Zgody.TabIndex = 3
        '
        'ch_Ogolne_PoleWlasneKh_Brak_Zgody
        '
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.AutoSize = True
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.Location = New System.Drawing.Point(9, 62)
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.Name = "ch_Ogolne_PoleWlasneKh_Brak_Zgody"
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.Size = New System.Drawing.Size(312, 17)
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.TabIndex = 2
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.Text = "Pole własne w danych kontrahenta oznaczające brak zgody"
        Me.ch_Ogolne_PoleWlasneKh_Brak_Zgody.UseVisualStyleBackColor = True
        '
        'bt_Ogolne_zgoda_dla_wszystkich
        '
        Me.bt_Ogolne_zgoda_dla_wszystkich.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ogolne_zgoda_dla_wszystkich.Location = New System.Drawing.Point(725, 16)
        Me.bt_Ogolne_zgoda_dla_wszystkich.Name = "bt_Ogolne_zgoda_dla_wszystkich"
        Me.bt_Ogolne_zgoda_dla_wszystkich.Size = New System.Drawing.Size(191, 35)
        Me.bt_Ogolne_zgoda_dla_wszystkich.TabIndex = 1
        Me.bt_Ogolne_zgoda_dla_wszystkich.Text = "Przyznaj zgodę na wysyłkę dla wszystkich kontrahentów"
        Me.bt_Ogolne_zgoda_dla_wszystkich.UseVisualStyleBackColor = True
        '
        'ch_Ogolne_CRM_Zgoda_Email
        '
        Me.ch_Ogolne_CRM_Zgoda_Email.AutoSize = True
        Me.ch_Ogolne_CRM_Zgoda_Email.Location = New System.Drawing.Point(9, 26)
        Me.ch_Ogolne_CRM_Zgoda_Email.Name = "ch_Ogolne_CRM_Zgoda_Email"
        Me.ch_Ogolne_CRM_Zgoda_Email.Size = New System.Drawing.Size(710, 17)
        Me.ch_Ogolne_CRM_Zgoda_Email.TabIndex = 0
        Me.ch_Ogolne_CRM_Zgoda_Email.Text = "Czy brać pod uwagę zgodę na otrzymywanie poczy elektronicznej w danych kontrahenta, sekcja CRM (brak zgody powstrzymuje wszystkie maile)"
        Me.ch_Ogolne_CRM_Zgoda_Email.UseVisualStyleBackColor = True
        '
        'tb_KSEF
        '
        Me.tb_KSEF.BackColor = System.Drawing.Color.LightYellow
        Me.tb_KSEF.Controls.Add(Me.gr_KSEF_konfig)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_info)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_email_blad)
        Me.tb_KSEF.Controls.Add(Me.tx_KSEF_email_blad)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_email_info)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_start)
        Me.tb_KSEF.Controls.Add(Me.dt_KSEF)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_paczka)
        Me.tb_KSEF.Controls.Add(Me.num_KSEF_paczka)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_wysylka_info)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_info1)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_info2)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_offline)
        Me.tb_KSEF.Controls.Add(Me.rb_KSEF_offline_dzis)
        Me.tb_KSEF.Controls.Add(Me.rb_KSEF_offline_poprz)
        Me.tb_KSEF.Controls.Add(Me.ch_KSEF_NieWysylaj)
        Me.tb_KSEF.Controls.Add(Me.lb_KSEF_ostrzezenie)
        Me.tb_KSEF.Controls.Add(Me.ch_KSEF_Flaga_Wyslij)
        Me.tb_KSEF.Controls.Add(Me.cmb_KSEF_Flaga_Wyslij)
        Me.tb_KSEF.Controls.Add(Me.ch_KSEF_Kat_Wyslij)
        Me.tb_KSEF.Controls.Add(Me.cmb_KSEF_Kat_Wyslij)
        Me.tb_KSEF.Location = New System.Drawing.Point(4, 22)
        Me.tb_KSEF.Name = "tb_KSEF"
        Me.tb_KSEF.Size = New System.Drawing.Size(1135, 720)
        Me.tb_KSEF.TabIndex = 7
        Me.tb_KSEF.Text = "Wysyłka KSeF"
        '
        'gr_KSEF_konfig
        '
        Me.gr_KSEF_konfig.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_KSEF_konfig.Controls.Add(Me.bt_KSEF_Zapisz)
        Me.gr_KSEF_konfig.Controls.Add(Me.bt_KSEF_Anuluj)
        Me.gr_KSEF_konfig.Location = New System.Drawing.Point(990, 514)
        Me.gr_KSEF_konfig.Name = "gr_KSEF_konfig"
        Me.gr_KSEF_konfig.Size = New System.Drawing.Size(124, 116)
        Me.gr_KSEF_konfig.TabIndex = 20
        Me.gr_KSEF_konfig.TabStop = False
        Me.gr_KSEF_konfig.Text = "Konfiguracja"
        '
        'bt_KSEF_Zapisz
        '
        Me.bt_KSEF_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_KSEF_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_KSEF_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_KSEF_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_KSEF_Zapisz.Name = "bt_KSEF_Zapisz"
        Me.bt_KSEF_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_KSEF_Zapisz.TabIndex = 0
        Me.bt_KSEF_Zapisz.Text = "&Zapisz"
        Me.bt_KSEF_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_KSEF_Anuluj
        '
        Me.bt_KSEF_Anuluj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_KSEF_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_KSEF_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_KSEF_Anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_KSEF_Anuluj.Name = "bt_KSEF_Anuluj"
        Me.bt_KSEF_Anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_KSEF_Anuluj.TabIndex = 1
        Me.bt_KSEF_Anuluj.Text = "&Anuluj"
        Me.bt_KSEF_Anuluj.UseVisualStyleBackColor = True
        '
        'lb_KSEF_info
        '
        Me.lb_KSEF_info.AutoSize = True
        Me.lb_KSEF_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_KSEF_info.ForeColor = System.Drawing.Color.DarkBlue
        Me.lb_KSEF_info.Location = New System.Drawing.Point(8, 8)
        Me.lb_KSEF_info.Name = "lb_KSEF_info"
        Me.lb_KSEF_info.Size = New System.Drawing.Size(391, 13)
        Me.lb_KSEF_info.TabIndex = 0
        Me.lb_KSEF_info.Text = "Ustawienia wysyłki e-Faktur do Krajowego Systemu e-Faktur (KSeF)"
        '
        'lb_KSEF_email_blad
        '
        Me.lb_KSEF_email_blad.AutoSize = True
        Me.lb_KSEF_email_blad.Location = New System.Drawing.Point(8, 35)
        Me.lb_KSEF_email_blad.Name = "lb_KSEF_email_blad"
        Me.lb_KSEF_email_blad.Size = New System.Drawing.Size(283, 13)
        Me.lb_KSEF_email_blad.TabIndex = 1
        Me.lb_KSEF_email_blad.Text = "Konto E-mail do powiadomień o błędach wysyłki do KSeF:"
        '
        'lb_KSEF_email_info
        '
        Me.lb_KSEF_email_info.AutoSize = True
        Me.lb_KSEF_email_info.ForeColor = System.Drawing.Color.Gray
        Me.lb_KSEF_email_info.Location = New System.Drawing.Point(771, 35)
        Me.lb_KSEF_email_info.Name = "lb_KSEF_email_info"
        Me.lb_KSEF_email_info.Size = New System.Drawing.Size(279, 26)
        Me.lb_KSEF_email_info.TabIndex = 3
        Me.lb_KSEF_email_info.Text = "UWAGA ! To są dodatkowe powiadomienia, " & vbCrLf & "I tak będzie wysłany log na adres ogólny do powiadomień"
        '
        'lb_KSEF_start
        '
        Me.lb_KSEF_start.AutoSize = True
        Me.lb_KSEF_start.Location = New System.Drawing.Point(8, 63)
        Me.lb_KSEF_start.Name = "lb_KSEF_start"
        Me.lb_KSEF_start.Size = New System.Drawing.Size(156, 13)
        Me.lb_KSEF_start.TabIndex = 4
        Me.lb_KSEF_start.Text = "Obsługa wysyłki KSeF od dnia:"
        '
        'dt_KSEF
        '
        Me.dt_KSEF.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dt_KSEF.Location = New System.Drawing.Point(330, 60)
        Me.dt_KSEF.Name = "dt_KSEF"
        Me.dt_KSEF.Size = New System.Drawing.Size(95, 20)
        Me.dt_KSEF.TabIndex = 5
        '
        'lb_KSEF_paczka
        '
        Me.lb_KSEF_paczka.AutoSize = True
        Me.lb_KSEF_paczka.Location = New System.Drawing.Point(8, 91)
        Me.lb_KSEF_paczka.Name = "lb_KSEF_paczka"
        Me.lb_KSEF_paczka.Size = New System.Drawing.Size(319, 13)
        Me.lb_KSEF_paczka.TabIndex = 6
        Me.lb_KSEF_paczka.Text = "Zbiorcza wysyłka faktur do KSeF — liczba dokumentów w paczce:"
        '
        'lb_KSEF_wysylka_info
        '
        Me.lb_KSEF_wysylka_info.AutoSize = True
        Me.lb_KSEF_wysylka_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_KSEF_wysylka_info.Location = New System.Drawing.Point(8, 125)
        Me.lb_KSEF_wysylka_info.Name = "lb_KSEF_wysylka_info"
        Me.lb_KSEF_wysylka_info.Size = New System.Drawing.Size(296, 13)
        Me.lb_KSEF_wysylka_info.TabIndex = 8
        Me.lb_KSEF_wysylka_info.Text = "Wysyłaj e-Faktury do Krajowego Systemu e-Faktur:"
        '
        'lb_KSEF_info1
        '
        Me.lb_KSEF_info1.AutoSize = True
        Me.lb_KSEF_info1.Location = New System.Drawing.Point(25, 145)
        Me.lb_KSEF_info1.Name = "lb_KSEF_info1"
        Me.lb_KSEF_info1.Size = New System.Drawing.Size(273, 13)
        Me.lb_KSEF_info1.TabIndex = 9
        Me.lb_KSEF_info1.Text = "Wysyłaj faktury wystawione w dniu wykonania automatu"
        '
        'lb_KSEF_info2
        '
        Me.lb_KSEF_info2.AutoSize = True
        Me.lb_KSEF_info2.Location = New System.Drawing.Point(25, 163)
        Me.lb_KSEF_info2.Name = "lb_KSEF_info2"
        Me.lb_KSEF_info2.Size = New System.Drawing.Size(195, 13)
        Me.lb_KSEF_info2.TabIndex = 10
        Me.lb_KSEF_info2.Text = "Faktury awaryjne po zakończeniu awarii"
        '
        'lb_KSEF_offline
        '
        Me.lb_KSEF_offline.AutoSize = True
        Me.lb_KSEF_offline.Location = New System.Drawing.Point(8, 188)
        Me.lb_KSEF_offline.Name = "lb_KSEF_offline"
        Me.lb_KSEF_offline.Size = New System.Drawing.Size(146, 13)
        Me.lb_KSEF_offline.TabIndex = 11
        Me.lb_KSEF_offline.Text = "Faktury offline24 wystawione:"
        '
        'rb_KSEF_offline_dzis
        '
        Me.rb_KSEF_offline_dzis.AutoSize = True
        Me.rb_KSEF_offline_dzis.Checked = True
        Me.rb_KSEF_offline_dzis.Location = New System.Drawing.Point(330, 185)
        Me.rb_KSEF_offline_dzis.Name = "rb_KSEF_offline_dzis"
        Me.rb_KSEF_offline_dzis.Size = New System.Drawing.Size(157, 17)
        Me.rb_KSEF_offline_dzis.TabIndex = 12
        Me.rb_KSEF_offline_dzis.TabStop = True
        Me.rb_KSEF_offline_dzis.Text = "w dniu wykonania automatu"
        Me.rb_KSEF_offline_dzis.UseVisualStyleBackColor = True
        '
        'rb_KSEF_offline_poprz
        '
        Me.rb_KSEF_offline_poprz.AutoSize = True
        Me.rb_KSEF_offline_poprz.Location = New System.Drawing.Point(560, 185)
        Me.rb_KSEF_offline_poprz.Name = "rb_KSEF_offline_poprz"
        Me.rb_KSEF_offline_poprz.Size = New System.Drawing.Size(135, 17)
        Me.rb_KSEF_offline_poprz.TabIndex = 13
        Me.rb_KSEF_offline_poprz.Text = "w dniu poprzedzającym"
        Me.rb_KSEF_offline_poprz.UseVisualStyleBackColor = True
        '
        'ch_KSEF_NieWysylaj
        '
        Me.ch_KSEF_NieWysylaj.AutoSize = True
        Me.ch_KSEF_NieWysylaj.Checked = True
        Me.ch_KSEF_NieWysylaj.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_KSEF_NieWysylaj.Location = New System.Drawing.Point(8, 213)
        Me.ch_KSEF_NieWysylaj.Name = "ch_KSEF_NieWysylaj"
        Me.ch_KSEF_NieWysylaj.Size = New System.Drawing.Size(275, 17)
        Me.ch_KSEF_NieWysylaj.TabIndex = 14
        Me.ch_KSEF_NieWysylaj.Text = "Nie wysyłaj faktur z przekroczonym terminem wysyłki"
        Me.ch_KSEF_NieWysylaj.UseVisualStyleBackColor = True
        '
        'lb_KSEF_ostrzezenie
        '
        Me.lb_KSEF_ostrzezenie.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_KSEF_ostrzezenie.ForeColor = System.Drawing.Color.Red
        Me.lb_KSEF_ostrzezenie.Location = New System.Drawing.Point(299, 213)
        Me.lb_KSEF_ostrzezenie.Name = "lb_KSEF_ostrzezenie"
        Me.lb_KSEF_ostrzezenie.Size = New System.Drawing.Size(650, 17)
        Me.lb_KSEF_ostrzezenie.TabIndex = 15
        Me.lb_KSEF_ostrzezenie.Text = "Uwaga: wysyłanie faktur z przekroczonym terminem wysyłki może narazić na sankcje karno-skarbowe!"
        Me.lb_KSEF_ostrzezenie.Visible = False
        '
        'ch_KSEF_Flaga_Wyslij
        '
        Me.ch_KSEF_Flaga_Wyslij.AutoSize = True
        Me.ch_KSEF_Flaga_Wyslij.Location = New System.Drawing.Point(8, 241)
        Me.ch_KSEF_Flaga_Wyslij.Name = "ch_KSEF_Flaga_Wyslij"
        Me.ch_KSEF_Flaga_Wyslij.Size = New System.Drawing.Size(240, 17)
        Me.ch_KSEF_Flaga_Wyslij.TabIndex = 16
        Me.ch_KSEF_Flaga_Wyslij.Text = "Wysyłaj tylko dokumenty oznaczone FLAGĄ:"
        Me.ch_KSEF_Flaga_Wyslij.UseVisualStyleBackColor = True
        '
        'cmb_KSEF_Flaga_Wyslij
        '
        Me.cmb_KSEF_Flaga_Wyslij.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_KSEF_Flaga_Wyslij.Enabled = False
        Me.cmb_KSEF_Flaga_Wyslij.FormattingEnabled = True
        Me.cmb_KSEF_Flaga_Wyslij.Location = New System.Drawing.Point(330, 239)
        Me.cmb_KSEF_Flaga_Wyslij.Name = "cmb_KSEF_Flaga_Wyslij"
        Me.cmb_KSEF_Flaga_Wyslij.Size = New System.Drawing.Size(428, 21)
        Me.cmb_KSEF_Flaga_Wyslij.TabIndex = 17
        '
        'ch_KSEF_Kat_Wyslij
        '
        Me.ch_KSEF_Kat_Wyslij.AutoSize = True
        Me.ch_KSEF_Kat_Wyslij.Location = New System.Drawing.Point(8, 266)
        Me.ch_KSEF_Kat_Wyslij.Name = "ch_KSEF_Kat_Wyslij"
        Me.ch_KSEF_Kat_Wyslij.Size = New System.Drawing.Size(217, 17)
        Me.ch_KSEF_Kat_Wyslij.TabIndex = 18
        Me.ch_KSEF_Kat_Wyslij.Text = "Wysyłaj tylko dokumenty o KATEGORII:"
        Me.ch_KSEF_Kat_Wyslij.UseVisualStyleBackColor = True
        '
        'cmb_KSEF_Kat_Wyslij
        '
        Me.cmb_KSEF_Kat_Wyslij.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_KSEF_Kat_Wyslij.Enabled = False
        Me.cmb_KSEF_Kat_Wyslij.FormattingEnabled = True
        Me.cmb_KSEF_Kat_Wyslij.Location = New System.Drawing.Point(330, 264)
        Me.cmb_KSEF_Kat_Wyslij.Name = "cmb_KSEF_Kat_Wyslij"
        Me.cmb_KSEF_Kat_Wyslij.Size = New System.Drawing.Size(428, 21)
        Me.cmb_KSEF_Kat_Wyslij.TabIndex = 19
        '
        'tb_FS
        '
        Me.tb_FS.BackColor = System.Drawing.Color.Ivory
        Me.tb_FS.Controls.Add(Me.lb_FS_PominDomeny)
        Me.tb_FS.Controls.Add(Me.tx_FS_PominDomeny)
        Me.tb_FS.Controls.Add(Me.ch_FS_PominDomeny)
        Me.tb_FS.Controls.Add(Me.ch_FS_NrFakturyPlik)
        Me.tb_FS.Controls.Add(Me.ch_FS_KSEF)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_Komp)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_Komp)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_Komp)
        Me.tb_FS.Controls.Add(Me.ch_FS_NieLaczDokumentow)
        Me.tb_FS.Controls.Add(Me.lb_FS_Email)
        Me.tb_FS.Controls.Add(Me.lk_FS_Email)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_WZV)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_WZV)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_WZV)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_WZ)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_WZ)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_WZ)
        Me.tb_FS.Controls.Add(Me.lk_FS_zapisz_html_pdf)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_PAI)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_PAI)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_PAI)
        Me.tb_FS.Controls.Add(Me.ch_FS_OdbiorcaFS)
        Me.tb_FS.Controls.Add(Me.lb_FS_ZgodaEfaktura)
        Me.tb_FS.Controls.Add(Me.ch_FS_ZgodaEfaktura)
        Me.tb_FS.Controls.Add(Me.cmb_FS_Kat_Wyslij)
        Me.tb_FS.Controls.Add(Me.ch_FS_Kat_Wyslij)
        Me.tb_FS.Controls.Add(Me.cmb_FS_Flaga_Wyslij)
        Me.tb_FS.Controls.Add(Me.ch_FS_Flaga_Wyslij)
        Me.tb_FS.Controls.Add(Me.gr_Konfig)
        Me.tb_FS.Controls.Add(Me.Label11)
        Me.tb_FS.Controls.Add(Me.ch_FS_PotwierdzeniePrzeczytania)
        Me.tb_FS.Controls.Add(Me.dgv_dok_FS)
        Me.tb_FS.Controls.Add(Me.bt_fs_wz_reguly)
        Me.tb_FS.Controls.Add(Me.ch_FS_FlagaKomentarz)
        Me.tb_FS.Controls.Add(Me.ch_FS_powtorzwysylke_blad)
        Me.tb_FS.Controls.Add(Me.Label6)
        Me.tb_FS.Controls.Add(Me.lk_FS_WybierzDokumenty)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_FS_zalN)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_FSzal)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_FS)
        Me.tb_FS.Controls.Add(Me.lb_FS_wz_KFS)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_KFS)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_KFS)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_FS_zalN)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_FS_zalN)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_FSzal)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_FSzal)
        Me.tb_FS.Controls.Add(Me.cmb_FS_wz_FS)
        Me.tb_FS.Controls.Add(Me.ch_FS_wz_FS)
        Me.tb_FS.Controls.Add(Me.cmb_FS_Cecha_Wysji_FS)
        Me.tb_FS.Controls.Add(Me.ch_FS_Cecha_Wysji_FS)
        Me.tb_FS.Controls.Add(Me.tx_FS_Kopia_email)
        Me.tb_FS.Controls.Add(Me.ch_FS_Kopia_email)
        Me.tb_FS.Controls.Add(Me.bt_FS_zapisz_html_pdf)
        Me.tb_FS.Controls.Add(Me.tx_FS_zapisz_html_pdf)
        Me.tb_FS.Controls.Add(Me.ch_FS_zapisz_html_pdf)
        Me.tb_FS.Controls.Add(Me.cmb_FS_PoleWlasne_Email)
        Me.tb_FS.Controls.Add(Me.ch_FS_PoleWlasne_Email)
        Me.tb_FS.Controls.Add(Me.cmb_FS_Flaga)
        Me.tb_FS.Controls.Add(Me.ch_FS_Flaga)
        Me.tb_FS.Controls.Add(Me.Label18)
        Me.tb_FS.Controls.Add(Me.ch_FS_EmailGlowny)
        Me.tb_FS.Controls.Add(Me.lk_FS_magazyny)
        Me.tb_FS.Controls.Add(Me.Label19)
        Me.tb_FS.Controls.Add(Me.dt_FS)
        Me.tb_FS.Controls.Add(Me.bt_FS_PodgladHTML)
        Me.tb_FS.Controls.Add(Me.bt_FS_Usun)
        Me.tb_FS.Controls.Add(Me.bt_FS_Popraw)
        Me.tb_FS.Controls.Add(Me.bt_FS_Dodaj)
        Me.tb_FS.Controls.Add(Me.bt_FS_email_testowy)
        Me.tb_FS.Location = New System.Drawing.Point(4, 22)
        Me.tb_FS.Name = "tb_FS"
        Me.tb_FS.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_FS.Size = New System.Drawing.Size(1135, 720)
        Me.tb_FS.TabIndex = 1
        Me.tb_FS.Text = "Wysyłka Dokumentów Sprzedaży"
        '
        'lb_FS_PominDomeny
        '
        Me.lb_FS_PominDomeny.AutoSize = True
        Me.lb_FS_PominDomeny.Enabled = False
        Me.lb_FS_PominDomeny.Location = New System.Drawing.Point(749, 470)
        Me.lb_FS_PominDomeny.Name = "lb_FS_PominDomeny"
        Me.lb_FS_PominDomeny.Size = New System.Drawing.Size(191, 13)
        Me.lb_FS_PominDomeny.TabIndex = 60
        Me.lb_FS_PominDomeny.Text = "Domeny podawać proszę po przecinku"
        '
        'tx_FS_PominDomeny
        '
        Me.tx_FS_PominDomeny.Enabled = False
        Me.tx_FS_PominDomeny.Location = New System.Drawing.Point(302, 467)
        Me.tx_FS_PominDomeny.MaxLength = 240
        Me.tx_FS_PominDomeny.Name = "tx_FS_PominDomeny"
        Me.tx_FS_PominDomeny.Size = New System.Drawing.Size(429, 20)
        Me.tx_FS_PominDomeny.TabIndex = 59
        '
        'ch_FS_PominDomeny
        '
        Me.ch_FS_PominDomeny.AutoSize = True
        Me.ch_FS_PominDomeny.Location = New System.Drawing.Point(9, 469)
        Me.ch_FS_PominDomeny.Name = "ch_FS_PominDomeny"
        Me.ch_FS_PominDomeny.Size = New System.Drawing.Size(173, 17)
        Me.ch_FS_PominDomeny.TabIndex = 58
        Me.ch_FS_PominDomeny.Text = "Pomiń wysyłkę mail dla domen:"
        Me.ch_FS_PominDomeny.UseVisualStyleBackColor = True
        '
        'ch_FS_NrFakturyPlik
        '
        Me.ch_FS_NrFakturyPlik.AutoSize = True
        Me.ch_FS_NrFakturyPlik.Location = New System.Drawing.Point(879, 115)
        Me.ch_FS_NrFakturyPlik.Name = "ch_FS_NrFakturyPlik"
        Me.ch_FS_NrFakturyPlik.Size = New System.Drawing.Size(218, 17)
        Me.ch_FS_NrFakturyPlik.TabIndex = 17
        Me.ch_FS_NrFakturyPlik.Text = "Dodaj nr faktury do nazwy pliku eksportu"
        Me.ch_FS_NrFakturyPlik.UseVisualStyleBackColor = True
        '
        'ch_FS_KSEF
        '
        Me.ch_FS_KSEF.AutoSize = True
        Me.ch_FS_KSEF.Enabled = False
        Me.ch_FS_KSEF.Location = New System.Drawing.Point(752, 175)
        Me.ch_FS_KSEF.Name = "ch_FS_KSEF"
        Me.ch_FS_KSEF.Size = New System.Drawing.Size(358, 17)
        Me.ch_FS_KSEF.TabIndex = 24
        Me.ch_FS_KSEF.Text = "Wysyłaj tylko dokumenty wysłane do KSeF oraz niepodlegające KSeF"
        Me.ch_FS_KSEF.UseVisualStyleBackColor = True
        '
        'lb_FS_wz_Komp
        '
        Me.lb_FS_wz_Komp.AutoSize = True
        Me.lb_FS_wz_Komp.Location = New System.Drawing.Point(749, 393)
        Me.lb_FS_wz_Komp.Name = "lb_FS_wz_Komp"
        Me.lb_FS_wz_Komp.Size = New System.Drawing.Size(267, 13)
        Me.lb_FS_wz_Komp.TabIndex = 51
        Me.lb_FS_wz_Komp.Text = "Użyty będzie wzorzec domyślny programu (wewnętrzny)"
        '
        'ch_FS_wz_Komp
        '
        Me.ch_FS_wz_Komp.AutoSize = True
        Me.ch_FS_wz_Komp.Location = New System.Drawing.Point(9, 392)
        Me.ch_FS_wz_Komp.Name = "ch_FS_wz_Komp"
        Me.ch_FS_wz_Komp.Size = New System.Drawing.Size(187, 17)
        Me.ch_FS_wz_Komp.TabIndex = 49
        Me.ch_FS_wz_Komp.Text = "Wzorzec wydruku dla Kompensat:"
        Me.ch_FS_wz_Komp.UseVisualStyleBackColor = True
        '
        'cmb_FS_wz_Komp
        '
        Me.cmb_FS_wz_Komp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_Komp.Enabled = False
        Me.cmb_FS_wz_Komp.FormattingEnabled = True
        Me.cmb_FS_wz_Komp.Location = New System.Drawing.Point(302, 390)
        Me.cmb_FS_wz_Komp.Name = "cmb_FS_wz_Komp"
        Me.cmb_FS_wz_Komp.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_Komp.TabIndex = 50
        '
        'ch_FS_NieLaczDokumentow
        '
        Me.ch_FS_NieLaczDokumentow.AutoSize = True
        Me.ch_FS_NieLaczDokumentow.Location = New System.Drawing.Point(794, 444)
        Me.ch_FS_NieLaczDokumentow.Name = "ch_FS_NieLaczDokumentow"
        Me.ch_FS_NieLaczDokumentow.Size = New System.Drawing.Size(235, 17)
        Me.ch_FS_NieLaczDokumentow.TabIndex = 57
        Me.ch_FS_NieLaczDokumentow.Text = "Wysyłaj każdy dokument jako osobny e-mail"
        Me.ch_FS_NieLaczDokumentow.UseVisualStyleBackColor = True
        '
        'lb_FS_Email
        '
        Me.lb_FS_Email.AutoSize = True
        Me.lb_FS_Email.Location = New System.Drawing.Point(6, 39)
        Me.lb_FS_Email.Name = "lb_FS_Email"
        Me.lb_FS_Email.Size = New System.Drawing.Size(165, 13)
        Me.lb_FS_Email.TabIndex = 2
        Me.lb_FS_Email.Text = "Konto E-mail do realizacji wysyłki:"
        '
        'lk_FS_Email
        '
        Me.lk_FS_Email.AutoSize = True
        Me.lk_FS_Email.LinkColor = System.Drawing.Color.Black
        Me.lk_FS_Email.Location = New System.Drawing.Point(259, 39)
        Me.lk_FS_Email.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_FS_Email.Name = "lk_FS_Email"
        Me.lk_FS_Email.Size = New System.Drawing.Size(104, 13)
        Me.lk_FS_Email.TabIndex = 3
        Me.lk_FS_Email.TabStop = True
        Me.lk_FS_Email.Text = "Wybierz Konto Email"
        '
        'ch_FS_wz_WZV
        '
        Me.ch_FS_wz_WZV.AutoSize = True
        Me.ch_FS_wz_WZV.Location = New System.Drawing.Point(8, 367)
        Me.ch_FS_wz_WZV.Name = "ch_FS_wz_WZV"
        Me.ch_FS_wz_WZV.Size = New System.Drawing.Size(268, 17)
        Me.ch_FS_wz_WZV.TabIndex = 46
        Me.ch_FS_wz_WZV.Text = "Wzorzec wydruku dla Wydań zewnętrznych z VAT:"
        Me.ch_FS_wz_WZV.UseVisualStyleBackColor = True
        '
        'lb_FS_wz_WZV
        '
        Me.lb_FS_wz_WZV.AutoSize = True
        Me.lb_FS_wz_WZV.Location = New System.Drawing.Point(749, 368)
        Me.lb_FS_wz_WZV.Name = "lb_FS_wz_WZV"
        Me.lb_FS_wz_WZV.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_WZV.TabIndex = 48
        Me.lb_FS_wz_WZV.Text = "Użyty będzie wzorzec domyślny"
        '
        'cmb_FS_wz_WZV
        '
        Me.cmb_FS_wz_WZV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_WZV.Enabled = False
        Me.cmb_FS_wz_WZV.FormattingEnabled = True
        Me.cmb_FS_wz_WZV.Location = New System.Drawing.Point(302, 365)
        Me.cmb_FS_wz_WZV.Name = "cmb_FS_wz_WZV"
        Me.cmb_FS_wz_WZV.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_WZV.TabIndex = 47
        '
        'ch_FS_wz_WZ
        '
        Me.ch_FS_wz_WZ.AutoSize = True
        Me.ch_FS_wz_WZ.Location = New System.Drawing.Point(9, 342)
        Me.ch_FS_wz_WZ.Name = "ch_FS_wz_WZ"
        Me.ch_FS_wz_WZ.Size = New System.Drawing.Size(238, 17)
        Me.ch_FS_wz_WZ.TabIndex = 43
        Me.ch_FS_wz_WZ.Text = "Wzorzec wydruku dla Wydań Zewnętrznych:"
        Me.ch_FS_wz_WZ.UseVisualStyleBackColor = True
        '
        'lb_FS_wz_WZ
        '
        Me.lb_FS_wz_WZ.AutoSize = True
        Me.lb_FS_wz_WZ.Location = New System.Drawing.Point(749, 343)
        Me.lb_FS_wz_WZ.Name = "lb_FS_wz_WZ"
        Me.lb_FS_wz_WZ.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_WZ.TabIndex = 45
        Me.lb_FS_wz_WZ.Text = "Użyty będzie wzorzec domyślny"
        '
        'cmb_FS_wz_WZ
        '
        Me.cmb_FS_wz_WZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_WZ.Enabled = False
        Me.cmb_FS_wz_WZ.FormattingEnabled = True
        Me.cmb_FS_wz_WZ.Location = New System.Drawing.Point(303, 340)
        Me.cmb_FS_wz_WZ.Name = "cmb_FS_wz_WZ"
        Me.cmb_FS_wz_WZ.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_WZ.TabIndex = 44
        '
        'lk_FS_zapisz_html_pdf
        '
        Me.lk_FS_zapisz_html_pdf.AutoSize = True
        Me.lk_FS_zapisz_html_pdf.Enabled = False
        Me.lk_FS_zapisz_html_pdf.LinkColor = System.Drawing.Color.Black
        Me.lk_FS_zapisz_html_pdf.Location = New System.Drawing.Point(25, 116)
        Me.lk_FS_zapisz_html_pdf.Name = "lk_FS_zapisz_html_pdf"
        Me.lk_FS_zapisz_html_pdf.Size = New System.Drawing.Size(116, 13)
        Me.lk_FS_zapisz_html_pdf.TabIndex = 14
        Me.lk_FS_zapisz_html_pdf.TabStop = True
        Me.lk_FS_zapisz_html_pdf.Text = "Wybierz Wersję Zapisu"
        '
        'ch_FS_wz_PAI
        '
        Me.ch_FS_wz_PAI.AutoSize = True
        Me.ch_FS_wz_PAI.Location = New System.Drawing.Point(9, 317)
        Me.ch_FS_wz_PAI.Name = "ch_FS_wz_PAI"
        Me.ch_FS_wz_PAI.Size = New System.Drawing.Size(239, 17)
        Me.ch_FS_wz_PAI.TabIndex = 40
        Me.ch_FS_wz_PAI.Text = "Wzorzec wydruku dla Paragonów Imiennych:"
        Me.ch_FS_wz_PAI.UseVisualStyleBackColor = True
        '
        'lb_FS_wz_PAI
        '
        Me.lb_FS_wz_PAI.AutoSize = True
        Me.lb_FS_wz_PAI.Location = New System.Drawing.Point(749, 318)
        Me.lb_FS_wz_PAI.Name = "lb_FS_wz_PAI"
        Me.lb_FS_wz_PAI.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_PAI.TabIndex = 42
        Me.lb_FS_wz_PAI.Text = "Użyty będzie wzorzec domyślny"
        '
        'cmb_FS_wz_PAI
        '
        Me.cmb_FS_wz_PAI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_PAI.Enabled = False
        Me.cmb_FS_wz_PAI.FormattingEnabled = True
        Me.cmb_FS_wz_PAI.Location = New System.Drawing.Point(303, 315)
        Me.cmb_FS_wz_PAI.Name = "cmb_FS_wz_PAI"
        Me.cmb_FS_wz_PAI.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_PAI.TabIndex = 41
        '
        'ch_FS_OdbiorcaFS
        '
        Me.ch_FS_OdbiorcaFS.AutoSize = True
        Me.ch_FS_OdbiorcaFS.Location = New System.Drawing.Point(303, 444)
        Me.ch_FS_OdbiorcaFS.Name = "ch_FS_OdbiorcaFS"
        Me.ch_FS_OdbiorcaFS.Size = New System.Drawing.Size(485, 17)
        Me.ch_FS_OdbiorcaFS.TabIndex = 56
        Me.ch_FS_OdbiorcaFS.Text = "Przy wysyłce bierz pod uwagę odbiorcę dokumentu (jeśli brak odbiorcy, weź pod uwagę płatnika)"
        Me.ch_FS_OdbiorcaFS.UseVisualStyleBackColor = True
        '
        'lb_FS_ZgodaEfaktura
        '
        Me.lb_FS_ZgodaEfaktura.AutoSize = True
        Me.lb_FS_ZgodaEfaktura.Location = New System.Drawing.Point(771, 159)
        Me.lb_FS_ZgodaEfaktura.Name = "lb_FS_ZgodaEfaktura"
        Me.lb_FS_ZgodaEfaktura.Size = New System.Drawing.Size(243, 13)
        Me.lb_FS_ZgodaEfaktura.TabIndex = 21
        Me.lb_FS_ZgodaEfaktura.Text = "faktury elektroniczne (Kontrahenci zakładka Inne)"
        '
        'ch_FS_ZgodaEfaktura
        '
        Me.ch_FS_ZgodaEfaktura.AutoSize = True
        Me.ch_FS_ZgodaEfaktura.Location = New System.Drawing.Point(752, 140)
        Me.ch_FS_ZgodaEfaktura.Name = "ch_FS_ZgodaEfaktura"
        Me.ch_FS_ZgodaEfaktura.Size = New System.Drawing.Size(344, 17)
        Me.ch_FS_ZgodaEfaktura.TabIndex = 20
        Me.ch_FS_ZgodaEfaktura.Text = "Wysyłaj dokumenty tylko do kontrahentów, którzy wyrazili zgodę na"
        Me.ch_FS_ZgodaEfaktura.UseVisualStyleBackColor = True
        '
        'cmb_FS_Kat_Wyslij
        '
        Me.cmb_FS_Kat_Wyslij.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_Kat_Wyslij.Enabled = False
        Me.cmb_FS_Kat_Wyslij.FormattingEnabled = True
        Me.cmb_FS_Kat_Wyslij.Location = New System.Drawing.Point(303, 190)
        Me.cmb_FS_Kat_Wyslij.Name = "cmb_FS_Kat_Wyslij"
        Me.cmb_FS_Kat_Wyslij.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_Kat_Wyslij.TabIndex = 26
        '
        'ch_FS_Kat_Wyslij
        '
        Me.ch_FS_Kat_Wyslij.AutoSize = True
        Me.ch_FS_Kat_Wyslij.Location = New System.Drawing.Point(9, 192)
        Me.ch_FS_Kat_Wyslij.Name = "ch_FS_Kat_Wyslij"
        Me.ch_FS_Kat_Wyslij.Size = New System.Drawing.Size(217, 17)
        Me.ch_FS_Kat_Wyslij.TabIndex = 25
        Me.ch_FS_Kat_Wyslij.Text = "Wysyłaj tylko dokumenty o KATEGORII:"
        Me.ch_FS_Kat_Wyslij.UseVisualStyleBackColor = True
        '
        'cmb_FS_Flaga_Wyslij
        '
        Me.cmb_FS_Flaga_Wyslij.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_Flaga_Wyslij.Enabled = False
        Me.cmb_FS_Flaga_Wyslij.FormattingEnabled = True
        Me.cmb_FS_Flaga_Wyslij.Location = New System.Drawing.Point(303, 165)
        Me.cmb_FS_Flaga_Wyslij.Name = "cmb_FS_Flaga_Wyslij"
        Me.cmb_FS_Flaga_Wyslij.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_Flaga_Wyslij.TabIndex = 23
        '
        'ch_FS_Flaga_Wyslij
        '
        Me.ch_FS_Flaga_Wyslij.AutoSize = True
        Me.ch_FS_Flaga_Wyslij.Location = New System.Drawing.Point(9, 167)
        Me.ch_FS_Flaga_Wyslij.Name = "ch_FS_Flaga_Wyslij"
        Me.ch_FS_Flaga_Wyslij.Size = New System.Drawing.Size(240, 17)
        Me.ch_FS_Flaga_Wyslij.TabIndex = 22
        Me.ch_FS_Flaga_Wyslij.Text = "Wysyłaj tylko dokumenty oznaczone FLAGĄ:"
        Me.ch_FS_Flaga_Wyslij.UseVisualStyleBackColor = True
        '
        'gr_Konfig
        '
        Me.gr_Konfig.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_Konfig.Controls.Add(Me.bt_fs_Zapisz)
        Me.gr_Konfig.Controls.Add(Me.bt_fs_anuluj)
        Me.gr_Konfig.Location = New System.Drawing.Point(990, 514)
        Me.gr_Konfig.Name = "gr_Konfig"
        Me.gr_Konfig.Size = New System.Drawing.Size(124, 116)
        Me.gr_Konfig.TabIndex = 69
        Me.gr_Konfig.TabStop = False
        Me.gr_Konfig.Text = "Konfiguracja"
        '
        'bt_fs_Zapisz
        '
        Me.bt_fs_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_fs_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_fs_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_fs_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_fs_Zapisz.Name = "bt_fs_Zapisz"
        Me.bt_fs_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_fs_Zapisz.TabIndex = 0
        Me.bt_fs_Zapisz.Text = "&Zapisz"
        Me.bt_fs_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_fs_anuluj
        '
        Me.bt_fs_anuluj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_fs_anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_fs_anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_fs_anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_fs_anuluj.Name = "bt_fs_anuluj"
        Me.bt_fs_anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_fs_anuluj.TabIndex = 1
        Me.bt_fs_anuluj.Text = "&Anuluj"
        Me.bt_fs_anuluj.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label11.Location = New System.Drawing.Point(5, 498)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(437, 13)
        Me.Label11.TabIndex = 61
        Me.Label11.Text = "Wzorce Treści Email powiadomień o wystawionych dokumentach sprzedaży:"
        '
        'ch_FS_PotwierdzeniePrzeczytania
        '
        Me.ch_FS_PotwierdzeniePrzeczytania.AutoSize = True
        Me.ch_FS_PotwierdzeniePrzeczytania.Location = New System.Drawing.Point(9, 444)
        Me.ch_FS_PotwierdzeniePrzeczytania.Name = "ch_FS_PotwierdzeniePrzeczytania"
        Me.ch_FS_PotwierdzeniePrzeczytania.Size = New System.Drawing.Size(281, 17)
        Me.ch_FS_PotwierdzeniePrzeczytania.TabIndex = 55
        Me.ch_FS_PotwierdzeniePrzeczytania.Text = "Przy wysyłce E-mail proś o potwierdzenie przeczytania"
        Me.ch_FS_PotwierdzeniePrzeczytania.UseVisualStyleBackColor = True
        '
        'dgv_dok_FS
        '
        Me.dgv_dok_FS.AllowUserToAddRows = False
        Me.dgv_dok_FS.AllowUserToDeleteRows = False
        Me.dgv_dok_FS.AllowUserToOrderColumns = True
        Me.dgv_dok_FS.AllowUserToResizeRows = False
        Me.dgv_dok_FS.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgv_dok_FS.BackgroundColor = System.Drawing.Color.Ivory
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True
        Me.dgv_dok_FS.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_dok_FS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok_FS.Location = New System.Drawing.Point(8, 514)
        Me.dgv_dok_FS.MultiSelect = False
        Me.dgv_dok_FS.Name = "dgv_dok_FS"
        Me.dgv_dok_FS.ReadOnly = True
        Me.dgv_dok_FS.RowHeadersVisible = False
        Me.dgv_dok_FS.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok_FS.Size = New System.Drawing.Size(827, 198)
        Me.dgv_dok_FS.TabIndex = 62
        '
        'bt_fs_wz_reguly
        '
        Me.bt_fs_wz_reguly.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_fs_wz_reguly.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_fs_wz_reguly.Location = New System.Drawing.Point(944, 264)
        Me.bt_fs_wz_reguly.Name = "bt_fs_wz_reguly"
        Me.bt_fs_wz_reguly.Size = New System.Drawing.Size(123, 48)
        Me.bt_fs_wz_reguly.TabIndex = 68
        Me.bt_fs_wz_reguly.Text = "Zaawansowane re&guły doboru wzorców"
        Me.bt_fs_wz_reguly.UseVisualStyleBackColor = True
        '
        'ch_FS_FlagaKomentarz
        '
        Me.ch_FS_FlagaKomentarz.AutoSize = True
        Me.ch_FS_FlagaKomentarz.Enabled = False
        Me.ch_FS_FlagaKomentarz.Location = New System.Drawing.Point(752, 417)
        Me.ch_FS_FlagaKomentarz.Name = "ch_FS_FlagaKomentarz"
        Me.ch_FS_FlagaKomentarz.Size = New System.Drawing.Size(259, 17)
        Me.ch_FS_FlagaKomentarz.TabIndex = 54
        Me.ch_FS_FlagaKomentarz.Text = "Czy w komentarzu flagi podać czas/email wysyłki"
        Me.ch_FS_FlagaKomentarz.UseVisualStyleBackColor = True
        '
        'ch_FS_powtorzwysylke_blad
        '
        Me.ch_FS_powtorzwysylke_blad.AutoSize = True
        Me.ch_FS_powtorzwysylke_blad.Location = New System.Drawing.Point(752, 194)
        Me.ch_FS_powtorzwysylke_blad.Name = "ch_FS_powtorzwysylke_blad"
        Me.ch_FS_powtorzwysylke_blad.Size = New System.Drawing.Size(362, 17)
        Me.ch_FS_powtorzwysylke_blad.TabIndex = 27
        Me.ch_FS_powtorzwysylke_blad.Text = "W przypadku błędu powtórz wysyłkę dokumentu w nastepnych dniach"
        Me.ch_FS_powtorzwysylke_blad.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(739, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(119, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Wysyłka dokumentów: "
        '
        'lk_FS_WybierzDokumenty
        '
        Me.lk_FS_WybierzDokumenty.AutoSize = True
        Me.lk_FS_WybierzDokumenty.LinkColor = System.Drawing.Color.Black
        Me.lk_FS_WybierzDokumenty.Location = New System.Drawing.Point(864, 67)
        Me.lk_FS_WybierzDokumenty.MaximumSize = New System.Drawing.Size(261, 13)
        Me.lk_FS_WybierzDokumenty.Name = "lk_FS_WybierzDokumenty"
        Me.lk_FS_WybierzDokumenty.Size = New System.Drawing.Size(102, 13)
        Me.lk_FS_WybierzDokumenty.TabIndex = 9
        Me.lk_FS_WybierzDokumenty.TabStop = True
        Me.lk_FS_WybierzDokumenty.Text = "Wybierz Dokumenty"
        '
        'lb_FS_wz_FS_zalN
        '
        Me.lb_FS_wz_FS_zalN.AutoSize = True
        Me.lb_FS_wz_FS_zalN.Location = New System.Drawing.Point(749, 268)
        Me.lb_FS_wz_FS_zalN.Name = "lb_FS_wz_FS_zalN"
        Me.lb_FS_wz_FS_zalN.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_FS_zalN.TabIndex = 36
        Me.lb_FS_wz_FS_zalN.Text = "Użyty będzie wzorzec domyślny"
        '
        'lb_FS_wz_FSzal
        '
        Me.lb_FS_wz_FSzal.AutoSize = True
        Me.lb_FS_wz_FSzal.Location = New System.Drawing.Point(749, 243)
        Me.lb_FS_wz_FSzal.Name = "lb_FS_wz_FSzal"
        Me.lb_FS_wz_FSzal.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_FSzal.TabIndex = 33
        Me.lb_FS_wz_FSzal.Text = "Użyty będzie wzorzec domyślny"
        '
        'lb_FS_wz_FS
        '
        Me.lb_FS_wz_FS.AutoSize = True
        Me.lb_FS_wz_FS.Location = New System.Drawing.Point(749, 218)
        Me.lb_FS_wz_FS.Name = "lb_FS_wz_FS"
        Me.lb_FS_wz_FS.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_FS.TabIndex = 30
        Me.lb_FS_wz_FS.Text = "Użyty będzie wzorzec domyślny"
        '
        'lb_FS_wz_KFS
        '
        Me.lb_FS_wz_KFS.AutoSize = True
        Me.lb_FS_wz_KFS.Location = New System.Drawing.Point(749, 293)
        Me.lb_FS_wz_KFS.Name = "lb_FS_wz_KFS"
        Me.lb_FS_wz_KFS.Size = New System.Drawing.Size(155, 13)
        Me.lb_FS_wz_KFS.TabIndex = 39
        Me.lb_FS_wz_KFS.Text = "Użyty będzie wzorzec domyślny"
        '
        'cmb_FS_wz_KFS
        '
        Me.cmb_FS_wz_KFS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_KFS.Enabled = False
        Me.cmb_FS_wz_KFS.FormattingEnabled = True
        Me.cmb_FS_wz_KFS.Location = New System.Drawing.Point(303, 290)
        Me.cmb_FS_wz_KFS.Name = "cmb_FS_wz_KFS"
        Me.cmb_FS_wz_KFS.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_KFS.TabIndex = 38
        '
        'ch_FS_wz_KFS
        '
        Me.ch_FS_wz_KFS.AutoSize = True
        Me.ch_FS_wz_KFS.Location = New System.Drawing.Point(9, 292)
        Me.ch_FS_wz_KFS.Name = "ch_FS_wz_KFS"
        Me.ch_FS_wz_KFS.Size = New System.Drawing.Size(245, 17)
        Me.ch_FS_wz_KFS.TabIndex = 37
        Me.ch_FS_wz_KFS.Text = "Wzorzec wydruku dla Korekt faktur sprzedaży:"
        Me.ch_FS_wz_KFS.UseVisualStyleBackColor = True
        '
        'cmb_FS_wz_FS_zalN
        '
        Me.cmb_FS_wz_FS_zalN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_FS_zalN.Enabled = False
        Me.cmb_FS_wz_FS_zalN.FormattingEnabled = True
        Me.cmb_FS_wz_FS_zalN.Location = New System.Drawing.Point(303, 265)
        Me.cmb_FS_wz_FS_zalN.Name = "cmb_FS_wz_FS_zalN"
        Me.cmb_FS_wz_FS_zalN.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_FS_zalN.TabIndex = 35
        '
        'ch_FS_wz_FS_zalN
        '
        Me.ch_FS_wz_FS_zalN.AutoSize = True
        Me.ch_FS_wz_FS_zalN.Location = New System.Drawing.Point(9, 267)
        Me.ch_FS_wz_FS_zalN.Name = "ch_FS_wz_FS_zalN"
        Me.ch_FS_wz_FS_zalN.Size = New System.Drawing.Size(270, 17)
        Me.ch_FS_wz_FS_zalN.TabIndex = 34
        Me.ch_FS_wz_FS_zalN.Text = "Wzorzec wydruku dla Faktur zaliczkowych nowych:"
        Me.ch_FS_wz_FS_zalN.UseVisualStyleBackColor = True
        '
        'cmb_FS_wz_FSzal
        '
        Me.cmb_FS_wz_FSzal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_FSzal.Enabled = False
        Me.cmb_FS_wz_FSzal.FormattingEnabled = True
        Me.cmb_FS_wz_FSzal.Location = New System.Drawing.Point(303, 240)
        Me.cmb_FS_wz_FSzal.Name = "cmb_FS_wz_FSzal"
        Me.cmb_FS_wz_FSzal.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_FSzal.TabIndex = 32
        '
        'ch_FS_wz_FSzal
        '
        Me.ch_FS_wz_FSzal.AutoSize = True
        Me.ch_FS_wz_FSzal.Location = New System.Drawing.Point(9, 242)
        Me.ch_FS_wz_FSzal.Name = "ch_FS_wz_FSzal"
        Me.ch_FS_wz_FSzal.Size = New System.Drawing.Size(230, 17)
        Me.ch_FS_wz_FSzal.TabIndex = 31
        Me.ch_FS_wz_FSzal.Text = "Wzorzec wydruku dla Faktur zaliczkowych:"
        Me.ch_FS_wz_FSzal.UseVisualStyleBackColor = True
        '
        'cmb_FS_wz_FS
        '
        Me.cmb_FS_wz_FS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_wz_FS.Enabled = False
        Me.cmb_FS_wz_FS.FormattingEnabled = True
        Me.cmb_FS_wz_FS.Location = New System.Drawing.Point(303, 215)
        Me.cmb_FS_wz_FS.Name = "cmb_FS_wz_FS"
        Me.cmb_FS_wz_FS.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_wz_FS.TabIndex = 29
        '
        'ch_FS_wz_FS
        '
        Me.ch_FS_wz_FS.AutoSize = True
        Me.ch_FS_wz_FS.Location = New System.Drawing.Point(9, 217)
        Me.ch_FS_wz_FS.Name = "ch_FS_wz_FS"
        Me.ch_FS_wz_FS.Size = New System.Drawing.Size(164, 17)
        Me.ch_FS_wz_FS.TabIndex = 28
        Me.ch_FS_wz_FS.Text = "Wzorzec wydruku dla Faktur:"
        Me.ch_FS_wz_FS.UseVisualStyleBackColor = True
        '
        'cmb_FS_Cecha_Wysji_FS
        '
        Me.cmb_FS_Cecha_Wysji_FS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_Cecha_Wysji_FS.Enabled = False
        Me.cmb_FS_Cecha_Wysji_FS.FormattingEnabled = True
        Me.cmb_FS_Cecha_Wysji_FS.Location = New System.Drawing.Point(303, 140)
        Me.cmb_FS_Cecha_Wysji_FS.Name = "cmb_FS_Cecha_Wysji_FS"
        Me.cmb_FS_Cecha_Wysji_FS.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_Cecha_Wysji_FS.TabIndex = 19
        '
        'ch_FS_Cecha_Wysji_FS
        '
        Me.ch_FS_Cecha_Wysji_FS.AutoSize = True
        Me.ch_FS_Cecha_Wysji_FS.Location = New System.Drawing.Point(9, 142)
        Me.ch_FS_Cecha_Wysji_FS.Name = "ch_FS_Cecha_Wysji_FS"
        Me.ch_FS_Cecha_Wysji_FS.Size = New System.Drawing.Size(278, 17)
        Me.ch_FS_Cecha_Wysji_FS.TabIndex = 18
        Me.ch_FS_Cecha_Wysji_FS.Text = "Wysyłaj dokumenty tylko do kontrahentów z CECHĄ:"
        Me.ch_FS_Cecha_Wysji_FS.UseVisualStyleBackColor = True
        '
        'tx_FS_Kopia_email
        '
        Me.tx_FS_Kopia_email.Enabled = False
        Me.tx_FS_Kopia_email.Location = New System.Drawing.Point(451, 63)
        Me.tx_FS_Kopia_email.MaxLength = 240
        Me.tx_FS_Kopia_email.Name = "tx_FS_Kopia_email"
        Me.tx_FS_Kopia_email.Size = New System.Drawing.Size(268, 20)
        Me.tx_FS_Kopia_email.TabIndex = 7
        '
        'ch_FS_Kopia_email
        '
        Me.ch_FS_Kopia_email.AutoSize = True
        Me.ch_FS_Kopia_email.Location = New System.Drawing.Point(227, 65)
        Me.ch_FS_Kopia_email.Name = "ch_FS_Kopia_email"
        Me.ch_FS_Kopia_email.Size = New System.Drawing.Size(218, 17)
        Me.ch_FS_Kopia_email.TabIndex = 6
        Me.ch_FS_Kopia_email.Text = "Wyślij kopie wiadomości E-mail na adres:"
        Me.ch_FS_Kopia_email.UseVisualStyleBackColor = True
        '
        'bt_FS_zapisz_html_pdf
        '
        Me.bt_FS_zapisz_html_pdf.Location = New System.Drawing.Point(752, 109)
        Me.bt_FS_zapisz_html_pdf.Name = "bt_FS_zapisz_html_pdf"
        Me.bt_FS_zapisz_html_pdf.Size = New System.Drawing.Size(103, 27)
        Me.bt_FS_zapisz_html_pdf.TabIndex = 16
        Me.bt_FS_zapisz_html_pdf.Text = "Wybierz Katalog"
        Me.bt_FS_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'tx_FS_zapisz_html_pdf
        '
        Me.tx_FS_zapisz_html_pdf.Enabled = False
        Me.tx_FS_zapisz_html_pdf.Location = New System.Drawing.Point(385, 114)
        Me.tx_FS_zapisz_html_pdf.MaxLength = 240
        Me.tx_FS_zapisz_html_pdf.Name = "tx_FS_zapisz_html_pdf"
        Me.tx_FS_zapisz_html_pdf.Size = New System.Drawing.Size(346, 20)
        Me.tx_FS_zapisz_html_pdf.TabIndex = 15
        '
        'ch_FS_zapisz_html_pdf
        '
        Me.ch_FS_zapisz_html_pdf.AutoSize = True
        Me.ch_FS_zapisz_html_pdf.Location = New System.Drawing.Point(9, 116)
        Me.ch_FS_zapisz_html_pdf.Name = "ch_FS_zapisz_html_pdf"
        Me.ch_FS_zapisz_html_pdf.Size = New System.Drawing.Size(15, 14)
        Me.ch_FS_zapisz_html_pdf.TabIndex = 13
        Me.ch_FS_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'cmb_FS_PoleWlasne_Email
        '
        Me.cmb_FS_PoleWlasne_Email.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_PoleWlasne_Email.Enabled = False
        Me.cmb_FS_PoleWlasne_Email.FormattingEnabled = True
        Me.cmb_FS_PoleWlasne_Email.Location = New System.Drawing.Point(303, 87)
        Me.cmb_FS_PoleWlasne_Email.Name = "cmb_FS_PoleWlasne_Email"
        Me.cmb_FS_PoleWlasne_Email.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_PoleWlasne_Email.TabIndex = 11
        '
        'ch_FS_PoleWlasne_Email
        '
        Me.ch_FS_PoleWlasne_Email.AutoSize = True
        Me.ch_FS_PoleWlasne_Email.Location = New System.Drawing.Point(9, 89)
        Me.ch_FS_PoleWlasne_Email.Name = "ch_FS_PoleWlasne_Email"
        Me.ch_FS_PoleWlasne_Email.Size = New System.Drawing.Size(258, 17)
        Me.ch_FS_PoleWlasne_Email.TabIndex = 10
        Me.ch_FS_PoleWlasne_Email.Text = "Pole własne w kontrahentach. E-mail do wysyłki:"
        Me.ch_FS_PoleWlasne_Email.UseVisualStyleBackColor = True
        '
        'cmb_FS_Flaga
        '
        Me.cmb_FS_Flaga.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FS_Flaga.Enabled = False
        Me.cmb_FS_Flaga.FormattingEnabled = True
        Me.cmb_FS_Flaga.Location = New System.Drawing.Point(302, 415)
        Me.cmb_FS_Flaga.Name = "cmb_FS_Flaga"
        Me.cmb_FS_Flaga.Size = New System.Drawing.Size(428, 21)
        Me.cmb_FS_Flaga.TabIndex = 53
        '
        'ch_FS_Flaga
        '
        Me.ch_FS_Flaga.AutoSize = True
        Me.ch_FS_Flaga.Location = New System.Drawing.Point(9, 417)
        Me.ch_FS_Flaga.Name = "ch_FS_Flaga"
        Me.ch_FS_Flaga.Size = New System.Drawing.Size(289, 17)
        Me.ch_FS_Flaga.TabIndex = 52
        Me.ch_FS_Flaga.Text = "Czy oznaczać flagą wysłane dokumenty. Wybierz flagę:"
        Me.ch_FS_Flaga.UseVisualStyleBackColor = True
        '
        'bt_FS_PodgladHTML
        '
        Me.bt_FS_PodgladHTML.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_FS_PodgladHTML.Image = My.Resources.Resources.Zoom_In_16x16
        Me.bt_FS_PodgladHTML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_FS_PodgladHTML.Location = New System.Drawing.Point(841, 672)
        Me.bt_FS_PodgladHTML.Name = "bt_FS_PodgladHTML"
        Me.bt_FS_PodgladHTML.Size = New System.Drawing.Size(103, 40)
        Me.bt_FS_PodgladHTML.TabIndex = 67
        Me.bt_FS_PodgladHTML.Text = "Podgląd Wiadomości"
        Me.bt_FS_PodgladHTML.UseVisualStyleBackColor = True
        '
        'bt_FS_Usun
        '
        Me.bt_FS_Usun.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_FS_Usun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_FS_Usun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_FS_Usun.Location = New System.Drawing.Point(841, 578)
        Me.bt_FS_Usun.Name = "bt_FS_Usun"
        Me.bt_FS_Usun.Size = New System.Drawing.Size(103, 30)
        Me.bt_FS_Usun.TabIndex = 65
        Me.bt_FS_Usun.Text = "&Usuń"
        Me.bt_FS_Usun.UseVisualStyleBackColor = True
        '
        'bt_FS_Popraw
        '
        Me.bt_FS_Popraw.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_FS_Popraw.Image = My.Resources.Resources.Edit_16x16
        Me.bt_FS_Popraw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_FS_Popraw.Location = New System.Drawing.Point(841, 546)
        Me.bt_FS_Popraw.Name = "bt_FS_Popraw"
        Me.bt_FS_Popraw.Size = New System.Drawing.Size(103, 30)
        Me.bt_FS_Popraw.TabIndex = 64
        Me.bt_FS_Popraw.Text = "&Popraw"
        Me.bt_FS_Popraw.UseVisualStyleBackColor = True
        '
        'bt_FS_Dodaj
        '
        Me.bt_FS_Dodaj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_FS_Dodaj.Image = My.Resources.Resources.Add_16x16
        Me.bt_FS_Dodaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_FS_Dodaj.Location = New System.Drawing.Point(841, 514)
        Me.bt_FS_Dodaj.Name = "bt_FS_Dodaj"
        Me.bt_FS_Dodaj.Size = New System.Drawing.Size(103, 30)
        Me.bt_FS_Dodaj.TabIndex = 63
        Me.bt_FS_Dodaj.Text = "&Dodaj"
        Me.bt_FS_Dodaj.UseVisualStyleBackColor = True
        '
        'bt_FS_email_testowy
        '
        Me.bt_FS_email_testowy.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_FS_email_testowy.Image = CType(resources.GetObject("bt_FS_email_testowy.Image"), System.Drawing.Image)
        Me.bt_FS_email_testowy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_FS_email_testowy.Location = New System.Drawing.Point(841, 626)
        Me.bt_FS_email_testowy.Name = "bt_FS_email_testowy"
        Me.bt_FS_email_testowy.Size = New System.Drawing.Size(103, 40)
        Me.bt_FS_email_testowy.TabIndex = 66
        Me.bt_FS_email_testowy.Text = "Email testowy"
        Me.bt_FS_email_testowy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_FS_email_testowy.UseVisualStyleBackColor = True
        '
        'tb_FS2
        '
        Me.tb_FS2.BackColor = System.Drawing.Color.Ivory
        Me.tb_FS2.Controls.Add(Me.tbc_fs2_Pliki)
        Me.tb_FS2.Controls.Add(Me.lb_fs2_info)
        Me.tb_FS2.Controls.Add(Me.GroupBox1)
        Me.tb_FS2.Location = New System.Drawing.Point(4, 22)
        Me.tb_FS2.Name = "tb_FS2"
        Me.tb_FS2.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_FS2.Size = New System.Drawing.Size(1135, 720)
        Me.tb_FS2.TabIndex = 6
        Me.tb_FS2.Text = "Wysyłka Dokumentów Sprzedaży (Dołączane pliki)"
        '
        'tbc_fs2_Pliki
        '
        Me.tbc_fs2_Pliki.Controls.Add(Me.tb2_kghm)
        Me.tbc_fs2_Pliki.Location = New System.Drawing.Point(27, 49)
        Me.tbc_fs2_Pliki.Name = "tbc_fs2_Pliki"
        Me.tbc_fs2_Pliki.SelectedIndex = 0
        Me.tbc_fs2_Pliki.Size = New System.Drawing.Size(1087, 420)
        Me.tbc_fs2_Pliki.TabIndex = 67
        '
        'tb2_kghm
        '
        Me.tb2_kghm.BackColor = System.Drawing.Color.LemonChiffon
        Me.tb2_kghm.Controls.Add(Me.ch_kghm_PozZam)
        Me.tb2_kghm.Controls.Add(Me.ch_kghm_PDF)
        Me.tb2_kghm.Controls.Add(Me.tx_kghm_KodDostawcy)
        Me.tb2_kghm.Controls.Add(Me.lb_kghm_KodDostawcy)
        Me.tb2_kghm.Location = New System.Drawing.Point(4, 22)
        Me.tb2_kghm.Name = "tb2_kghm"
        Me.tb2_kghm.Padding = New System.Windows.Forms.Padding(3)
        Me.tb2_kghm.Size = New System.Drawing.Size(1079, 394)
        Me.tb2_kghm.TabIndex = 0
        Me.tb2_kghm.Text = "Format KGHM"
        '
        'ch_kghm_PozZam
        '
        Me.ch_kghm_PozZam.AutoSize = True
        Me.ch_kghm_PozZam.Location = New System.Drawing.Point(24, 67)
        Me.ch_kghm_PozZam.Name = "ch_kghm_PozZam"
        Me.ch_kghm_PozZam.Size = New System.Drawing.Size(449, 17)
        Me.ch_kghm_PozZam.TabIndex = 3
        Me.ch_kghm_PozZam.Text = "Pobierz numer pozycji zamówienia z opisu pozycji (wymagane dla faktur wielopozycyjnych)"
        Me.ch_kghm_PozZam.UseVisualStyleBackColor = True
        '
        'ch_kghm_PDF
        '
        Me.ch_kghm_PDF.AutoSize = True
        Me.ch_kghm_PDF.Location = New System.Drawing.Point(24, 44)
        Me.ch_kghm_PDF.Name = "ch_kghm_PDF"
        Me.ch_kghm_PDF.Size = New System.Drawing.Size(167, 17)
        Me.ch_kghm_PDF.TabIndex = 2
        Me.ch_kghm_PDF.Text = "Dołącz do wysyłki obraz PDF"
        Me.ch_kghm_PDF.UseVisualStyleBackColor = True
        '
        'tx_kghm_KodDostawcy
        '
        Me.tx_kghm_KodDostawcy.Location = New System.Drawing.Point(150, 18)
        Me.tx_kghm_KodDostawcy.MaxLength = 15
        Me.tx_kghm_KodDostawcy.Name = "tx_kghm_KodDostawcy"
        Me.tx_kghm_KodDostawcy.Size = New System.Drawing.Size(258, 20)
        Me.tx_kghm_KodDostawcy.TabIndex = 1
        '
        'lb_kghm_KodDostawcy
        '
        Me.lb_kghm_KodDostawcy.AutoSize = True
        Me.lb_kghm_KodDostawcy.Location = New System.Drawing.Point(21, 21)
        Me.lb_kghm_KodDostawcy.Name = "lb_kghm_KodDostawcy"
        Me.lb_kghm_KodDostawcy.Size = New System.Drawing.Size(114, 13)
        Me.lb_kghm_KodDostawcy.TabIndex = 0
        Me.lb_kghm_KodDostawcy.Text = "Kod Dostawcy KGHM:"
        '
        'lb_fs2_info
        '
        Me.lb_fs2_info.AutoSize = True
        Me.lb_fs2_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_fs2_info.Location = New System.Drawing.Point(23, 17)
        Me.lb_fs2_info.Name = "lb_fs2_info"
        Me.lb_fs2_info.Size = New System.Drawing.Size(567, 20)
        Me.lb_fs2_info.TabIndex = 66
        Me.lb_fs2_info.Text = "Ustawienia dołączanych plików do wysyłanych dokumentów sprzedaży"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox1.Controls.Add(Me.bt_fs2_Zapisz)
        Me.GroupBox1.Controls.Add(Me.bt_fs2_anuluj)
        Me.GroupBox1.Location = New System.Drawing.Point(990, 514)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(124, 116)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Konfiguracja"
        '
        'bt_fs2_Zapisz
        '
        Me.bt_fs2_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_fs2_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_fs2_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_fs2_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_fs2_Zapisz.Name = "bt_fs2_Zapisz"
        Me.bt_fs2_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_fs2_Zapisz.TabIndex = 0
        Me.bt_fs2_Zapisz.Text = "&Zapisz"
        Me.bt_fs2_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_fs2_anuluj
        '
        Me.bt_fs2_anuluj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_fs2_anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_fs2_anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_fs2_anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_fs2_anuluj.Name = "bt_fs2_anuluj"
        Me.bt_fs2_anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_fs2_anuluj.TabIndex = 1
        Me.bt_fs2_anuluj.Text = "&Anuluj"
        Me.bt_fs2_anuluj.UseVisualStyleBackColor = True
        '
        'tb_Nal
        '
        Me.tb_Nal.BackColor = System.Drawing.Color.Honeydew
        Me.tb_Nal.Controls.Add(Me.ch_Nal_NieWysylajKFS)
        Me.tb_Nal.Controls.Add(Me.lb_Nal_Email)
        Me.tb_Nal.Controls.Add(Me.lk_Nal_Email)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_wz_reguly)
        Me.tb_Nal.Controls.Add(Me.lk_Nal_zapisz_html_pdf)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_OdbiorcaFS)
        Me.tb_Nal.Controls.Add(Me.cmb_Nal_DolaczDokum_WaterMark_Color)
        Me.tb_Nal.Controls.Add(Me.lb_Nal_DolaczDokum_WaterMark_Color)
        Me.tb_Nal.Controls.Add(Me.num_Nal_DolaczDokum_WaterMark_FontSize)
        Me.tb_Nal.Controls.Add(Me.lb_Nal_DolaczDokum_WaterMark_FontSize)
        Me.tb_Nal.Controls.Add(Me.num_Nal_DolaczDokum_WaterMark_Pochyl)
        Me.tb_Nal.Controls.Add(Me.lb_Nal_DolaczDokum_WaterMark_Pochyl)
        Me.tb_Nal.Controls.Add(Me.tx_Nal_DolaczDokum_WaterMark)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_DolaczDokum_WaterMark)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_TylkoFlagaKategoria)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_DolaczDokum)
        Me.tb_Nal.Controls.Add(Me.Label12)
        Me.tb_Nal.Controls.Add(Me.dgv_dok_Nal)
        Me.tb_Nal.Controls.Add(Me.lk_Nal_Cecha_Wysji_Nal_Tekst)
        Me.tb_Nal.Controls.Add(Me.gr_nal_konfig)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_PotwierdzeniePrzeczytania)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_ZapiszWindykacja)
        Me.tb_Nal.Controls.Add(Me.Label8)
        Me.tb_Nal.Controls.Add(Me.lk_Nal_magazyny)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_Sciagalne)
        Me.tb_Nal.Controls.Add(Me.cmb_Nal_Cecha_Wysji_Nal)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_Cecha_Wysji_Nal)
        Me.tb_Nal.Controls.Add(Me.cmb_Nal_PoleWlasne_Email)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_PoleWlasne_Email)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_EmailGlowny)
        Me.tb_Nal.Controls.Add(Me.tx_Nal_Kopia_email)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_Kopia_email)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_zapisz_html_pdf)
        Me.tb_Nal.Controls.Add(Me.tx_Nal_zapisz_html_pdf)
        Me.tb_Nal.Controls.Add(Me.ch_Nal_zapisz_html_pdf)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_PodgladHTML)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_Usun)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_Popraw)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_dodaj)
        Me.tb_Nal.Controls.Add(Me.bt_Nal_email_testowy)
        Me.tb_Nal.Location = New System.Drawing.Point(4, 22)
        Me.tb_Nal.Name = "tb_Nal"
        Me.tb_Nal.Size = New System.Drawing.Size(1135, 720)
        Me.tb_Nal.TabIndex = 2
        Me.tb_Nal.Text = "Wysyłka informacji o Należnościach"
        '
        'ch_Nal_NieWysylajKFS
        '
        Me.ch_Nal_NieWysylajKFS.AutoSize = True
        Me.ch_Nal_NieWysylajKFS.Location = New System.Drawing.Point(8, 298)
        Me.ch_Nal_NieWysylajKFS.Name = "ch_Nal_NieWysylajKFS"
        Me.ch_Nal_NieWysylajKFS.Size = New System.Drawing.Size(345, 17)
        Me.ch_Nal_NieWysylajKFS.TabIndex = 30
        Me.ch_Nal_NieWysylajKFS.Text = "Nie wysłaj informacji o korektach sprzedaży (Należności z minusem)"
        Me.ch_Nal_NieWysylajKFS.UseVisualStyleBackColor = True
        '
        'lb_Nal_Email
        '
        Me.lb_Nal_Email.AutoSize = True
        Me.lb_Nal_Email.Location = New System.Drawing.Point(6, 38)
        Me.lb_Nal_Email.Name = "lb_Nal_Email"
        Me.lb_Nal_Email.Size = New System.Drawing.Size(165, 13)
        Me.lb_Nal_Email.TabIndex = 2
        Me.lb_Nal_Email.Text = "Konto E-mail do realizacji wysyłki:"
        '
        'lk_Nal_Email
        '
        Me.lk_Nal_Email.AutoSize = True
        Me.lk_Nal_Email.LinkColor = System.Drawing.Color.Black
        Me.lk_Nal_Email.Location = New System.Drawing.Point(224, 39)
        Me.lk_Nal_Email.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_Nal_Email.Name = "lk_Nal_Email"
        Me.lk_Nal_Email.Size = New System.Drawing.Size(104, 13)
        Me.lk_Nal_Email.TabIndex = 3
        Me.lk_Nal_Email.TabStop = True
        Me.lk_Nal_Email.Text = "Wybierz Konto Email"
        '
        'bt_Nal_wz_reguly
        '
        Me.bt_Nal_wz_reguly.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_wz_reguly.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_wz_reguly.Location = New System.Drawing.Point(944, 264)
        Me.bt_Nal_wz_reguly.Name = "bt_Nal_wz_reguly"
        Me.bt_Nal_wz_reguly.Size = New System.Drawing.Size(123, 48)
        Me.bt_Nal_wz_reguly.TabIndex = 39
        Me.bt_Nal_wz_reguly.Text = "Zaawansowane re&guły doboru szablonów Należności"
        Me.bt_Nal_wz_reguly.UseVisualStyleBackColor = True
        '
        'lk_Nal_zapisz_html_pdf
        '
        Me.lk_Nal_zapisz_html_pdf.AutoSize = True
        Me.lk_Nal_zapisz_html_pdf.Enabled = False
        Me.lk_Nal_zapisz_html_pdf.LinkColor = System.Drawing.Color.Black
        Me.lk_Nal_zapisz_html_pdf.Location = New System.Drawing.Point(24, 93)
        Me.lk_Nal_zapisz_html_pdf.Name = "lk_Nal_zapisz_html_pdf"
        Me.lk_Nal_zapisz_html_pdf.Size = New System.Drawing.Size(116, 13)
        Me.lk_Nal_zapisz_html_pdf.TabIndex = 8
        Me.lk_Nal_zapisz_html_pdf.TabStop = True
        Me.lk_Nal_zapisz_html_pdf.Text = "Wybierz Wersję Zapisu"
        '
        'ch_Nal_OdbiorcaFS
        '
        Me.ch_Nal_OdbiorcaFS.AutoSize = True
        Me.ch_Nal_OdbiorcaFS.Location = New System.Drawing.Point(8, 275)
        Me.ch_Nal_OdbiorcaFS.Name = "ch_Nal_OdbiorcaFS"
        Me.ch_Nal_OdbiorcaFS.Size = New System.Drawing.Size(464, 17)
        Me.ch_Nal_OdbiorcaFS.TabIndex = 29
        Me.ch_Nal_OdbiorcaFS.Text = "Przy wysyłce bierz pod uwagę odbiorcę faktury (jeśli brak odbiorcy, weź pod uwagę płatnika)"
        Me.ch_Nal_OdbiorcaFS.UseVisualStyleBackColor = True
        '
        'cmb_Nal_DolaczDokum_WaterMark_Color
        '
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.Enabled = False
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.FormattingEnabled = True
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.Items.AddRange(New Object() {"Szary", "Szary jasny", "Szary ciemny", "Czarny", "Żółty", "Pomarańczowy", "Czerwony", "Zielony", "Niebieski"})
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.Location = New System.Drawing.Point(927, 221)
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.Name = "cmb_Nal_DolaczDokum_WaterMark_Color"
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.Size = New System.Drawing.Size(144, 21)
        Me.cmb_Nal_DolaczDokum_WaterMark_Color.TabIndex = 27
        '
        'lb_Nal_DolaczDokum_WaterMark_Color
        '
        Me.lb_Nal_DolaczDokum_WaterMark_Color.AutoSize = True
        Me.lb_Nal_DolaczDokum_WaterMark_Color.Enabled = False
        Me.lb_Nal_DolaczDokum_WaterMark_Color.Location = New System.Drawing.Point(887, 224)
        Me.lb_Nal_DolaczDokum_WaterMark_Color.Name = "lb_Nal_DolaczDokum_WaterMark_Color"
        Me.lb_Nal_DolaczDokum_WaterMark_Color.Size = New System.Drawing.Size(34, 13)
        Me.lb_Nal_DolaczDokum_WaterMark_Color.TabIndex = 26
        Me.lb_Nal_DolaczDokum_WaterMark_Color.Text = "Kolor:"
        '
        'num_Nal_DolaczDokum_WaterMark_FontSize
        '
        Me.num_Nal_DolaczDokum_WaterMark_FontSize.Enabled = False
        Me.num_Nal_DolaczDokum_WaterMark_FontSize.Location = New System.Drawing.Point(827, 222)
        Me.num_Nal_DolaczDokum_WaterMark_FontSize.Maximum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.num_Nal_DolaczDokum_WaterMark_FontSize.Name = "num_Nal_DolaczDokum_WaterMark_FontSize"
        Me.num_Nal_DolaczDokum_WaterMark_FontSize.Size = New System.Drawing.Size(54, 20)
        Me.num_Nal_DolaczDokum_WaterMark_FontSize.TabIndex = 25
        '
        'lb_Nal_DolaczDokum_WaterMark_FontSize
        '
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.AutoSize = True
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.Enabled = False
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.Location = New System.Drawing.Point(731, 224)
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.Name = "lb_Nal_DolaczDokum_WaterMark_FontSize"
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.Size = New System.Drawing.Size(90, 13)
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.TabIndex = 24
        Me.lb_Nal_DolaczDokum_WaterMark_FontSize.Text = "Rozmiar czcionki:"
        '
        'num_Nal_DolaczDokum_WaterMark_Pochyl
        '
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl.Enabled = False
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl.Location = New System.Drawing.Point(671, 222)
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl.Name = "num_Nal_DolaczDokum_WaterMark_Pochyl"
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl.Size = New System.Drawing.Size(54, 20)
        Me.num_Nal_DolaczDokum_WaterMark_Pochyl.TabIndex = 23
        '
        'lb_Nal_DolaczDokum_WaterMark_Pochyl
        '
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.AutoSize = True
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.Enabled = False
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.Location = New System.Drawing.Point(602, 224)
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.Name = "lb_Nal_DolaczDokum_WaterMark_Pochyl"
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.Size = New System.Drawing.Size(63, 13)
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.TabIndex = 22
        Me.lb_Nal_DolaczDokum_WaterMark_Pochyl.Text = "Nachylenie:"
        '
        'tx_Nal_DolaczDokum_WaterMark
        '
        Me.tx_Nal_DolaczDokum_WaterMark.Enabled = False
        Me.tx_Nal_DolaczDokum_WaterMark.Location = New System.Drawing.Point(192, 221)
        Me.tx_Nal_DolaczDokum_WaterMark.MaxLength = 70
        Me.tx_Nal_DolaczDokum_WaterMark.Name = "tx_Nal_DolaczDokum_WaterMark"
        Me.tx_Nal_DolaczDokum_WaterMark.Size = New System.Drawing.Size(390, 20)
        Me.tx_Nal_DolaczDokum_WaterMark.TabIndex = 21
        Me.tx_Nal_DolaczDokum_WaterMark.Text = "Elektroniczna kopia faktury"
        '
        'ch_Nal_DolaczDokum_WaterMark
        '
        Me.ch_Nal_DolaczDokum_WaterMark.AutoSize = True
        Me.ch_Nal_DolaczDokum_WaterMark.Enabled = False
        Me.ch_Nal_DolaczDokum_WaterMark.Location = New System.Drawing.Point(27, 223)
        Me.ch_Nal_DolaczDokum_WaterMark.Name = "ch_Nal_DolaczDokum_WaterMark"
        Me.ch_Nal_DolaczDokum_WaterMark.Size = New System.Drawing.Size(159, 17)
        Me.ch_Nal_DolaczDokum_WaterMark.TabIndex = 20
        Me.ch_Nal_DolaczDokum_WaterMark.Text = "Dodaj znak wodny do PDF: "
        Me.ch_Nal_DolaczDokum_WaterMark.UseVisualStyleBackColor = True
        '
        'ch_Nal_TylkoFlagaKategoria
        '
        Me.ch_Nal_TylkoFlagaKategoria.AutoSize = True
        Me.ch_Nal_TylkoFlagaKategoria.Location = New System.Drawing.Point(8, 249)
        Me.ch_Nal_TylkoFlagaKategoria.Name = "ch_Nal_TylkoFlagaKategoria"
        Me.ch_Nal_TylkoFlagaKategoria.Size = New System.Drawing.Size(462, 17)
        Me.ch_Nal_TylkoFlagaKategoria.TabIndex = 28
        Me.ch_Nal_TylkoFlagaKategoria.Text = "Wysyłaj informacje o należnościach tylko do faktur o fladze oznaczającej poprawną wysyłkę"
        Me.ch_Nal_TylkoFlagaKategoria.UseVisualStyleBackColor = True
        '
        'ch_Nal_DolaczDokum
        '
        Me.ch_Nal_DolaczDokum.AutoSize = True
        Me.ch_Nal_DolaczDokum.Location = New System.Drawing.Point(8, 197)
        Me.ch_Nal_DolaczDokum.Name = "ch_Nal_DolaczDokum"
        Me.ch_Nal_DolaczDokum.Size = New System.Drawing.Size(297, 17)
        Me.ch_Nal_DolaczDokum.TabIndex = 19
        Me.ch_Nal_DolaczDokum.Text = "Dołącz wydruki dokumentow źródłowych (Faktur/Korekt)"
        Me.ch_Nal_DolaczDokum.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 381)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(281, 13)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Wzorce Treści Email informacji o należnościach:"
        '
        'dgv_dok_Nal
        '
        Me.dgv_dok_Nal.AllowUserToAddRows = False
        Me.dgv_dok_Nal.AllowUserToDeleteRows = False
        Me.dgv_dok_Nal.AllowUserToOrderColumns = True
        Me.dgv_dok_Nal.AllowUserToResizeRows = False
        Me.dgv_dok_Nal.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgv_dok_Nal.BackgroundColor = System.Drawing.Color.Honeydew
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True
        Me.dgv_dok_Nal.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_dok_Nal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok_Nal.Location = New System.Drawing.Point(8, 397)
        Me.dgv_dok_Nal.MultiSelect = False
        Me.dgv_dok_Nal.Name = "dgv_dok_Nal"
        Me.dgv_dok_Nal.ReadOnly = True
        Me.dgv_dok_Nal.RowHeadersVisible = False
        Me.dgv_dok_Nal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok_Nal.Size = New System.Drawing.Size(827, 314)
        Me.dgv_dok_Nal.TabIndex = 33
        '
        'lk_Nal_Cecha_Wysji_Nal_Tekst
        '
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.AutoSize = True
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.Enabled = False
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.LinkColor = System.Drawing.Color.Black
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.Location = New System.Drawing.Point(24, 145)
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.Name = "lk_Nal_Cecha_Wysji_Nal_Tekst"
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.Size = New System.Drawing.Size(115, 13)
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.TabIndex = 14
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.TabStop = True
        Me.lk_Nal_Cecha_Wysji_Nal_Tekst.Text = "Wybierz Wersję Cecha"
        '
        'gr_nal_konfig
        '
        Me.gr_nal_konfig.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_nal_konfig.Controls.Add(Me.bt_Nal_Zapisz)
        Me.gr_nal_konfig.Controls.Add(Me.bt_Nal_Anuluj)
        Me.gr_nal_konfig.Location = New System.Drawing.Point(990, 514)
        Me.gr_nal_konfig.Name = "gr_nal_konfig"
        Me.gr_nal_konfig.Size = New System.Drawing.Size(124, 116)
        Me.gr_nal_konfig.TabIndex = 40
        Me.gr_nal_konfig.TabStop = False
        Me.gr_nal_konfig.Text = "Konfiguracja"
        '
        'bt_Nal_Zapisz
        '
        Me.bt_Nal_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_Nal_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_Nal_Zapisz.Name = "bt_Nal_Zapisz"
        Me.bt_Nal_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_Nal_Zapisz.TabIndex = 0
        Me.bt_Nal_Zapisz.Text = "&Zapisz"
        Me.bt_Nal_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_Nal_Anuluj
        '
        Me.bt_Nal_Anuluj.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_Nal_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_Anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_Nal_Anuluj.Name = "bt_Nal_Anuluj"
        Me.bt_Nal_Anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_Nal_Anuluj.TabIndex = 1
        Me.bt_Nal_Anuluj.Text = "&Anuluj"
        Me.bt_Nal_Anuluj.UseVisualStyleBackColor = True
        '
        'ch_Nal_PotwierdzeniePrzeczytania
        '
        Me.ch_Nal_PotwierdzeniePrzeczytania.AutoSize = True
        Me.ch_Nal_PotwierdzeniePrzeczytania.Location = New System.Drawing.Point(332, 171)
        Me.ch_Nal_PotwierdzeniePrzeczytania.Name = "ch_Nal_PotwierdzeniePrzeczytania"
        Me.ch_Nal_PotwierdzeniePrzeczytania.Size = New System.Drawing.Size(281, 17)
        Me.ch_Nal_PotwierdzeniePrzeczytania.TabIndex = 18
        Me.ch_Nal_PotwierdzeniePrzeczytania.Text = "Przy wysyłce E-mail proś o potwierdzenie przeczytania"
        Me.ch_Nal_PotwierdzeniePrzeczytania.UseVisualStyleBackColor = True
        '
        'ch_Nal_ZapiszWindykacja
        '
        Me.ch_Nal_ZapiszWindykacja.AutoSize = True
        Me.ch_Nal_ZapiszWindykacja.Location = New System.Drawing.Point(8, 171)
        Me.ch_Nal_ZapiszWindykacja.Name = "ch_Nal_ZapiszWindykacja"
        Me.ch_Nal_ZapiszWindykacja.Size = New System.Drawing.Size(266, 17)
        Me.ch_Nal_ZapiszWindykacja.TabIndex = 17
        Me.ch_Nal_ZapiszWindykacja.Text = "Zapisz w module Windykacja informacje o wysyłce"
        Me.ch_Nal_ZapiszWindykacja.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(213, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Magazyny z których nastąpi wysyłka faktur:"
        '
        'lk_Nal_magazyny
        '
        Me.lk_Nal_magazyny.AutoSize = True
        Me.lk_Nal_magazyny.LinkColor = System.Drawing.Color.Black
        Me.lk_Nal_magazyny.Location = New System.Drawing.Point(224, 16)
        Me.lk_Nal_magazyny.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_Nal_magazyny.Name = "lk_Nal_magazyny"
        Me.lk_Nal_magazyny.Size = New System.Drawing.Size(96, 13)
        Me.lk_Nal_magazyny.TabIndex = 1
        Me.lk_Nal_magazyny.TabStop = True
        Me.lk_Nal_magazyny.Text = "Wybierz Magazyny"
        '
        'ch_Nal_Sciagalne
        '
        Me.ch_Nal_Sciagalne.AutoSize = True
        Me.ch_Nal_Sciagalne.Location = New System.Drawing.Point(752, 144)
        Me.ch_Nal_Sciagalne.Name = "ch_Nal_Sciagalne"
        Me.ch_Nal_Sciagalne.Size = New System.Drawing.Size(279, 17)
        Me.ch_Nal_Sciagalne.TabIndex = 16
        Me.ch_Nal_Sciagalne.Text = "Wysyłaj informacje tylko o należnościach ściągalnych"
        Me.ch_Nal_Sciagalne.UseVisualStyleBackColor = True
        '
        'cmb_Nal_Cecha_Wysji_Nal
        '
        Me.cmb_Nal_Cecha_Wysji_Nal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Nal_Cecha_Wysji_Nal.Enabled = False
        Me.cmb_Nal_Cecha_Wysji_Nal.FormattingEnabled = True
        Me.cmb_Nal_Cecha_Wysji_Nal.Location = New System.Drawing.Point(332, 143)
        Me.cmb_Nal_Cecha_Wysji_Nal.Name = "cmb_Nal_Cecha_Wysji_Nal"
        Me.cmb_Nal_Cecha_Wysji_Nal.Size = New System.Drawing.Size(400, 21)
        Me.cmb_Nal_Cecha_Wysji_Nal.TabIndex = 15
        '
        'ch_Nal_Cecha_Wysji_Nal
        '
        Me.ch_Nal_Cecha_Wysji_Nal.AutoSize = True
        Me.ch_Nal_Cecha_Wysji_Nal.Location = New System.Drawing.Point(8, 145)
        Me.ch_Nal_Cecha_Wysji_Nal.Name = "ch_Nal_Cecha_Wysji_Nal"
        Me.ch_Nal_Cecha_Wysji_Nal.Size = New System.Drawing.Size(15, 14)
        Me.ch_Nal_Cecha_Wysji_Nal.TabIndex = 13
        Me.ch_Nal_Cecha_Wysji_Nal.UseVisualStyleBackColor = True
        '
        'cmb_Nal_PoleWlasne_Email
        '
        Me.cmb_Nal_PoleWlasne_Email.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Nal_PoleWlasne_Email.Enabled = False
        Me.cmb_Nal_PoleWlasne_Email.FormattingEnabled = True
        Me.cmb_Nal_PoleWlasne_Email.Location = New System.Drawing.Point(332, 65)
        Me.cmb_Nal_PoleWlasne_Email.Name = "cmb_Nal_PoleWlasne_Email"
        Me.cmb_Nal_PoleWlasne_Email.Size = New System.Drawing.Size(400, 21)
        Me.cmb_Nal_PoleWlasne_Email.TabIndex = 5
        '
        'ch_Nal_PoleWlasne_Email
        '
        Me.ch_Nal_PoleWlasne_Email.AutoSize = True
        Me.ch_Nal_PoleWlasne_Email.Location = New System.Drawing.Point(8, 67)
        Me.ch_Nal_PoleWlasne_Email.Name = "ch_Nal_PoleWlasne_Email"
        Me.ch_Nal_PoleWlasne_Email.Size = New System.Drawing.Size(311, 17)
        Me.ch_Nal_PoleWlasne_Email.TabIndex = 4
        Me.ch_Nal_PoleWlasne_Email.Text = "Pole własne w kontrahentach. E-mail do wysyłki należności:"
        Me.ch_Nal_PoleWlasne_Email.UseVisualStyleBackColor = True
        '
        'ch_Nal_EmailGlowny
        '
        Me.ch_Nal_EmailGlowny.AutoSize = True
        Me.ch_Nal_EmailGlowny.Enabled = False
        Me.ch_Nal_EmailGlowny.Location = New System.Drawing.Point(752, 67)
        Me.ch_Nal_EmailGlowny.Name = "ch_Nal_EmailGlowny"
        Me.ch_Nal_EmailGlowny.Size = New System.Drawing.Size(315, 17)
        Me.ch_Nal_EmailGlowny.TabIndex = 6
        Me.ch_Nal_EmailGlowny.Text = "Czy brać do wysyłki pod uwagę Email główny w danych firmy"
        Me.ch_Nal_EmailGlowny.UseVisualStyleBackColor = True
        '
        'tx_Nal_Kopia_email
        '
        Me.tx_Nal_Kopia_email.Enabled = False
        Me.tx_Nal_Kopia_email.Location = New System.Drawing.Point(332, 117)
        Me.tx_Nal_Kopia_email.MaxLength = 255
        Me.tx_Nal_Kopia_email.Name = "tx_Nal_Kopia_email"
        Me.tx_Nal_Kopia_email.Size = New System.Drawing.Size(400, 20)
        Me.tx_Nal_Kopia_email.TabIndex = 12
        '
        'ch_Nal_Kopia_email
        '
        Me.ch_Nal_Kopia_email.AutoSize = True
        Me.ch_Nal_Kopia_email.Location = New System.Drawing.Point(8, 119)
        Me.ch_Nal_Kopia_email.Name = "ch_Nal_Kopia_email"
        Me.ch_Nal_Kopia_email.Size = New System.Drawing.Size(218, 17)
        Me.ch_Nal_Kopia_email.TabIndex = 11
        Me.ch_Nal_Kopia_email.Text = "Wyślij kopie wiadomości E-mail na adres:"
        Me.ch_Nal_Kopia_email.UseVisualStyleBackColor = True
        '
        'bt_Nal_zapisz_html_pdf
        '
        Me.bt_Nal_zapisz_html_pdf.Enabled = False
        Me.bt_Nal_zapisz_html_pdf.Location = New System.Drawing.Point(752, 86)
        Me.bt_Nal_zapisz_html_pdf.Name = "bt_Nal_zapisz_html_pdf"
        Me.bt_Nal_zapisz_html_pdf.Size = New System.Drawing.Size(119, 27)
        Me.bt_Nal_zapisz_html_pdf.TabIndex = 10
        Me.bt_Nal_zapisz_html_pdf.Text = "Wybierz Katalog"
        Me.bt_Nal_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'tx_Nal_zapisz_html_pdf
        '
        Me.tx_Nal_zapisz_html_pdf.Enabled = False
        Me.tx_Nal_zapisz_html_pdf.Location = New System.Drawing.Point(385, 90)
        Me.tx_Nal_zapisz_html_pdf.MaxLength = 255
        Me.tx_Nal_zapisz_html_pdf.Name = "tx_Nal_zapisz_html_pdf"
        Me.tx_Nal_zapisz_html_pdf.Size = New System.Drawing.Size(347, 20)
        Me.tx_Nal_zapisz_html_pdf.TabIndex = 9
        '
        'ch_Nal_zapisz_html_pdf
        '
        Me.ch_Nal_zapisz_html_pdf.AutoSize = True
        Me.ch_Nal_zapisz_html_pdf.Location = New System.Drawing.Point(8, 93)
        Me.ch_Nal_zapisz_html_pdf.Name = "ch_Nal_zapisz_html_pdf"
        Me.ch_Nal_zapisz_html_pdf.Size = New System.Drawing.Size(15, 14)
        Me.ch_Nal_zapisz_html_pdf.TabIndex = 7
        Me.ch_Nal_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'bt_Nal_PodgladHTML
        '
        Me.bt_Nal_PodgladHTML.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_PodgladHTML.Image = My.Resources.Resources.Zoom_In_16x16
        Me.bt_Nal_PodgladHTML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_PodgladHTML.Location = New System.Drawing.Point(841, 671)
        Me.bt_Nal_PodgladHTML.Name = "bt_Nal_PodgladHTML"
        Me.bt_Nal_PodgladHTML.Size = New System.Drawing.Size(103, 40)
        Me.bt_Nal_PodgladHTML.TabIndex = 38
        Me.bt_Nal_PodgladHTML.Text = "Podgląd Wiadomości"
        Me.bt_Nal_PodgladHTML.UseVisualStyleBackColor = True
        '
        'bt_Nal_Usun
        '
        Me.bt_Nal_Usun.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_Usun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_Nal_Usun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_Usun.Location = New System.Drawing.Point(841, 560)
        Me.bt_Nal_Usun.Name = "bt_Nal_Usun"
        Me.bt_Nal_Usun.Size = New System.Drawing.Size(103, 32)
        Me.bt_Nal_Usun.TabIndex = 36
        Me.bt_Nal_Usun.Text = "&Usuń"
        Me.bt_Nal_Usun.UseVisualStyleBackColor = True
        '
        'bt_Nal_Popraw
        '
        Me.bt_Nal_Popraw.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_Popraw.Image = My.Resources.Resources.Edit_16x16
        Me.bt_Nal_Popraw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_Popraw.Location = New System.Drawing.Point(841, 522)
        Me.bt_Nal_Popraw.Name = "bt_Nal_Popraw"
        Me.bt_Nal_Popraw.Size = New System.Drawing.Size(103, 32)
        Me.bt_Nal_Popraw.TabIndex = 35
        Me.bt_Nal_Popraw.Text = "&Popraw"
        Me.bt_Nal_Popraw.UseVisualStyleBackColor = True
        '
        'bt_Nal_dodaj
        '
        Me.bt_Nal_dodaj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_dodaj.Image = My.Resources.Resources.Add_16x16
        Me.bt_Nal_dodaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_dodaj.Location = New System.Drawing.Point(841, 484)
        Me.bt_Nal_dodaj.Name = "bt_Nal_dodaj"
        Me.bt_Nal_dodaj.Size = New System.Drawing.Size(103, 32)
        Me.bt_Nal_dodaj.TabIndex = 34
        Me.bt_Nal_dodaj.Text = "&Dodaj"
        Me.bt_Nal_dodaj.UseVisualStyleBackColor = True
        '
        'bt_Nal_email_testowy
        '
        Me.bt_Nal_email_testowy.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Nal_email_testowy.Image = CType(resources.GetObject("bt_Nal_email_testowy.Image"), System.Drawing.Image)
        Me.bt_Nal_email_testowy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Nal_email_testowy.Location = New System.Drawing.Point(841, 625)
        Me.bt_Nal_email_testowy.Name = "bt_Nal_email_testowy"
        Me.bt_Nal_email_testowy.Size = New System.Drawing.Size(103, 40)
        Me.bt_Nal_email_testowy.TabIndex = 37
        Me.bt_Nal_email_testowy.Text = "Email testowy"
        Me.bt_Nal_email_testowy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_Nal_email_testowy.UseVisualStyleBackColor = True
        '
        'tb_Wez
        '
        Me.tb_Wez.BackColor = System.Drawing.Color.AliceBlue
        Me.tb_Wez.Controls.Add(Me.lk_Wez_FlagaPon3)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_FlagaPon3)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_FlagaPon3)
        Me.tb_Wez.Controls.Add(Me.lk_Wez_FlagaPon2)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_FlagaPon2)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_FlagaPon2)
        Me.tb_Wez.Controls.Add(Me.lk_Wez_FlagaPon1)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_FlagaPon1)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_FlagaPon1)
        Me.tb_Wez.Controls.Add(Me.lb_Wez_Email)
        Me.tb_Wez.Controls.Add(Me.lk_Wez_Email)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_WZ_reguly)
        Me.tb_Wez.Controls.Add(Me.lk_Wez_zapisz_html_pdf)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_OdbiorcaFS)
        Me.tb_Wez.Controls.Add(Me.num_Wez_ProgKwota)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_ProgKwota)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_DolaczDokum_WaterMark_Color)
        Me.tb_Wez.Controls.Add(Me.lb_Wez_DolaczDokum_WaterMark_Color)
        Me.tb_Wez.Controls.Add(Me.num_Wez_DolaczDokum_WaterMark_FontSize)
        Me.tb_Wez.Controls.Add(Me.lb_Wez_DolaczDokum_WaterMark_FontSize)
        Me.tb_Wez.Controls.Add(Me.num_Wez_DolaczDokum_WaterMark_Pochyl)
        Me.tb_Wez.Controls.Add(Me.lb_Wez_DolaczDokum_WaterMark_Pochyl)
        Me.tb_Wez.Controls.Add(Me.tx_Wez_DolaczDokum_WaterMark)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_DolaczDokum_WaterMark)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_DolaczDokum)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_Wyslij_Flaga)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_Wyslij_Flaga)
        Me.tb_Wez.Controls.Add(Me.Label13)
        Me.tb_Wez.Controls.Add(Me.dgv_dok_Wez)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_WysokiPriorytet)
        Me.tb_Wez.Controls.Add(Me.lk_Wez_Cecha_Wysji_Wez_Tekst)
        Me.tb_Wez.Controls.Add(Me.gr_wez_konfig)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_PotwierdzeniePrzeczytania)
        Me.tb_Wez.Controls.Add(Me.Label9)
        Me.tb_Wez.Controls.Add(Me.lk_Wez_Magazyny)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_ZapiszWindykacja)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_Sciagalne)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_powtorzwysylke_blad)
        Me.tb_Wez.Controls.Add(Me.lb_Wez_Dokumenty)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_Dokumenty)
        Me.tb_Wez.Controls.Add(Me.Label7)
        Me.tb_Wez.Controls.Add(Me.dt_wez)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_Cecha_Wysji_Wez)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_Cecha_Wysji_Wez)
        Me.tb_Wez.Controls.Add(Me.cmb_Wez_PoleWlasne_Email)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_PoleWlasne_Email)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_EmailGlowny)
        Me.tb_Wez.Controls.Add(Me.tx_Wez_Kopia_email)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_Kopia_email)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_zapisz_html_pdf)
        Me.tb_Wez.Controls.Add(Me.tx_Wez_zapisz_html_pdf)
        Me.tb_Wez.Controls.Add(Me.ch_Wez_zapisz_html_pdf)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_PodgladHTML_PDF)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_PodgladHTML)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_Usun)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_Popraw)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_Dodaj)
        Me.tb_Wez.Controls.Add(Me.bt_Wez_EmailTestowy)
        Me.tb_Wez.Location = New System.Drawing.Point(4, 22)
        Me.tb_Wez.Name = "tb_Wez"
        Me.tb_Wez.Size = New System.Drawing.Size(1135, 720)
        Me.tb_Wez.TabIndex = 3
        Me.tb_Wez.Text = "Wysyłka wezwań do zapłaty"
        '
        'lk_Wez_FlagaPon3
        '
        Me.lk_Wez_FlagaPon3.AutoSize = True
        Me.lk_Wez_FlagaPon3.Enabled = False
        Me.lk_Wez_FlagaPon3.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_FlagaPon3.Location = New System.Drawing.Point(749, 400)
        Me.lk_Wez_FlagaPon3.MaximumSize = New System.Drawing.Size(261, 0)
        Me.lk_Wez_FlagaPon3.Name = "lk_Wez_FlagaPon3"
        Me.lk_Wez_FlagaPon3.Size = New System.Drawing.Size(178, 13)
        Me.lk_Wez_FlagaPon3.TabIndex = 47
        Me.lk_Wez_FlagaPon3.TabStop = True
        Me.lk_Wez_FlagaPon3.Text = "Stwórz flagę: Wysłano ponaglenie 3"
        '
        'cmb_Wez_FlagaPon3
        '
        Me.cmb_Wez_FlagaPon3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_FlagaPon3.Enabled = False
        Me.cmb_Wez_FlagaPon3.FormattingEnabled = True
        Me.cmb_Wez_FlagaPon3.Location = New System.Drawing.Point(362, 397)
        Me.cmb_Wez_FlagaPon3.Name = "cmb_Wez_FlagaPon3"
        Me.cmb_Wez_FlagaPon3.Size = New System.Drawing.Size(370, 21)
        Me.cmb_Wez_FlagaPon3.TabIndex = 46
        '
        'ch_Wez_FlagaPon3
        '
        Me.ch_Wez_FlagaPon3.AutoSize = True
        Me.ch_Wez_FlagaPon3.Location = New System.Drawing.Point(8, 399)
        Me.ch_Wez_FlagaPon3.Name = "ch_Wez_FlagaPon3"
        Me.ch_Wez_FlagaPon3.Size = New System.Drawing.Size(351, 17)
        Me.ch_Wez_FlagaPon3.TabIndex = 45
        Me.ch_Wez_FlagaPon3.Text = "Oznacz rozrachunek flagą, gdy wyslano ponaglenie 3. Wybierz flagę:"
        Me.ch_Wez_FlagaPon3.UseVisualStyleBackColor = True
        '
        'lk_Wez_FlagaPon2
        '
        Me.lk_Wez_FlagaPon2.AutoSize = True
        Me.lk_Wez_FlagaPon2.Enabled = False
        Me.lk_Wez_FlagaPon2.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_FlagaPon2.Location = New System.Drawing.Point(749, 374)
        Me.lk_Wez_FlagaPon2.MaximumSize = New System.Drawing.Size(261, 0)
        Me.lk_Wez_FlagaPon2.Name = "lk_Wez_FlagaPon2"
        Me.lk_Wez_FlagaPon2.Size = New System.Drawing.Size(178, 13)
        Me.lk_Wez_FlagaPon2.TabIndex = 44
        Me.lk_Wez_FlagaPon2.TabStop = True
        Me.lk_Wez_FlagaPon2.Text = "Stwórz flagę: Wysłano ponaglenie 2"
        '
        'cmb_Wez_FlagaPon2
        '
        Me.cmb_Wez_FlagaPon2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_FlagaPon2.Enabled = False
        Me.cmb_Wez_FlagaPon2.FormattingEnabled = True
        Me.cmb_Wez_FlagaPon2.Location = New System.Drawing.Point(362, 371)
        Me.cmb_Wez_FlagaPon2.Name = "cmb_Wez_FlagaPon2"
        Me.cmb_Wez_FlagaPon2.Size = New System.Drawing.Size(370, 21)
        Me.cmb_Wez_FlagaPon2.TabIndex = 43
        '
        'ch_Wez_FlagaPon2
        '
        Me.ch_Wez_FlagaPon2.AutoSize = True
        Me.ch_Wez_FlagaPon2.Location = New System.Drawing.Point(8, 373)
        Me.ch_Wez_FlagaPon2.Name = "ch_Wez_FlagaPon2"
        Me.ch_Wez_FlagaPon2.Size = New System.Drawing.Size(351, 17)
        Me.ch_Wez_FlagaPon2.TabIndex = 42
        Me.ch_Wez_FlagaPon2.Text = "Oznacz rozrachunek flagą, gdy wyslano ponaglenie 2. Wybierz flagę:"
        Me.ch_Wez_FlagaPon2.UseVisualStyleBackColor = True
        '
        'lk_Wez_FlagaPon1
        '
        Me.lk_Wez_FlagaPon1.AutoSize = True
        Me.lk_Wez_FlagaPon1.Enabled = False
        Me.lk_Wez_FlagaPon1.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_FlagaPon1.Location = New System.Drawing.Point(749, 348)
        Me.lk_Wez_FlagaPon1.MaximumSize = New System.Drawing.Size(261, 0)
        Me.lk_Wez_FlagaPon1.Name = "lk_Wez_FlagaPon1"
        Me.lk_Wez_FlagaPon1.Size = New System.Drawing.Size(178, 13)
        Me.lk_Wez_FlagaPon1.TabIndex = 41
        Me.lk_Wez_FlagaPon1.TabStop = True
        Me.lk_Wez_FlagaPon1.Text = "Stwórz flagę: Wysłano ponaglenie 1"
        '
        'cmb_Wez_FlagaPon1
        '
        Me.cmb_Wez_FlagaPon1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_FlagaPon1.Enabled = False
        Me.cmb_Wez_FlagaPon1.FormattingEnabled = True
        Me.cmb_Wez_FlagaPon1.Location = New System.Drawing.Point(362, 345)
        Me.cmb_Wez_FlagaPon1.Name = "cmb_Wez_FlagaPon1"
        Me.cmb_Wez_FlagaPon1.Size = New System.Drawing.Size(370, 21)
        Me.cmb_Wez_FlagaPon1.TabIndex = 40
        '
        'ch_Wez_FlagaPon1
        '
        Me.ch_Wez_FlagaPon1.AutoSize = True
        Me.ch_Wez_FlagaPon1.Location = New System.Drawing.Point(8, 347)
        Me.ch_Wez_FlagaPon1.Name = "ch_Wez_FlagaPon1"
        Me.ch_Wez_FlagaPon1.Size = New System.Drawing.Size(351, 17)
        Me.ch_Wez_FlagaPon1.TabIndex = 39
        Me.ch_Wez_FlagaPon1.Text = "Oznacz rozrachunek flagą, gdy wyslano ponaglenie 1. Wybierz flagę:"
        Me.ch_Wez_FlagaPon1.UseVisualStyleBackColor = True
        '
        'lb_Wez_Email
        '
        Me.lb_Wez_Email.AutoSize = True
        Me.lb_Wez_Email.Location = New System.Drawing.Point(6, 39)
        Me.lb_Wez_Email.Name = "lb_Wez_Email"
        Me.lb_Wez_Email.Size = New System.Drawing.Size(165, 13)
        Me.lb_Wez_Email.TabIndex = 2
        Me.lb_Wez_Email.Text = "Konto E-mail do realizacji wysyłki:"
        '
        'lk_Wez_Email
        '
        Me.lk_Wez_Email.AutoSize = True
        Me.lk_Wez_Email.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_Email.Location = New System.Drawing.Point(224, 39)
        Me.lk_Wez_Email.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_Wez_Email.Name = "lk_Wez_Email"
        Me.lk_Wez_Email.Size = New System.Drawing.Size(104, 13)
        Me.lk_Wez_Email.TabIndex = 3
        Me.lk_Wez_Email.TabStop = True
        Me.lk_Wez_Email.Text = "Wybierz Konto Email"
        '
        'bt_Wez_WZ_reguly
        '
        Me.bt_Wez_WZ_reguly.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_WZ_reguly.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_WZ_reguly.Location = New System.Drawing.Point(944, 231)
        Me.bt_Wez_WZ_reguly.Name = "bt_Wez_WZ_reguly"
        Me.bt_Wez_WZ_reguly.Size = New System.Drawing.Size(123, 48)
        Me.bt_Wez_WZ_reguly.TabIndex = 56
        Me.bt_Wez_WZ_reguly.Text = "Zaawansowane re&guły doboru szablonów Wezwań"
        Me.bt_Wez_WZ_reguly.UseVisualStyleBackColor = True
        '
        'lk_Wez_zapisz_html_pdf
        '
        Me.lk_Wez_zapisz_html_pdf.AutoSize = True
        Me.lk_Wez_zapisz_html_pdf.Enabled = False
        Me.lk_Wez_zapisz_html_pdf.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_zapisz_html_pdf.Location = New System.Drawing.Point(24, 92)
        Me.lk_Wez_zapisz_html_pdf.Name = "lk_Wez_zapisz_html_pdf"
        Me.lk_Wez_zapisz_html_pdf.Size = New System.Drawing.Size(116, 13)
        Me.lk_Wez_zapisz_html_pdf.TabIndex = 8
        Me.lk_Wez_zapisz_html_pdf.TabStop = True
        Me.lk_Wez_zapisz_html_pdf.Text = "Wybierz Wersję Zapisu"
        '
        'ch_Wez_OdbiorcaFS
        '
        Me.ch_Wez_OdbiorcaFS.AutoSize = True
        Me.ch_Wez_OdbiorcaFS.Location = New System.Drawing.Point(8, 321)
        Me.ch_Wez_OdbiorcaFS.Name = "ch_Wez_OdbiorcaFS"
        Me.ch_Wez_OdbiorcaFS.Size = New System.Drawing.Size(464, 17)
        Me.ch_Wez_OdbiorcaFS.TabIndex = 38
        Me.ch_Wez_OdbiorcaFS.Text = "Przy wysyłce bierz pod uwagę odbiorcę faktury (jeśli brak odbiorcy, weź pod uwagę płatnika)"
        Me.ch_Wez_OdbiorcaFS.UseVisualStyleBackColor = True
        '
        'num_Wez_ProgKwota
        '
        Me.num_Wez_ProgKwota.DecimalPlaces = 2
        Me.num_Wez_ProgKwota.Enabled = False
        Me.num_Wez_ProgKwota.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_Wez_ProgKwota.Location = New System.Drawing.Point(574, 222)
        Me.num_Wez_ProgKwota.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.num_Wez_ProgKwota.Name = "num_Wez_ProgKwota"
        Me.num_Wez_ProgKwota.Size = New System.Drawing.Size(89, 20)
        Me.num_Wez_ProgKwota.TabIndex = 25
        '
        'ch_Wez_ProgKwota
        '
        Me.ch_Wez_ProgKwota.AutoSize = True
        Me.ch_Wez_ProgKwota.Location = New System.Drawing.Point(306, 223)
        Me.ch_Wez_ProgKwota.Name = "ch_Wez_ProgKwota"
        Me.ch_Wez_ProgKwota.Size = New System.Drawing.Size(262, 17)
        Me.ch_Wez_ProgKwota.TabIndex = 24
        Me.ch_Wez_ProgKwota.Text = "Wezwania tylko dla należności większej od (PLN):"
        Me.ch_Wez_ProgKwota.UseVisualStyleBackColor = True
        '
        'cmb_Wez_DolaczDokum_WaterMark_Color
        '
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.Enabled = False
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.FormattingEnabled = True
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.Items.AddRange(New Object() {"Szary", "Szary jasny", "Szary ciemny", "Czarny", "Żółty", "Pomarańczowy", "Czerwony", "Zielony", "Niebieski"})
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.Location = New System.Drawing.Point(925, 293)
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.Name = "cmb_Wez_DolaczDokum_WaterMark_Color"
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.Size = New System.Drawing.Size(144, 21)
        Me.cmb_Wez_DolaczDokum_WaterMark_Color.TabIndex = 37
        '
        'lb_Wez_DolaczDokum_WaterMark_Color
        '
        Me.lb_Wez_DolaczDokum_WaterMark_Color.AutoSize = True
        Me.lb_Wez_DolaczDokum_WaterMark_Color.Enabled = False
        Me.lb_Wez_DolaczDokum_WaterMark_Color.Location = New System.Drawing.Point(885, 296)
        Me.lb_Wez_DolaczDokum_WaterMark_Color.Name = "lb_Wez_DolaczDokum_WaterMark_Color"
        Me.lb_Wez_DolaczDokum_WaterMark_Color.Size = New System.Drawing.Size(34, 13)
        Me.lb_Wez_DolaczDokum_WaterMark_Color.TabIndex = 36
        Me.lb_Wez_DolaczDokum_WaterMark_Color.Text = "Kolor:"
        '
        'num_Wez_DolaczDokum_WaterMark_FontSize
        '
        Me.num_Wez_DolaczDokum_WaterMark_FontSize.Enabled = False
        Me.num_Wez_DolaczDokum_WaterMark_FontSize.Location = New System.Drawing.Point(825, 293)
        Me.num_Wez_DolaczDokum_WaterMark_FontSize.Maximum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.num_Wez_DolaczDokum_WaterMark_FontSize.Name = "num_Wez_DolaczDokum_WaterMark_FontSize"
        Me.num_Wez_DolaczDokum_WaterMark_FontSize.Size = New System.Drawing.Size(54, 20)
        Me.num_Wez_DolaczDokum_WaterMark_FontSize.TabIndex = 35
        '
        'lb_Wez_DolaczDokum_WaterMark_FontSize
        '
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.AutoSize = True
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.Enabled = False
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.Location = New System.Drawing.Point(729, 296)
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.Name = "lb_Wez_DolaczDokum_WaterMark_FontSize"
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.Size = New System.Drawing.Size(90, 13)
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.TabIndex = 34
        Me.lb_Wez_DolaczDokum_WaterMark_FontSize.Text = "Rozmiar czcionki:"
        '
        'num_Wez_DolaczDokum_WaterMark_Pochyl
        '
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl.Enabled = False
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl.Location = New System.Drawing.Point(669, 294)
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl.Name = "num_Wez_DolaczDokum_WaterMark_Pochyl"
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl.Size = New System.Drawing.Size(54, 20)
        Me.num_Wez_DolaczDokum_WaterMark_Pochyl.TabIndex = 33
        '
        'lb_Wez_DolaczDokum_WaterMark_Pochyl
        '
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.AutoSize = True
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.Enabled = False
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.Location = New System.Drawing.Point(600, 296)
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.Name = "lb_Wez_DolaczDokum_WaterMark_Pochyl"
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.Size = New System.Drawing.Size(63, 13)
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.TabIndex = 32
        Me.lb_Wez_DolaczDokum_WaterMark_Pochyl.Text = "Nachylenie:"
        '
        'tx_Wez_DolaczDokum_WaterMark
        '
        Me.tx_Wez_DolaczDokum_WaterMark.Enabled = False
        Me.tx_Wez_DolaczDokum_WaterMark.Location = New System.Drawing.Point(192, 293)
        Me.tx_Wez_DolaczDokum_WaterMark.MaxLength = 70
        Me.tx_Wez_DolaczDokum_WaterMark.Name = "tx_Wez_DolaczDokum_WaterMark"
        Me.tx_Wez_DolaczDokum_WaterMark.Size = New System.Drawing.Size(390, 20)
        Me.tx_Wez_DolaczDokum_WaterMark.TabIndex = 31
        Me.tx_Wez_DolaczDokum_WaterMark.Text = "Elektroniczna kopia faktury"
        '
        'ch_Wez_DolaczDokum_WaterMark
        '
        Me.ch_Wez_DolaczDokum_WaterMark.AutoSize = True
        Me.ch_Wez_DolaczDokum_WaterMark.Enabled = False
        Me.ch_Wez_DolaczDokum_WaterMark.Location = New System.Drawing.Point(27, 295)
        Me.ch_Wez_DolaczDokum_WaterMark.Name = "ch_Wez_DolaczDokum_WaterMark"
        Me.ch_Wez_DolaczDokum_WaterMark.Size = New System.Drawing.Size(159, 17)
        Me.ch_Wez_DolaczDokum_WaterMark.TabIndex = 30
        Me.ch_Wez_DolaczDokum_WaterMark.Text = "Dodaj znak wodny do PDF: "
        Me.ch_Wez_DolaczDokum_WaterMark.UseVisualStyleBackColor = True
        '
        'ch_Wez_DolaczDokum
        '
        Me.ch_Wez_DolaczDokum.AutoSize = True
        Me.ch_Wez_DolaczDokum.Location = New System.Drawing.Point(8, 275)
        Me.ch_Wez_DolaczDokum.Name = "ch_Wez_DolaczDokum"
        Me.ch_Wez_DolaczDokum.Size = New System.Drawing.Size(332, 17)
        Me.ch_Wez_DolaczDokum.TabIndex = 29
        Me.ch_Wez_DolaczDokum.Text = "Dołącz wydruki dokumentow źródłowych w PDF (Faktur/Korekt)"
        Me.ch_Wez_DolaczDokum.UseVisualStyleBackColor = True
        '
        'cmb_Wez_Wyslij_Flaga
        '
        Me.cmb_Wez_Wyslij_Flaga.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_Wyslij_Flaga.Enabled = False
        Me.cmb_Wez_Wyslij_Flaga.FormattingEnabled = True
        Me.cmb_Wez_Wyslij_Flaga.Location = New System.Drawing.Point(305, 168)
        Me.cmb_Wez_Wyslij_Flaga.Name = "cmb_Wez_Wyslij_Flaga"
        Me.cmb_Wez_Wyslij_Flaga.Size = New System.Drawing.Size(427, 21)
        Me.cmb_Wez_Wyslij_Flaga.TabIndex = 19
        '
        'ch_Wez_Wyslij_Flaga
        '
        Me.ch_Wez_Wyslij_Flaga.AutoSize = True
        Me.ch_Wez_Wyslij_Flaga.Location = New System.Drawing.Point(8, 170)
        Me.ch_Wez_Wyslij_Flaga.Name = "ch_Wez_Wyslij_Flaga"
        Me.ch_Wez_Wyslij_Flaga.Size = New System.Drawing.Size(293, 17)
        Me.ch_Wez_Wyslij_Flaga.TabIndex = 18
        Me.ch_Wez_Wyslij_Flaga.Text = "Wysyłaj wezwania tylko oznaczone flagą. Wybierz flagę:"
        Me.ch_Wez_Wyslij_Flaga.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label13.Location = New System.Drawing.Point(8, 429)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(240, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Wzorce Treści Email wezwań do zapłaty:"
        '
        'dgv_dok_Wez
        '
        Me.dgv_dok_Wez.AllowUserToAddRows = False
        Me.dgv_dok_Wez.AllowUserToDeleteRows = False
        Me.dgv_dok_Wez.AllowUserToOrderColumns = True
        Me.dgv_dok_Wez.AllowUserToResizeRows = False
        Me.dgv_dok_Wez.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgv_dok_Wez.BackgroundColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True
        Me.dgv_dok_Wez.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv_dok_Wez.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok_Wez.Location = New System.Drawing.Point(8, 445)
        Me.dgv_dok_Wez.MultiSelect = False
        Me.dgv_dok_Wez.Name = "dgv_dok_Wez"
        Me.dgv_dok_Wez.ReadOnly = True
        Me.dgv_dok_Wez.RowHeadersVisible = False
        Me.dgv_dok_Wez.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok_Wez.Size = New System.Drawing.Size(827, 266)
        Me.dgv_dok_Wez.TabIndex = 49
        '
        'ch_Wez_WysokiPriorytet
        '
        Me.ch_Wez_WysokiPriorytet.AutoSize = True
        Me.ch_Wez_WysokiPriorytet.Location = New System.Drawing.Point(593, 248)
        Me.ch_Wez_WysokiPriorytet.Name = "ch_Wez_WysokiPriorytet"
        Me.ch_Wez_WysokiPriorytet.Size = New System.Drawing.Size(182, 17)
        Me.ch_Wez_WysokiPriorytet.TabIndex = 28
        Me.ch_Wez_WysokiPriorytet.Text = "Wyślij E-mail jako wysoki priorytet"
        Me.ch_Wez_WysokiPriorytet.UseVisualStyleBackColor = True
        '
        'lk_Wez_Cecha_Wysji_Wez_Tekst
        '
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.AutoSize = True
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.Enabled = False
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.Location = New System.Drawing.Point(24, 144)
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.Name = "lk_Wez_Cecha_Wysji_Wez_Tekst"
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.Size = New System.Drawing.Size(115, 13)
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.TabIndex = 16
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.TabStop = True
        Me.lk_Wez_Cecha_Wysji_Wez_Tekst.Text = "Wybierz Wersję Cecha"
        '
        'gr_wez_konfig
        '
        Me.gr_wez_konfig.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_wez_konfig.Controls.Add(Me.bt_wez_Zapisz)
        Me.gr_wez_konfig.Controls.Add(Me.bt_wez_Anuluj)
        Me.gr_wez_konfig.Location = New System.Drawing.Point(990, 514)
        Me.gr_wez_konfig.Name = "gr_wez_konfig"
        Me.gr_wez_konfig.Size = New System.Drawing.Size(124, 116)
        Me.gr_wez_konfig.TabIndex = 57
        Me.gr_wez_konfig.TabStop = False
        Me.gr_wez_konfig.Text = "Konfiguracja"
        '
        'bt_wez_Zapisz
        '
        Me.bt_wez_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_wez_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_wez_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wez_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_wez_Zapisz.Name = "bt_wez_Zapisz"
        Me.bt_wez_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_wez_Zapisz.TabIndex = 0
        Me.bt_wez_Zapisz.Text = "&Zapisz"
        Me.bt_wez_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_wez_Anuluj
        '
        Me.bt_wez_Anuluj.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_wez_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_wez_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wez_Anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_wez_Anuluj.Name = "bt_wez_Anuluj"
        Me.bt_wez_Anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_wez_Anuluj.TabIndex = 1
        Me.bt_wez_Anuluj.Text = "&Anuluj"
        Me.bt_wez_Anuluj.UseVisualStyleBackColor = True
        '
        'ch_Wez_PotwierdzeniePrzeczytania
        '
        Me.ch_Wez_PotwierdzeniePrzeczytania.AutoSize = True
        Me.ch_Wez_PotwierdzeniePrzeczytania.Location = New System.Drawing.Point(306, 249)
        Me.ch_Wez_PotwierdzeniePrzeczytania.Name = "ch_Wez_PotwierdzeniePrzeczytania"
        Me.ch_Wez_PotwierdzeniePrzeczytania.Size = New System.Drawing.Size(281, 17)
        Me.ch_Wez_PotwierdzeniePrzeczytania.TabIndex = 27
        Me.ch_Wez_PotwierdzeniePrzeczytania.Text = "Przy wysyłce E-mail proś o potwierdzenie przeczytania"
        Me.ch_Wez_PotwierdzeniePrzeczytania.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(213, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Magazyny z których nastąpi wysyłka faktur:"
        '
        'lk_Wez_Magazyny
        '
        Me.lk_Wez_Magazyny.AutoSize = True
        Me.lk_Wez_Magazyny.LinkColor = System.Drawing.Color.Black
        Me.lk_Wez_Magazyny.Location = New System.Drawing.Point(224, 16)
        Me.lk_Wez_Magazyny.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_Wez_Magazyny.Name = "lk_Wez_Magazyny"
        Me.lk_Wez_Magazyny.Size = New System.Drawing.Size(96, 13)
        Me.lk_Wez_Magazyny.TabIndex = 1
        Me.lk_Wez_Magazyny.TabStop = True
        Me.lk_Wez_Magazyny.Text = "Wybierz Magazyny"
        '
        'ch_Wez_ZapiszWindykacja
        '
        Me.ch_Wez_ZapiszWindykacja.AutoSize = True
        Me.ch_Wez_ZapiszWindykacja.Location = New System.Drawing.Point(8, 249)
        Me.ch_Wez_ZapiszWindykacja.Name = "ch_Wez_ZapiszWindykacja"
        Me.ch_Wez_ZapiszWindykacja.Size = New System.Drawing.Size(277, 17)
        Me.ch_Wez_ZapiszWindykacja.TabIndex = 26
        Me.ch_Wez_ZapiszWindykacja.Text = "Zapisz w module Windykacja informacje o Wezwaniu"
        Me.ch_Wez_ZapiszWindykacja.UseVisualStyleBackColor = True
        '
        'ch_Wez_Sciagalne
        '
        Me.ch_Wez_Sciagalne.AutoSize = True
        Me.ch_Wez_Sciagalne.Location = New System.Drawing.Point(8, 223)
        Me.ch_Wez_Sciagalne.Name = "ch_Wez_Sciagalne"
        Me.ch_Wez_Sciagalne.Size = New System.Drawing.Size(228, 17)
        Me.ch_Wez_Sciagalne.TabIndex = 23
        Me.ch_Wez_Sciagalne.Text = "Wezwania tylko do należności ściągalnych"
        Me.ch_Wez_Sciagalne.UseVisualStyleBackColor = True
        '
        'ch_Wez_powtorzwysylke_blad
        '
        Me.ch_Wez_powtorzwysylke_blad.AutoSize = True
        Me.ch_Wez_powtorzwysylke_blad.Location = New System.Drawing.Point(752, 170)
        Me.ch_Wez_powtorzwysylke_blad.Name = "ch_Wez_powtorzwysylke_blad"
        Me.ch_Wez_powtorzwysylke_blad.Size = New System.Drawing.Size(348, 17)
        Me.ch_Wez_powtorzwysylke_blad.TabIndex = 20
        Me.ch_Wez_powtorzwysylke_blad.Text = "W przypadku błędu powtórz wysyłkę wezwań w nastepnych dniach"
        Me.ch_Wez_powtorzwysylke_blad.UseVisualStyleBackColor = True
        '
        'lb_Wez_Dokumenty
        '
        Me.lb_Wez_Dokumenty.AutoSize = True
        Me.lb_Wez_Dokumenty.Location = New System.Drawing.Point(8, 197)
        Me.lb_Wez_Dokumenty.Name = "lb_Wez_Dokumenty"
        Me.lb_Wez_Dokumenty.Size = New System.Drawing.Size(155, 13)
        Me.lb_Wez_Dokumenty.TabIndex = 21
        Me.lb_Wez_Dokumenty.Text = "Jakie dokumenty na wezwaniu:"
        '
        'cmb_Wez_Dokumenty
        '
        Me.cmb_Wez_Dokumenty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_Dokumenty.FormattingEnabled = True
        Me.cmb_Wez_Dokumenty.Items.AddRange(New Object() {"Dokument, który przekroczył ilość dni oraz inne które są przeterminowane", "TYLKO dokument, który przekroczył ilość dni"})
        Me.cmb_Wez_Dokumenty.Location = New System.Drawing.Point(305, 194)
        Me.cmb_Wez_Dokumenty.Name = "cmb_Wez_Dokumenty"
        Me.cmb_Wez_Dokumenty.Size = New System.Drawing.Size(427, 21)
        Me.cmb_Wez_Dokumenty.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label7.Location = New System.Drawing.Point(749, 119)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(161, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Wysyłaj wezwania od dnia:"
        '
        'dt_wez
        '
        Me.dt_wez.CustomFormat = "yyyy-MM-dd"
        Me.dt_wez.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_wez.Location = New System.Drawing.Point(916, 116)
        Me.dt_wez.Name = "dt_wez"
        Me.dt_wez.Size = New System.Drawing.Size(93, 20)
        Me.dt_wez.TabIndex = 14
        '
        'cmb_Wez_Cecha_Wysji_Wez
        '
        Me.cmb_Wez_Cecha_Wysji_Wez.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_Cecha_Wysji_Wez.Enabled = False
        Me.cmb_Wez_Cecha_Wysji_Wez.FormattingEnabled = True
        Me.cmb_Wez_Cecha_Wysji_Wez.Location = New System.Drawing.Point(306, 142)
        Me.cmb_Wez_Cecha_Wysji_Wez.Name = "cmb_Wez_Cecha_Wysji_Wez"
        Me.cmb_Wez_Cecha_Wysji_Wez.Size = New System.Drawing.Size(426, 21)
        Me.cmb_Wez_Cecha_Wysji_Wez.TabIndex = 17
        '
        'ch_Wez_Cecha_Wysji_Wez
        '
        Me.ch_Wez_Cecha_Wysji_Wez.AutoSize = True
        Me.ch_Wez_Cecha_Wysji_Wez.Location = New System.Drawing.Point(8, 144)
        Me.ch_Wez_Cecha_Wysji_Wez.Name = "ch_Wez_Cecha_Wysji_Wez"
        Me.ch_Wez_Cecha_Wysji_Wez.Size = New System.Drawing.Size(15, 14)
        Me.ch_Wez_Cecha_Wysji_Wez.TabIndex = 15
        Me.ch_Wez_Cecha_Wysji_Wez.UseVisualStyleBackColor = True
        '
        'cmb_Wez_PoleWlasne_Email
        '
        Me.cmb_Wez_PoleWlasne_Email.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Wez_PoleWlasne_Email.Enabled = False
        Me.cmb_Wez_PoleWlasne_Email.FormattingEnabled = True
        Me.cmb_Wez_PoleWlasne_Email.Location = New System.Drawing.Point(306, 64)
        Me.cmb_Wez_PoleWlasne_Email.Name = "cmb_Wez_PoleWlasne_Email"
        Me.cmb_Wez_PoleWlasne_Email.Size = New System.Drawing.Size(426, 21)
        Me.cmb_Wez_PoleWlasne_Email.TabIndex = 5
        '
        'ch_Wez_PoleWlasne_Email
        '
        Me.ch_Wez_PoleWlasne_Email.AutoSize = True
        Me.ch_Wez_PoleWlasne_Email.Location = New System.Drawing.Point(8, 66)
        Me.ch_Wez_PoleWlasne_Email.Name = "ch_Wez_PoleWlasne_Email"
        Me.ch_Wez_PoleWlasne_Email.Size = New System.Drawing.Size(262, 17)
        Me.ch_Wez_PoleWlasne_Email.TabIndex = 4
        Me.ch_Wez_PoleWlasne_Email.Text = "Pole własne w kontrahentach. E-mail do wezwań:"
        Me.ch_Wez_PoleWlasne_Email.UseVisualStyleBackColor = True
        '
        'ch_Wez_EmailGlowny
        '
        Me.ch_Wez_EmailGlowny.AutoSize = True
        Me.ch_Wez_EmailGlowny.Enabled = False
        Me.ch_Wez_EmailGlowny.Location = New System.Drawing.Point(752, 66)
        Me.ch_Wez_EmailGlowny.Name = "ch_Wez_EmailGlowny"
        Me.ch_Wez_EmailGlowny.Size = New System.Drawing.Size(315, 17)
        Me.ch_Wez_EmailGlowny.TabIndex = 6
        Me.ch_Wez_EmailGlowny.Text = "Czy brać do wysyłki pod uwagę Email główny w danych firmy"
        Me.ch_Wez_EmailGlowny.UseVisualStyleBackColor = True
        '
        'tx_Wez_Kopia_email
        '
        Me.tx_Wez_Kopia_email.Enabled = False
        Me.tx_Wez_Kopia_email.Location = New System.Drawing.Point(306, 116)
        Me.tx_Wez_Kopia_email.MaxLength = 255
        Me.tx_Wez_Kopia_email.Name = "tx_Wez_Kopia_email"
        Me.tx_Wez_Kopia_email.Size = New System.Drawing.Size(426, 20)
        Me.tx_Wez_Kopia_email.TabIndex = 12
        '
        'ch_Wez_Kopia_email
        '
        Me.ch_Wez_Kopia_email.AutoSize = True
        Me.ch_Wez_Kopia_email.Location = New System.Drawing.Point(8, 118)
        Me.ch_Wez_Kopia_email.Name = "ch_Wez_Kopia_email"
        Me.ch_Wez_Kopia_email.Size = New System.Drawing.Size(218, 17)
        Me.ch_Wez_Kopia_email.TabIndex = 11
        Me.ch_Wez_Kopia_email.Text = "Wyślij kopie wiadomości E-mail na adres:"
        Me.ch_Wez_Kopia_email.UseVisualStyleBackColor = True
        '
        'bt_Wez_zapisz_html_pdf
        '
        Me.bt_Wez_zapisz_html_pdf.Enabled = False
        Me.bt_Wez_zapisz_html_pdf.Location = New System.Drawing.Point(752, 86)
        Me.bt_Wez_zapisz_html_pdf.Name = "bt_Wez_zapisz_html_pdf"
        Me.bt_Wez_zapisz_html_pdf.Size = New System.Drawing.Size(119, 27)
        Me.bt_Wez_zapisz_html_pdf.TabIndex = 10
        Me.bt_Wez_zapisz_html_pdf.Text = "Wybierz Katalog"
        Me.bt_Wez_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'tx_Wez_zapisz_html_pdf
        '
        Me.tx_Wez_zapisz_html_pdf.Enabled = False
        Me.tx_Wez_zapisz_html_pdf.Location = New System.Drawing.Point(385, 90)
        Me.tx_Wez_zapisz_html_pdf.MaxLength = 255
        Me.tx_Wez_zapisz_html_pdf.Name = "tx_Wez_zapisz_html_pdf"
        Me.tx_Wez_zapisz_html_pdf.Size = New System.Drawing.Size(347, 20)
        Me.tx_Wez_zapisz_html_pdf.TabIndex = 9
        '
        'ch_Wez_zapisz_html_pdf
        '
        Me.ch_Wez_zapisz_html_pdf.AutoSize = True
        Me.ch_Wez_zapisz_html_pdf.Location = New System.Drawing.Point(8, 92)
        Me.ch_Wez_zapisz_html_pdf.Name = "ch_Wez_zapisz_html_pdf"
        Me.ch_Wez_zapisz_html_pdf.Size = New System.Drawing.Size(15, 14)
        Me.ch_Wez_zapisz_html_pdf.TabIndex = 7
        Me.ch_Wez_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'bt_Wez_PodgladHTML_PDF
        '
        Me.bt_Wez_PodgladHTML_PDF.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_PodgladHTML_PDF.Image = My.Resources.Resources.Zoom_In_16x16
        Me.bt_Wez_PodgladHTML_PDF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_PodgladHTML_PDF.Location = New System.Drawing.Point(950, 671)
        Me.bt_Wez_PodgladHTML_PDF.Name = "bt_Wez_PodgladHTML_PDF"
        Me.bt_Wez_PodgladHTML_PDF.Size = New System.Drawing.Size(103, 40)
        Me.bt_Wez_PodgladHTML_PDF.TabIndex = 55
        Me.bt_Wez_PodgladHTML_PDF.Text = "Podgląd PDF"
        Me.bt_Wez_PodgladHTML_PDF.UseVisualStyleBackColor = True
        '
        'bt_Wez_PodgladHTML
        '
        Me.bt_Wez_PodgladHTML.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_PodgladHTML.Image = My.Resources.Resources.Zoom_In_16x16
        Me.bt_Wez_PodgladHTML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_PodgladHTML.Location = New System.Drawing.Point(841, 671)
        Me.bt_Wez_PodgladHTML.Name = "bt_Wez_PodgladHTML"
        Me.bt_Wez_PodgladHTML.Size = New System.Drawing.Size(103, 40)
        Me.bt_Wez_PodgladHTML.TabIndex = 54
        Me.bt_Wez_PodgladHTML.Text = "Podgląd Wiadomości"
        Me.bt_Wez_PodgladHTML.UseVisualStyleBackColor = True
        '
        'bt_Wez_Usun
        '
        Me.bt_Wez_Usun.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_Usun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_Wez_Usun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_Usun.Location = New System.Drawing.Point(841, 560)
        Me.bt_Wez_Usun.Name = "bt_Wez_Usun"
        Me.bt_Wez_Usun.Size = New System.Drawing.Size(103, 32)
        Me.bt_Wez_Usun.TabIndex = 52
        Me.bt_Wez_Usun.Text = "&Usuń"
        Me.bt_Wez_Usun.UseVisualStyleBackColor = True
        '
        'bt_Wez_Popraw
        '
        Me.bt_Wez_Popraw.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_Popraw.Image = My.Resources.Resources.Edit_16x16
        Me.bt_Wez_Popraw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_Popraw.Location = New System.Drawing.Point(841, 522)
        Me.bt_Wez_Popraw.Name = "bt_Wez_Popraw"
        Me.bt_Wez_Popraw.Size = New System.Drawing.Size(103, 32)
        Me.bt_Wez_Popraw.TabIndex = 51
        Me.bt_Wez_Popraw.Text = "&Popraw"
        Me.bt_Wez_Popraw.UseVisualStyleBackColor = True
        '
        'bt_Wez_Dodaj
        '
        Me.bt_Wez_Dodaj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_Dodaj.Image = My.Resources.Resources.Add_16x16
        Me.bt_Wez_Dodaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_Dodaj.Location = New System.Drawing.Point(841, 484)
        Me.bt_Wez_Dodaj.Name = "bt_Wez_Dodaj"
        Me.bt_Wez_Dodaj.Size = New System.Drawing.Size(103, 32)
        Me.bt_Wez_Dodaj.TabIndex = 50
        Me.bt_Wez_Dodaj.Text = "&Dodaj"
        Me.bt_Wez_Dodaj.UseVisualStyleBackColor = True
        '
        'bt_Wez_EmailTestowy
        '
        Me.bt_Wez_EmailTestowy.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Wez_EmailTestowy.Image = CType(resources.GetObject("bt_Wez_EmailTestowy.Image"), System.Drawing.Image)
        Me.bt_Wez_EmailTestowy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wez_EmailTestowy.Location = New System.Drawing.Point(841, 625)
        Me.bt_Wez_EmailTestowy.Name = "bt_Wez_EmailTestowy"
        Me.bt_Wez_EmailTestowy.Size = New System.Drawing.Size(103, 40)
        Me.bt_Wez_EmailTestowy.TabIndex = 53
        Me.bt_Wez_EmailTestowy.Text = "Email testowy"
        Me.bt_Wez_EmailTestowy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_Wez_EmailTestowy.UseVisualStyleBackColor = True
        '
        'tb_Mailing
        '
        Me.tb_Mailing.BackColor = System.Drawing.Color.LightGray
        Me.tb_Mailing.Controls.Add(Me.lb_Mail_Email)
        Me.tb_Mailing.Controls.Add(Me.lk_Mail_Email)
        Me.tb_Mailing.Controls.Add(Me.lk_Mail_zapisz_html_pdf)
        Me.tb_Mailing.Controls.Add(Me.Label1)
        Me.tb_Mailing.Controls.Add(Me.dt_MailKhStart)
        Me.tb_Mailing.Controls.Add(Me.lb_dok_Mail)
        Me.tb_Mailing.Controls.Add(Me.dgv_dok_Mail)
        Me.tb_Mailing.Controls.Add(Me.gr_Mail_konfig)
        Me.tb_Mailing.Controls.Add(Me.cmb_Mail_PoleWlasne_Email)
        Me.tb_Mailing.Controls.Add(Me.ch_Mail_PoleWlasne_Email)
        Me.tb_Mailing.Controls.Add(Me.ch_Mail_EmailGlowny)
        Me.tb_Mailing.Controls.Add(Me.tx_Mail_Kopia_email)
        Me.tb_Mailing.Controls.Add(Me.ch_Mail_Kopia_email)
        Me.tb_Mailing.Controls.Add(Me.bt_Mail_zapisz_html_pdf)
        Me.tb_Mailing.Controls.Add(Me.tx_Mail_zapisz_html_pdf)
        Me.tb_Mailing.Controls.Add(Me.ch_Mail_zapisz_html_pdf)
        Me.tb_Mailing.Controls.Add(Me.bt_Mail_PodgladHTML)
        Me.tb_Mailing.Controls.Add(Me.bt_Mail_Usun)
        Me.tb_Mailing.Controls.Add(Me.bt_Mail_Popraw)
        Me.tb_Mailing.Controls.Add(Me.bt_Mail_Dodaj)
        Me.tb_Mailing.Controls.Add(Me.bt_Mail_email_testowy)
        Me.tb_Mailing.Location = New System.Drawing.Point(4, 22)
        Me.tb_Mailing.Name = "tb_Mailing"
        Me.tb_Mailing.Size = New System.Drawing.Size(1135, 720)
        Me.tb_Mailing.TabIndex = 5
        Me.tb_Mailing.Text = "Informacje do klientów"
        '
        'lb_Mail_Email
        '
        Me.lb_Mail_Email.AutoSize = True
        Me.lb_Mail_Email.Location = New System.Drawing.Point(6, 15)
        Me.lb_Mail_Email.Name = "lb_Mail_Email"
        Me.lb_Mail_Email.Size = New System.Drawing.Size(165, 13)
        Me.lb_Mail_Email.TabIndex = 0
        Me.lb_Mail_Email.Text = "Konto E-mail do realizacji wysyłki:"
        '
        'lk_Mail_Email
        '
        Me.lk_Mail_Email.AutoSize = True
        Me.lk_Mail_Email.LinkColor = System.Drawing.Color.Black
        Me.lk_Mail_Email.Location = New System.Drawing.Point(226, 15)
        Me.lk_Mail_Email.MaximumSize = New System.Drawing.Size(940, 13)
        Me.lk_Mail_Email.Name = "lk_Mail_Email"
        Me.lk_Mail_Email.Size = New System.Drawing.Size(104, 13)
        Me.lk_Mail_Email.TabIndex = 1
        Me.lk_Mail_Email.TabStop = True
        Me.lk_Mail_Email.Text = "Wybierz Konto Email"
        '
        'lk_Mail_zapisz_html_pdf
        '
        Me.lk_Mail_zapisz_html_pdf.AutoSize = True
        Me.lk_Mail_zapisz_html_pdf.Enabled = False
        Me.lk_Mail_zapisz_html_pdf.LinkColor = System.Drawing.Color.Black
        Me.lk_Mail_zapisz_html_pdf.Location = New System.Drawing.Point(24, 93)
        Me.lk_Mail_zapisz_html_pdf.Name = "lk_Mail_zapisz_html_pdf"
        Me.lk_Mail_zapisz_html_pdf.Size = New System.Drawing.Size(116, 13)
        Me.lk_Mail_zapisz_html_pdf.TabIndex = 6
        Me.lk_Mail_zapisz_html_pdf.TabStop = True
        Me.lk_Mail_zapisz_html_pdf.Text = "Wybierz Wersję Zapisu"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 147)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(279, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Obsługa kontrahentów dodanych po (tryb auto):"
        '
        'dt_MailKhStart
        '
        Me.dt_MailKhStart.CustomFormat = "yyyy-MM-dd"
        Me.dt_MailKhStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_MailKhStart.Location = New System.Drawing.Point(332, 143)
        Me.dt_MailKhStart.Name = "dt_MailKhStart"
        Me.dt_MailKhStart.Size = New System.Drawing.Size(93, 20)
        Me.dt_MailKhStart.TabIndex = 12
        '
        'lb_dok_Mail
        '
        Me.lb_dok_Mail.AutoSize = True
        Me.lb_dok_Mail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_dok_Mail.Location = New System.Drawing.Point(8, 381)
        Me.lb_dok_Mail.Name = "lb_dok_Mail"
        Me.lb_dok_Mail.Size = New System.Drawing.Size(254, 13)
        Me.lb_dok_Mail.TabIndex = 13
        Me.lb_dok_Mail.Text = "Wzorce Treści Email informacji do klientów:"
        '
        'dgv_dok_Mail
        '
        Me.dgv_dok_Mail.AllowUserToAddRows = False
        Me.dgv_dok_Mail.AllowUserToDeleteRows = False
        Me.dgv_dok_Mail.AllowUserToOrderColumns = True
        Me.dgv_dok_Mail.AllowUserToResizeRows = False
        Me.dgv_dok_Mail.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgv_dok_Mail.BackgroundColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True
        Me.dgv_dok_Mail.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgv_dok_Mail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok_Mail.Location = New System.Drawing.Point(8, 397)
        Me.dgv_dok_Mail.MultiSelect = False
        Me.dgv_dok_Mail.Name = "dgv_dok_Mail"
        Me.dgv_dok_Mail.ReadOnly = True
        Me.dgv_dok_Mail.RowHeadersVisible = False
        Me.dgv_dok_Mail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok_Mail.Size = New System.Drawing.Size(827, 314)
        Me.dgv_dok_Mail.TabIndex = 14
        '
        'gr_Mail_konfig
        '
        Me.gr_Mail_konfig.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_Mail_konfig.Controls.Add(Me.bt_Mail_Zapisz)
        Me.gr_Mail_konfig.Controls.Add(Me.bt_Mail_Anuluj)
        Me.gr_Mail_konfig.Location = New System.Drawing.Point(990, 514)
        Me.gr_Mail_konfig.Name = "gr_Mail_konfig"
        Me.gr_Mail_konfig.Size = New System.Drawing.Size(124, 116)
        Me.gr_Mail_konfig.TabIndex = 20
        Me.gr_Mail_konfig.TabStop = False
        Me.gr_Mail_konfig.Text = "Konfiguracja"
        '
        'bt_Mail_Zapisz
        '
        Me.bt_Mail_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_Mail_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_Mail_Zapisz.Name = "bt_Mail_Zapisz"
        Me.bt_Mail_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_Mail_Zapisz.TabIndex = 0
        Me.bt_Mail_Zapisz.Text = "&Zapisz"
        Me.bt_Mail_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_Mail_Anuluj
        '
        Me.bt_Mail_Anuluj.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_Mail_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_Anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_Mail_Anuluj.Name = "bt_Mail_Anuluj"
        Me.bt_Mail_Anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_Mail_Anuluj.TabIndex = 1
        Me.bt_Mail_Anuluj.Text = "&Anuluj"
        Me.bt_Mail_Anuluj.UseVisualStyleBackColor = True
        '
        'cmb_Mail_PoleWlasne_Email
        '
        Me.cmb_Mail_PoleWlasne_Email.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Mail_PoleWlasne_Email.Enabled = False
        Me.cmb_Mail_PoleWlasne_Email.FormattingEnabled = True
        Me.cmb_Mail_PoleWlasne_Email.Location = New System.Drawing.Point(332, 39)
        Me.cmb_Mail_PoleWlasne_Email.Name = "cmb_Mail_PoleWlasne_Email"
        Me.cmb_Mail_PoleWlasne_Email.Size = New System.Drawing.Size(399, 21)
        Me.cmb_Mail_PoleWlasne_Email.TabIndex = 3
        '
        'ch_Mail_PoleWlasne_Email
        '
        Me.ch_Mail_PoleWlasne_Email.AutoSize = True
        Me.ch_Mail_PoleWlasne_Email.Location = New System.Drawing.Point(8, 41)
        Me.ch_Mail_PoleWlasne_Email.Name = "ch_Mail_PoleWlasne_Email"
        Me.ch_Mail_PoleWlasne_Email.Size = New System.Drawing.Size(302, 17)
        Me.ch_Mail_PoleWlasne_Email.TabIndex = 2
        Me.ch_Mail_PoleWlasne_Email.Text = "Pole własne w kontrahentach. E-mail do wysyłki informacji"
        Me.ch_Mail_PoleWlasne_Email.UseVisualStyleBackColor = True
        '
        'ch_Mail_EmailGlowny
        '
        Me.ch_Mail_EmailGlowny.AutoSize = True
        Me.ch_Mail_EmailGlowny.Enabled = False
        Me.ch_Mail_EmailGlowny.Location = New System.Drawing.Point(8, 67)
        Me.ch_Mail_EmailGlowny.Name = "ch_Mail_EmailGlowny"
        Me.ch_Mail_EmailGlowny.Size = New System.Drawing.Size(315, 17)
        Me.ch_Mail_EmailGlowny.TabIndex = 4
        Me.ch_Mail_EmailGlowny.Text = "Czy brać do wysyłki pod uwagę Email główny w danych firmy"
        Me.ch_Mail_EmailGlowny.UseVisualStyleBackColor = True
        '
        'tx_Mail_Kopia_email
        '
        Me.tx_Mail_Kopia_email.Enabled = False
        Me.tx_Mail_Kopia_email.Location = New System.Drawing.Point(332, 117)
        Me.tx_Mail_Kopia_email.MaxLength = 255
        Me.tx_Mail_Kopia_email.Name = "tx_Mail_Kopia_email"
        Me.tx_Mail_Kopia_email.Size = New System.Drawing.Size(399, 20)
        Me.tx_Mail_Kopia_email.TabIndex = 10
        '
        'ch_Mail_Kopia_email
        '
        Me.ch_Mail_Kopia_email.AutoSize = True
        Me.ch_Mail_Kopia_email.Location = New System.Drawing.Point(8, 119)
        Me.ch_Mail_Kopia_email.Name = "ch_Mail_Kopia_email"
        Me.ch_Mail_Kopia_email.Size = New System.Drawing.Size(218, 17)
        Me.ch_Mail_Kopia_email.TabIndex = 9
        Me.ch_Mail_Kopia_email.Text = "Wyślij kopie wiadomości E-mail na adres:"
        Me.ch_Mail_Kopia_email.UseVisualStyleBackColor = True
        '
        'bt_Mail_zapisz_html_pdf
        '
        Me.bt_Mail_zapisz_html_pdf.Enabled = False
        Me.bt_Mail_zapisz_html_pdf.Location = New System.Drawing.Point(752, 87)
        Me.bt_Mail_zapisz_html_pdf.Name = "bt_Mail_zapisz_html_pdf"
        Me.bt_Mail_zapisz_html_pdf.Size = New System.Drawing.Size(119, 27)
        Me.bt_Mail_zapisz_html_pdf.TabIndex = 8
        Me.bt_Mail_zapisz_html_pdf.Text = "Wybierz Katalog"
        Me.bt_Mail_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'tx_Mail_zapisz_html_pdf
        '
        Me.tx_Mail_zapisz_html_pdf.Enabled = False
        Me.tx_Mail_zapisz_html_pdf.Location = New System.Drawing.Point(385, 91)
        Me.tx_Mail_zapisz_html_pdf.MaxLength = 255
        Me.tx_Mail_zapisz_html_pdf.Name = "tx_Mail_zapisz_html_pdf"
        Me.tx_Mail_zapisz_html_pdf.Size = New System.Drawing.Size(346, 20)
        Me.tx_Mail_zapisz_html_pdf.TabIndex = 7
        '
        'ch_Mail_zapisz_html_pdf
        '
        Me.ch_Mail_zapisz_html_pdf.AutoSize = True
        Me.ch_Mail_zapisz_html_pdf.Location = New System.Drawing.Point(8, 93)
        Me.ch_Mail_zapisz_html_pdf.Name = "ch_Mail_zapisz_html_pdf"
        Me.ch_Mail_zapisz_html_pdf.Size = New System.Drawing.Size(15, 14)
        Me.ch_Mail_zapisz_html_pdf.TabIndex = 5
        Me.ch_Mail_zapisz_html_pdf.UseVisualStyleBackColor = True
        '
        'bt_Mail_PodgladHTML
        '
        Me.bt_Mail_PodgladHTML.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_PodgladHTML.Image = My.Resources.Resources.Zoom_In_16x16
        Me.bt_Mail_PodgladHTML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_PodgladHTML.Location = New System.Drawing.Point(841, 671)
        Me.bt_Mail_PodgladHTML.Name = "bt_Mail_PodgladHTML"
        Me.bt_Mail_PodgladHTML.Size = New System.Drawing.Size(103, 40)
        Me.bt_Mail_PodgladHTML.TabIndex = 19
        Me.bt_Mail_PodgladHTML.Text = "Podgląd Wiadomości"
        Me.bt_Mail_PodgladHTML.UseVisualStyleBackColor = True
        '
        'bt_Mail_Usun
        '
        Me.bt_Mail_Usun.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_Usun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_Mail_Usun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_Usun.Location = New System.Drawing.Point(841, 560)
        Me.bt_Mail_Usun.Name = "bt_Mail_Usun"
        Me.bt_Mail_Usun.Size = New System.Drawing.Size(103, 32)
        Me.bt_Mail_Usun.TabIndex = 17
        Me.bt_Mail_Usun.Text = "&Usuń"
        Me.bt_Mail_Usun.UseVisualStyleBackColor = True
        '
        'bt_Mail_Popraw
        '
        Me.bt_Mail_Popraw.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_Popraw.Image = My.Resources.Resources.Edit_16x16
        Me.bt_Mail_Popraw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_Popraw.Location = New System.Drawing.Point(841, 522)
        Me.bt_Mail_Popraw.Name = "bt_Mail_Popraw"
        Me.bt_Mail_Popraw.Size = New System.Drawing.Size(103, 32)
        Me.bt_Mail_Popraw.TabIndex = 16
        Me.bt_Mail_Popraw.Text = "&Popraw"
        Me.bt_Mail_Popraw.UseVisualStyleBackColor = True
        '
        'bt_Mail_Dodaj
        '
        Me.bt_Mail_Dodaj.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_Dodaj.Image = My.Resources.Resources.Add_16x16
        Me.bt_Mail_Dodaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_Dodaj.Location = New System.Drawing.Point(841, 484)
        Me.bt_Mail_Dodaj.Name = "bt_Mail_Dodaj"
        Me.bt_Mail_Dodaj.Size = New System.Drawing.Size(103, 32)
        Me.bt_Mail_Dodaj.TabIndex = 15
        Me.bt_Mail_Dodaj.Text = "&Dodaj"
        Me.bt_Mail_Dodaj.UseVisualStyleBackColor = True
        '
        'bt_Mail_email_testowy
        '
        Me.bt_Mail_email_testowy.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_Mail_email_testowy.Image = CType(resources.GetObject("bt_Mail_email_testowy.Image"), System.Drawing.Image)
        Me.bt_Mail_email_testowy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Mail_email_testowy.Location = New System.Drawing.Point(841, 625)
        Me.bt_Mail_email_testowy.Name = "bt_Mail_email_testowy"
        Me.bt_Mail_email_testowy.Size = New System.Drawing.Size(103, 40)
        Me.bt_Mail_email_testowy.TabIndex = 18
        Me.bt_Mail_email_testowy.Text = "Email testowy"
        Me.bt_Mail_email_testowy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_Mail_email_testowy.UseVisualStyleBackColor = True
        '
        'tb_Upr
        '
        Me.tb_Upr.BackColor = System.Drawing.Color.MistyRose
        Me.tb_Upr.Controls.Add(Me.lb_upr_info)
        Me.tb_Upr.Controls.Add(Me.gr_upr_konfig)
        Me.tb_Upr.Controls.Add(Me.lb_upr_BlokadaPoprawyDok)
        Me.tb_Upr.Controls.Add(Me.lk_upr_BlokadaPoprawyDok)
        Me.tb_Upr.Controls.Add(Me.ch_upr_BlokadaPoprawyDok)
        Me.tb_Upr.Controls.Add(Me.lb_upr_UruchomKonfiguracje)
        Me.tb_Upr.Controls.Add(Me.lk_upr_UruchomKonfiguracje)
        Me.tb_Upr.Controls.Add(Me.lb_upr_UruchomProgram)
        Me.tb_Upr.Controls.Add(Me.lk_upr_UruchomProgram)
        Me.tb_Upr.Location = New System.Drawing.Point(4, 22)
        Me.tb_Upr.Name = "tb_Upr"
        Me.tb_Upr.Size = New System.Drawing.Size(1135, 720)
        Me.tb_Upr.TabIndex = 4
        Me.tb_Upr.Text = "Uprawnienia"
        '
        'lb_upr_info
        '
        Me.lb_upr_info.AutoSize = True
        Me.lb_upr_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_upr_info.Location = New System.Drawing.Point(7, 154)
        Me.lb_upr_info.Name = "lb_upr_info"
        Me.lb_upr_info.Size = New System.Drawing.Size(1024, 20)
        Me.lb_upr_info.TabIndex = 8
        Me.lb_upr_info.Text = "Uwaga ! Bez względu na powyższe ustawienia użytkownik ""Szef/Administrator"" będzie miał zawsze uprawnienia do wszystkiego"
        '
        'gr_upr_konfig
        '
        Me.gr_upr_konfig.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.gr_upr_konfig.Controls.Add(Me.bt_upr_Zapisz)
        Me.gr_upr_konfig.Controls.Add(Me.bt_upr_Anuluj)
        Me.gr_upr_konfig.Location = New System.Drawing.Point(990, 514)
        Me.gr_upr_konfig.Name = "gr_upr_konfig"
        Me.gr_upr_konfig.Size = New System.Drawing.Size(124, 116)
        Me.gr_upr_konfig.TabIndex = 7
        Me.gr_upr_konfig.TabStop = False
        Me.gr_upr_konfig.Text = "Konfiguracja"
        '
        'bt_upr_Zapisz
        '
        Me.bt_upr_Zapisz.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_upr_Zapisz.Image = My.Resources.Resources.Save_16x16
        Me.bt_upr_Zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_upr_Zapisz.Location = New System.Drawing.Point(11, 24)
        Me.bt_upr_Zapisz.Name = "bt_upr_Zapisz"
        Me.bt_upr_Zapisz.Size = New System.Drawing.Size(103, 32)
        Me.bt_upr_Zapisz.TabIndex = 0
        Me.bt_upr_Zapisz.Text = "&Zapisz"
        Me.bt_upr_Zapisz.UseVisualStyleBackColor = True
        '
        'bt_upr_Anuluj
        '
        Me.bt_upr_Anuluj.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_upr_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_upr_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_upr_Anuluj.Location = New System.Drawing.Point(11, 66)
        Me.bt_upr_Anuluj.Name = "bt_upr_Anuluj"
        Me.bt_upr_Anuluj.Size = New System.Drawing.Size(103, 32)
        Me.bt_upr_Anuluj.TabIndex = 1
        Me.bt_upr_Anuluj.Text = "&Anuluj"
        Me.bt_upr_Anuluj.UseVisualStyleBackColor = True
        '
        'lb_upr_BlokadaPoprawyDok
        '
        Me.lb_upr_BlokadaPoprawyDok.AutoSize = True
        Me.lb_upr_BlokadaPoprawyDok.Enabled = False
        Me.lb_upr_BlokadaPoprawyDok.Location = New System.Drawing.Point(24, 116)
        Me.lb_upr_BlokadaPoprawyDok.Name = "lb_upr_BlokadaPoprawyDok"
        Me.lb_upr_BlokadaPoprawyDok.Size = New System.Drawing.Size(272, 13)
        Me.lb_upr_BlokadaPoprawyDok.TabIndex = 5
        Me.lb_upr_BlokadaPoprawyDok.Text = "Kto może poprawiać wysłane elektronicznie dokumenty:"
        '
        'lk_upr_BlokadaPoprawyDok
        '
        Me.lk_upr_BlokadaPoprawyDok.AutoSize = True
        Me.lk_upr_BlokadaPoprawyDok.Enabled = False
        Me.lk_upr_BlokadaPoprawyDok.LinkColor = System.Drawing.Color.Black
        Me.lk_upr_BlokadaPoprawyDok.Location = New System.Drawing.Point(302, 116)
        Me.lk_upr_BlokadaPoprawyDok.MaximumSize = New System.Drawing.Size(830, 13)
        Me.lk_upr_BlokadaPoprawyDok.Name = "lk_upr_BlokadaPoprawyDok"
        Me.lk_upr_BlokadaPoprawyDok.Size = New System.Drawing.Size(117, 13)
        Me.lk_upr_BlokadaPoprawyDok.TabIndex = 6
        Me.lk_upr_BlokadaPoprawyDok.TabStop = True
        Me.lk_upr_BlokadaPoprawyDok.Text = "Wybierz Użytkowników"
        '
        'ch_upr_BlokadaPoprawyDok
        '
        Me.ch_upr_BlokadaPoprawyDok.AutoSize = True
        Me.ch_upr_BlokadaPoprawyDok.Location = New System.Drawing.Point(11, 96)
        Me.ch_upr_BlokadaPoprawyDok.Name = "ch_upr_BlokadaPoprawyDok"
        Me.ch_upr_BlokadaPoprawyDok.Size = New System.Drawing.Size(463, 17)
        Me.ch_upr_BlokadaPoprawyDok.TabIndex = 4
        Me.ch_upr_BlokadaPoprawyDok.Text = "Włącz blokadę poprawy wysłanych elektronicznie (e-mailem) dokumentów FS/KFS/PAi/WZ"
        Me.ch_upr_BlokadaPoprawyDok.UseVisualStyleBackColor = True
        '
        'lb_upr_UruchomKonfiguracje
        '
        Me.lb_upr_UruchomKonfiguracje.AutoSize = True
        Me.lb_upr_UruchomKonfiguracje.Location = New System.Drawing.Point(8, 65)
        Me.lb_upr_UruchomKonfiguracje.Name = "lb_upr_UruchomKonfiguracje"
        Me.lb_upr_UruchomKonfiguracje.Size = New System.Drawing.Size(220, 13)
        Me.lb_upr_UruchomKonfiguracje.TabIndex = 2
        Me.lb_upr_UruchomKonfiguracje.Text = "Kto może uruchamiać konfigurację programu:"
        '
        'lk_upr_UruchomKonfiguracje
        '
        Me.lk_upr_UruchomKonfiguracje.AutoSize = True
        Me.lk_upr_UruchomKonfiguracje.LinkColor = System.Drawing.Color.Black
        Me.lk_upr_UruchomKonfiguracje.Location = New System.Drawing.Point(234, 65)
        Me.lk_upr_UruchomKonfiguracje.MaximumSize = New System.Drawing.Size(885, 13)
        Me.lk_upr_UruchomKonfiguracje.Name = "lk_upr_UruchomKonfiguracje"
        Me.lk_upr_UruchomKonfiguracje.Size = New System.Drawing.Size(117, 13)
        Me.lk_upr_UruchomKonfiguracje.TabIndex = 3
        Me.lk_upr_UruchomKonfiguracje.TabStop = True
        Me.lk_upr_UruchomKonfiguracje.Text = "Wybierz Użytkowników"
        '
        'lb_upr_UruchomProgram
        '
        Me.lb_upr_UruchomProgram.AutoSize = True
        Me.lb_upr_UruchomProgram.Location = New System.Drawing.Point(8, 39)
        Me.lb_upr_UruchomProgram.Name = "lb_upr_UruchomProgram"
        Me.lb_upr_UruchomProgram.Size = New System.Drawing.Size(153, 13)
        Me.lb_upr_UruchomProgram.TabIndex = 0
        Me.lb_upr_UruchomProgram.Text = "Kto może uruchamiać program:"
        '
        'lk_upr_UruchomProgram
        '
        Me.lk_upr_UruchomProgram.AutoSize = True
        Me.lk_upr_UruchomProgram.LinkColor = System.Drawing.Color.Black
        Me.lk_upr_UruchomProgram.Location = New System.Drawing.Point(234, 39)
        Me.lk_upr_UruchomProgram.MaximumSize = New System.Drawing.Size(885, 13)
        Me.lk_upr_UruchomProgram.Name = "lk_upr_UruchomProgram"
        Me.lk_upr_UruchomProgram.Size = New System.Drawing.Size(117, 13)
        Me.lk_upr_UruchomProgram.TabIndex = 1
        Me.lk_upr_UruchomProgram.TabStop = True
        Me.lk_upr_UruchomProgram.Text = "Wybierz Użytkowników"
        '
        'fm_konfiguracja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1143, 746)
        Me.Controls.Add(Me.tbc)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1159, 750)
        Me.Name = "fm_konfiguracja"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Konfiguracja Programu"
        Me.gr_email.ResumeLayout(False)
        Me.gr_email.PerformLayout()
        CType(Me.dgvEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_KSEF_paczka, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbc.ResumeLayout(False)
        Me.tb_Og.ResumeLayout(False)
        Me.gr_og_zapisz.ResumeLayout(False)
        Me.gr_opcje.ResumeLayout(False)
        Me.gr_opcje.PerformLayout()
        CType(Me.num_Ogolne_Crystal_JakoscPDF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_MaileAsynchroniczne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_ilosc_powtorzen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gr_Zgody.ResumeLayout(False)
        Me.gr_Zgody.PerformLayout()
        Me.tb_KSEF.ResumeLayout(False)
        Me.tb_KSEF.PerformLayout()
        Me.gr_KSEF_konfig.ResumeLayout(False)
        Me.tb_FS.ResumeLayout(False)
        Me.tb_FS.PerformLayout()
        Me.gr_Konfig.ResumeLayout(False)
        CType(Me.dgv_dok_FS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tb_FS2.ResumeLayout(False)
        Me.tb_FS2.PerformLayout()
        Me.tbc_fs2_Pliki.ResumeLayout(False)
        Me.tb2_kghm.ResumeLayout(False)
        Me.tb2_kghm.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tb_Nal.ResumeLayout(False)
        Me.tb_Nal.PerformLayout()
        CType(Me.num_Nal_DolaczDokum_WaterMark_FontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Nal_DolaczDokum_WaterMark_Pochyl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_dok_Nal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gr_nal_konfig.ResumeLayout(False)
        Me.tb_Wez.ResumeLayout(False)
        Me.tb_Wez.PerformLayout()
        CType(Me.num_Wez_ProgKwota, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Wez_DolaczDokum_WaterMark_FontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Wez_DolaczDokum_WaterMark_Pochyl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_dok_Wez, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gr_wez_konfig.ResumeLayout(False)
        Me.tb_Mailing.ResumeLayout(False)
        Me.tb_Mailing.PerformLayout()
        CType(Me.dgv_dok_Mail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gr_Mail_konfig.ResumeLayout(False)
        Me.tb_Upr.ResumeLayout(False)
        Me.tb_Upr.PerformLayout()
        Me.gr_upr_konfig.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gr_email As GroupBox
    Friend WithEvents bt_EmailPopraw As Button
    Friend WithEvents bt_EmailUsun As Button
    Friend WithEvents bt_EmailDodaj As Button
    Friend WithEvents lb_dgv_email As Label
    Friend WithEvents dgvEmail As DataGridView
    Friend WithEvents lb_email_alert As Label
    Friend WithEvents tx_email_alert As TextBox
    Friend WithEvents ch_Ogolne_Blady_Wysylki As CheckBox
    Friend WithEvents MnuTag As ContextMenuStrip
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents tx_KSEF_email_blad As TextBox
    Friend WithEvents num_KSEF_paczka As NumericUpDown
    Friend WithEvents Label18 As Label
    Friend WithEvents lk_FS_magazyny As LinkLabel
    Friend WithEvents bt_Ogolne_PolaDomyslne As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents dt_FS As DateTimePicker
    Friend WithEvents ch_FS_EmailGlowny As CheckBox
    Friend WithEvents tbc As TabControl
    Friend WithEvents tb_Og As TabPage
    Friend WithEvents gr_og_zapisz As GroupBox
    Friend WithEvents bt_Ogolne_Zapisz As Button
    Friend WithEvents bt_Ogolne_Anuluj As Button
    Friend WithEvents bt_FlagiWlasne As Button
    Friend WithEvents gr_opcje As GroupBox
    Friend WithEvents num_Ogolne_Crystal_JakoscPDF As NumericUpDown
    Friend WithEvents ch_Ogolne_Crystal_JakoscPDF As CheckBox
    Friend WithEvents num_MaileAsynchroniczne As NumericUpDown
    Friend WithEvents ch_MaileAsynchroniczne As CheckBox
    Friend WithEvents ch_Personel As CheckBox
    Friend WithEvents cmb_Personel As ComboBox
    Friend WithEvents ch_Wez_RachBank As CheckBox
    Friend WithEvents cmb_Wez_RachBank As ComboBox
    Friend WithEvents lb_ilosc_powtorzen As Label
    Friend WithEvents num_ilosc_powtorzen As NumericUpDown
    Friend WithEvents gr_Zgody As GroupBox
    Friend WithEvents lb_Ogolne_PoleWlasneKh_Brak_Zgody As Label
    Friend WithEvents cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc As ComboBox
    Friend WithEvents cmb_Ogolne_PoleWlasneKh_Brak_Zgody As ComboBox
    Friend WithEvents ch_Ogolne_PoleWlasneKh_Brak_Zgody As CheckBox
    Friend WithEvents bt_Ogolne_zgoda_dla_wszystkich As Button
    Friend WithEvents ch_Ogolne_CRM_Zgoda_Email As CheckBox
    Friend WithEvents tb_KSEF As TabPage
    Friend WithEvents gr_KSEF_konfig As GroupBox
    Friend WithEvents bt_KSEF_Zapisz As Button
    Friend WithEvents bt_KSEF_Anuluj As Button
    Friend WithEvents lb_KSEF_info As Label
    Friend WithEvents lb_KSEF_email_blad As Label
    Friend WithEvents lb_KSEF_email_info As Label
    Friend WithEvents lb_KSEF_start As Label
    Friend WithEvents dt_KSEF As DateTimePicker
    Friend WithEvents lb_KSEF_paczka As Label
    Friend WithEvents lb_KSEF_wysylka_info As Label
    Friend WithEvents lb_KSEF_info1 As Label
    Friend WithEvents lb_KSEF_info2 As Label
    Friend WithEvents lb_KSEF_offline As Label
    Friend WithEvents rb_KSEF_offline_dzis As RadioButton
    Friend WithEvents rb_KSEF_offline_poprz As RadioButton
    Friend WithEvents ch_KSEF_NieWysylaj As CheckBox
    Friend WithEvents lb_KSEF_ostrzezenie As Label
    Friend WithEvents ch_KSEF_Flaga_Wyslij As CheckBox
    Friend WithEvents cmb_KSEF_Flaga_Wyslij As ComboBox
    Friend WithEvents ch_KSEF_Kat_Wyslij As CheckBox
    Friend WithEvents cmb_KSEF_Kat_Wyslij As ComboBox
    Friend WithEvents tb_FS As TabPage
    Friend WithEvents lb_FS_PominDomeny As Label
    Friend WithEvents tx_FS_PominDomeny As TextBox
    Friend WithEvents ch_FS_PominDomeny As CheckBox
    Friend WithEvents ch_FS_NrFakturyPlik As CheckBox
    Friend WithEvents ch_FS_KSEF As CheckBox
    Friend WithEvents lb_FS_wz_Komp As Label
    Friend WithEvents ch_FS_wz_Komp As CheckBox
    Friend WithEvents cmb_FS_wz_Komp As ComboBox
    Friend WithEvents ch_FS_NieLaczDokumentow As CheckBox
    Friend WithEvents lb_FS_Email As Label
    Friend WithEvents lk_FS_Email As LinkLabel
    Friend WithEvents ch_FS_wz_WZV As CheckBox
    Friend WithEvents lb_FS_wz_WZV As Label
    Friend WithEvents cmb_FS_wz_WZV As ComboBox
    Friend WithEvents ch_FS_wz_WZ As CheckBox
    Friend WithEvents lb_FS_wz_WZ As Label
    Friend WithEvents cmb_FS_wz_WZ As ComboBox
    Friend WithEvents lk_FS_zapisz_html_pdf As LinkLabel
    Friend WithEvents ch_FS_wz_PAI As CheckBox
    Friend WithEvents lb_FS_wz_PAI As Label
    Friend WithEvents cmb_FS_wz_PAI As ComboBox
    Friend WithEvents ch_FS_OdbiorcaFS As CheckBox
    Friend WithEvents lb_FS_ZgodaEfaktura As Label
    Friend WithEvents ch_FS_ZgodaEfaktura As CheckBox
    Friend WithEvents cmb_FS_Kat_Wyslij As ComboBox
    Friend WithEvents ch_FS_Kat_Wyslij As CheckBox
    Friend WithEvents cmb_FS_Flaga_Wyslij As ComboBox
    Friend WithEvents ch_FS_Flaga_Wyslij As CheckBox
    Friend WithEvents gr_Konfig As GroupBox
    Friend WithEvents bt_fs_Zapisz As Button
    Friend WithEvents bt_fs_anuluj As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents ch_FS_PotwierdzeniePrzeczytania As CheckBox
    Friend WithEvents dgv_dok_FS As DataGridView
    Friend WithEvents bt_fs_wz_reguly As Button
    Friend WithEvents ch_FS_FlagaKomentarz As CheckBox
    Friend WithEvents ch_FS_powtorzwysylke_blad As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents lk_FS_WybierzDokumenty As LinkLabel
    Friend WithEvents lb_FS_wz_FS_zalN As Label
    Friend WithEvents lb_FS_wz_FSzal As Label
    Friend WithEvents lb_FS_wz_FS As Label
    Friend WithEvents lb_FS_wz_KFS As Label
    Friend WithEvents cmb_FS_wz_KFS As ComboBox
    Friend WithEvents ch_FS_wz_KFS As CheckBox
    Friend WithEvents cmb_FS_wz_FS_zalN As ComboBox
    Friend WithEvents ch_FS_wz_FS_zalN As CheckBox
    Friend WithEvents cmb_FS_wz_FSzal As ComboBox
    Friend WithEvents ch_FS_wz_FSzal As CheckBox
    Friend WithEvents cmb_FS_wz_FS As ComboBox
    Friend WithEvents ch_FS_wz_FS As CheckBox
    Friend WithEvents cmb_FS_Cecha_Wysji_FS As ComboBox
    Friend WithEvents ch_FS_Cecha_Wysji_FS As CheckBox
    Friend WithEvents tx_FS_Kopia_email As TextBox
    Friend WithEvents ch_FS_Kopia_email As CheckBox
    Friend WithEvents bt_FS_zapisz_html_pdf As Button
    Friend WithEvents tx_FS_zapisz_html_pdf As TextBox
    Friend WithEvents ch_FS_zapisz_html_pdf As CheckBox
    Friend WithEvents cmb_FS_PoleWlasne_Email As ComboBox
    Friend WithEvents ch_FS_PoleWlasne_Email As CheckBox
    Friend WithEvents cmb_FS_Flaga As ComboBox
    Friend WithEvents ch_FS_Flaga As CheckBox
    Friend WithEvents bt_FS_PodgladHTML As Button
    Friend WithEvents bt_FS_Usun As Button
    Friend WithEvents bt_FS_Popraw As Button
    Friend WithEvents bt_FS_Dodaj As Button
    Friend WithEvents bt_FS_email_testowy As Button
    Friend WithEvents tb_FS2 As TabPage
    Friend WithEvents tbc_fs2_Pliki As TabControl
    Friend WithEvents tb2_kghm As TabPage
    Friend WithEvents ch_kghm_PozZam As CheckBox
    Friend WithEvents ch_kghm_PDF As CheckBox
    Friend WithEvents tx_kghm_KodDostawcy As TextBox
    Friend WithEvents lb_kghm_KodDostawcy As Label
    Friend WithEvents lb_fs2_info As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents bt_fs2_Zapisz As Button
    Friend WithEvents bt_fs2_anuluj As Button
    Friend WithEvents tb_Nal As TabPage
    Friend WithEvents ch_Nal_NieWysylajKFS As CheckBox
    Friend WithEvents lb_Nal_Email As Label
    Friend WithEvents lk_Nal_Email As LinkLabel
    Friend WithEvents bt_Nal_wz_reguly As Button
    Friend WithEvents lk_Nal_zapisz_html_pdf As LinkLabel
    Friend WithEvents ch_Nal_OdbiorcaFS As CheckBox
    Friend WithEvents cmb_Nal_DolaczDokum_WaterMark_Color As ComboBox
    Friend WithEvents lb_Nal_DolaczDokum_WaterMark_Color As Label
    Friend WithEvents num_Nal_DolaczDokum_WaterMark_FontSize As NumericUpDown
    Friend WithEvents lb_Nal_DolaczDokum_WaterMark_FontSize As Label
    Friend WithEvents num_Nal_DolaczDokum_WaterMark_Pochyl As NumericUpDown
    Friend WithEvents lb_Nal_DolaczDokum_WaterMark_Pochyl As Label
    Friend WithEvents tx_Nal_DolaczDokum_WaterMark As TextBox
    Friend WithEvents ch_Nal_DolaczDokum_WaterMark As CheckBox
    Friend WithEvents ch_Nal_TylkoFlagaKategoria As CheckBox
    Friend WithEvents ch_Nal_DolaczDokum As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents dgv_dok_Nal As DataGridView
    Friend WithEvents lk_Nal_Cecha_Wysji_Nal_Tekst As LinkLabel
    Friend WithEvents gr_nal_konfig As GroupBox
    Friend WithEvents bt_Nal_Zapisz As Button
    Friend WithEvents bt_Nal_Anuluj As Button
    Friend WithEvents ch_Nal_PotwierdzeniePrzeczytania As CheckBox
    Friend WithEvents ch_Nal_ZapiszWindykacja As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents lk_Nal_magazyny As LinkLabel
    Friend WithEvents ch_Nal_Sciagalne As CheckBox
    Friend WithEvents cmb_Nal_Cecha_Wysji_Nal As ComboBox
    Friend WithEvents ch_Nal_Cecha_Wysji_Nal As CheckBox
    Friend WithEvents cmb_Nal_PoleWlasne_Email As ComboBox
    Friend WithEvents ch_Nal_PoleWlasne_Email As CheckBox
    Friend WithEvents ch_Nal_EmailGlowny As CheckBox
    Friend WithEvents tx_Nal_Kopia_email As TextBox
    Friend WithEvents ch_Nal_Kopia_email As CheckBox
    Friend WithEvents bt_Nal_zapisz_html_pdf As Button
    Friend WithEvents tx_Nal_zapisz_html_pdf As TextBox
    Friend WithEvents ch_Nal_zapisz_html_pdf As CheckBox
    Friend WithEvents bt_Nal_PodgladHTML As Button
    Friend WithEvents bt_Nal_Usun As Button
    Friend WithEvents bt_Nal_Popraw As Button
    Friend WithEvents bt_Nal_dodaj As Button
    Friend WithEvents bt_Nal_email_testowy As Button
    Friend WithEvents tb_Wez As TabPage
    Friend WithEvents lk_Wez_FlagaPon3 As LinkLabel
    Friend WithEvents cmb_Wez_FlagaPon3 As ComboBox
    Friend WithEvents ch_Wez_FlagaPon3 As CheckBox
    Friend WithEvents lk_Wez_FlagaPon2 As LinkLabel
    Friend WithEvents cmb_Wez_FlagaPon2 As ComboBox
    Friend WithEvents ch_Wez_FlagaPon2 As CheckBox
    Friend WithEvents lk_Wez_FlagaPon1 As LinkLabel
    Friend WithEvents cmb_Wez_FlagaPon1 As ComboBox
    Friend WithEvents ch_Wez_FlagaPon1 As CheckBox
    Friend WithEvents lb_Wez_Email As Label
    Friend WithEvents lk_Wez_Email As LinkLabel
    Friend WithEvents bt_Wez_WZ_reguly As Button
    Friend WithEvents lk_Wez_zapisz_html_pdf As LinkLabel
    Friend WithEvents ch_Wez_OdbiorcaFS As CheckBox
    Friend WithEvents num_Wez_ProgKwota As NumericUpDown
    Friend WithEvents ch_Wez_ProgKwota As CheckBox
    Friend WithEvents cmb_Wez_DolaczDokum_WaterMark_Color As ComboBox
    Friend WithEvents lb_Wez_DolaczDokum_WaterMark_Color As Label
    Friend WithEvents num_Wez_DolaczDokum_WaterMark_FontSize As NumericUpDown
    Friend WithEvents lb_Wez_DolaczDokum_WaterMark_FontSize As Label
    Friend WithEvents num_Wez_DolaczDokum_WaterMark_Pochyl As NumericUpDown
    Friend WithEvents lb_Wez_DolaczDokum_WaterMark_Pochyl As Label
    Friend WithEvents tx_Wez_DolaczDokum_WaterMark As TextBox
    Friend WithEvents ch_Wez_DolaczDokum_WaterMark As CheckBox
    Friend WithEvents ch_Wez_DolaczDokum As CheckBox
    Friend WithEvents cmb_Wez_Wyslij_Flaga As ComboBox
    Friend WithEvents ch_Wez_Wyslij_Flaga As CheckBox
    Friend WithEvents Label13 As Label
    Friend WithEvents dgv_dok_Wez As DataGridView
    Friend WithEvents ch_Wez_WysokiPriorytet As CheckBox
    Friend WithEvents lk_Wez_Cecha_Wysji_Wez_Tekst As LinkLabel
    Friend WithEvents gr_wez_konfig As GroupBox
    Friend WithEvents bt_wez_Zapisz As Button
    Friend WithEvents bt_wez_Anuluj As Button
    Friend WithEvents ch_Wez_PotwierdzeniePrzeczytania As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents lk_Wez_Magazyny As LinkLabel
    Friend WithEvents ch_Wez_ZapiszWindykacja As CheckBox
    Friend WithEvents ch_Wez_Sciagalne As CheckBox
    Friend WithEvents ch_Wez_powtorzwysylke_blad As CheckBox
    Friend WithEvents lb_Wez_Dokumenty As Label
    Friend WithEvents cmb_Wez_Dokumenty As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents dt_wez As DateTimePicker
    Friend WithEvents cmb_Wez_Cecha_Wysji_Wez As ComboBox
    Friend WithEvents ch_Wez_Cecha_Wysji_Wez As CheckBox
    Friend WithEvents cmb_Wez_PoleWlasne_Email As ComboBox
    Friend WithEvents ch_Wez_PoleWlasne_Email As CheckBox
    Friend WithEvents ch_Wez_EmailGlowny As CheckBox
    Friend WithEvents tx_Wez_Kopia_email As TextBox
    Friend WithEvents ch_Wez_Kopia_email As CheckBox
    Friend WithEvents bt_Wez_zapisz_html_pdf As Button
    Friend WithEvents tx_Wez_zapisz_html_pdf As TextBox
    Friend WithEvents ch_Wez_zapisz_html_pdf As CheckBox
    Friend WithEvents bt_Wez_PodgladHTML_PDF As Button
    Friend WithEvents bt_Wez_PodgladHTML As Button
    Friend WithEvents bt_Wez_Usun As Button
    Friend WithEvents bt_Wez_Popraw As Button
    Friend WithEvents bt_Wez_Dodaj As Button
    Friend WithEvents bt_Wez_EmailTestowy As Button
    Friend WithEvents tb_Mailing As TabPage
    Friend WithEvents lb_Mail_Email As Label
    Friend WithEvents lk_Mail_Email As LinkLabel
    Friend WithEvents lk_Mail_zapisz_html_pdf As LinkLabel
    Friend WithEvents Label1 As Label
    Friend WithEvents dt_MailKhStart As DateTimePicker
    Friend WithEvents lb_dok_Mail As Label
    Friend WithEvents dgv_dok_Mail As DataGridView
    Friend WithEvents gr_Mail_konfig As GroupBox
    Friend WithEvents bt_Mail_Zapisz As Button
    Friend WithEvents bt_Mail_Anuluj As Button
    Friend WithEvents cmb_Mail_PoleWlasne_Email As ComboBox
    Friend WithEvents ch_Mail_PoleWlasne_Email As CheckBox
    Friend WithEvents ch_Mail_EmailGlowny As CheckBox
    Friend WithEvents tx_Mail_Kopia_email As TextBox
    Friend WithEvents ch_Mail_Kopia_email As CheckBox
    Friend WithEvents bt_Mail_zapisz_html_pdf As Button
    Friend WithEvents tx_Mail_zapisz_html_pdf As TextBox
    Friend WithEvents ch_Mail_zapisz_html_pdf As CheckBox
    Friend WithEvents bt_Mail_PodgladHTML As Button
    Friend WithEvents bt_Mail_Usun As Button
    Friend WithEvents bt_Mail_Popraw As Button
    Friend WithEvents bt_Mail_Dodaj As Button
    Friend WithEvents bt_Mail_email_testowy As Button
    Friend WithEvents tb_Upr As TabPage
    Friend WithEvents lb_upr_info As Label
    Friend WithEvents gr_upr_konfig As GroupBox
    Friend WithEvents bt_upr_Zapisz As Button
    Friend WithEvents bt_upr_Anuluj As Button
    Friend WithEvents lb_upr_BlokadaPoprawyDok As Label
    Friend WithEvents lk_upr_BlokadaPoprawyDok As LinkLabel
    Friend WithEvents ch_upr_BlokadaPoprawyDok As CheckBox
    Friend WithEvents lb_upr_UruchomKonfiguracje As Label
    Friend WithEvents lk_upr_UruchomKonfiguracje As LinkLabel
    Friend WithEvents lb_upr_UruchomProgram As Label
    Friend WithEvents lk_upr_UruchomProgram As LinkLabel
End Class
