Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SS1 = New System.Windows.Forms.StatusStrip()
        Me.pg1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lb_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ProgramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KonfiguracjaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZmianaBazyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrzekształcanieLEMATToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.WyjścieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PomocToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstrukcjaObsługiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.OProgramieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WerDem = New System.Windows.Forms.Label()
        Me.dgv_log = New System.Windows.Forms.DataGridView()
        Me.mnu_dg_log = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_dg_log_pokazOpis = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_dg_log_KopiujGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
        Me.mnu_dgv_dok = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_dgv_dok_ZmienSzablon = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_dgv_dok_PokazOpis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dgv_dok_UstawOpis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dgv_dok_UsunOpis = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_dgv_dok_DodajPliki = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_dgv_dok_UsunPliki = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_dgv_dok_KopiujGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.lb_log_wysylek = New System.Windows.Forms.Label()
        Me.bt_dodaj_dok_automat = New System.Windows.Forms.Button()
        Me.lb_LogStatus = New System.Windows.Forms.Label()
        Me.lk_odswiez = New System.Windows.Forms.LinkLabel()
        Me.bt_przerwij_wysylke = New System.Windows.Forms.Button()
        Me.lb_Okres = New System.Windows.Forms.Label()
        Me.lk_Okres = New System.Windows.Forms.LinkLabel()
        Me.Panel_Split = New System.Windows.Forms.SplitContainer()
        Me.Panel_DokuData = New System.Windows.Forms.Panel()
        Me.lk_auto_nal_dzien = New System.Windows.Forms.LinkLabel()
        Me.bt_koniec = New System.Windows.Forms.Button()
        Me.ch_auto_nal_dzien = New System.Windows.Forms.CheckBox()
        Me.dt_auto_dok = New System.Windows.Forms.DateTimePicker()
        Me.lb_auto_dok = New System.Windows.Forms.Label()
        Me.bt_dodaj_dok = New System.Windows.Forms.Button()
        Me.bt_wyslij_dok = New System.Windows.Forms.Button()
        Me.bt_usun_dok = New System.Windows.Forms.Button()
        Me.pnl_WysylkaTop = New System.Windows.Forms.FlowLayoutPanel()
        Me.lb_wys = New System.Windows.Forms.Label()
        Me.rb_fs_kfs = New System.Windows.Forms.RadioButton()
        Me.rb_nal = New System.Windows.Forms.RadioButton()
        Me.rb_wez = New System.Windows.Forms.RadioButton()
        Me.rb_Mailing = New System.Windows.Forms.RadioButton()
        Me.rb_KSeF = New System.Windows.Forms.RadioButton()
        Me.lb_wzorzec_wysylki = New System.Windows.Forms.Label()
        Me.lk_wzorzec_wysylki = New System.Windows.Forms.LinkLabel()
        Me.PanelLog_Grid = New System.Windows.Forms.Panel()
        Me.PanelLog_F8 = New System.Windows.Forms.Panel()
        Me.bt_F8_Czysc = New System.Windows.Forms.Button()
        Me.bt_F8_Zamknij = New System.Windows.Forms.Button()
        Me.bt_F8_OK = New System.Windows.Forms.Button()
        Me.tx_F8 = New System.Windows.Forms.TextBox()
        Me.lb_Wybierz = New System.Windows.Forms.Label()
        Me.PanelLog_Top = New System.Windows.Forms.Panel()
        Me.lk_LogRodzajWysylki = New System.Windows.Forms.LinkLabel()
        Me.lb_LogRodzajWysylki = New System.Windows.Forms.Label()
        Me.lk_LogStatus = New System.Windows.Forms.LinkLabel()
        Me.pic_NowaWersja = New System.Windows.Forms.PictureBox()
        Me.SS1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dgv_log, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnu_dg_log.SuspendLayout()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnu_dgv_dok.SuspendLayout()
        CType(Me.Panel_Split, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Split.Panel1.SuspendLayout()
        Me.Panel_Split.Panel2.SuspendLayout()
        Me.Panel_Split.SuspendLayout()
        Me.Panel_DokuData.SuspendLayout()
        Me.pnl_WysylkaTop.SuspendLayout()
        Me.PanelLog_Grid.SuspendLayout()
        Me.PanelLog_F8.SuspendLayout()
        Me.PanelLog_Top.SuspendLayout()
        CType(Me.pic_NowaWersja, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SS1
        '
        Me.SS1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pg1, Me.lb_Status})
        Me.SS1.Location = New System.Drawing.Point(0, 639)
        Me.SS1.Name = "SS1"
        Me.SS1.Size = New System.Drawing.Size(1180, 22)
        Me.SS1.TabIndex = 2
        Me.SS1.Text = "StatusStrip1"
        '
        'pg1
        '
        Me.pg1.Name = "pg1"
        Me.pg1.Size = New System.Drawing.Size(200, 16)
        Me.pg1.Visible = False
        '
        'lb_Status
        '
        Me.lb_Status.Name = "lb_Status"
        Me.lb_Status.Size = New System.Drawing.Size(47, 17)
        Me.lb_Status.Text = "Zaloguj"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgramToolStripMenuItem, Me.PomocToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1180, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ProgramToolStripMenuItem
        '
        Me.ProgramToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KonfiguracjaToolStripMenuItem, Me.ToolStripSeparator9, Me.UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem, Me.ToolStripSeparator1, Me.ZmianaBazyToolStripMenuItem, Me.ToolStripSeparator2, Me.PrzekształcanieLEMATToolStripMenuItem, Me.ToolStripSeparator3, Me.WyjścieToolStripMenuItem})
        Me.ProgramToolStripMenuItem.Name = "ProgramToolStripMenuItem"
        Me.ProgramToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.ProgramToolStripMenuItem.Text = "&Program"
        '
        'KonfiguracjaToolStripMenuItem
        '
        Me.KonfiguracjaToolStripMenuItem.Image = My.Resources.Resources.Settings_16x16
        Me.KonfiguracjaToolStripMenuItem.Name = "KonfiguracjaToolStripMenuItem"
        Me.KonfiguracjaToolStripMenuItem.Size = New System.Drawing.Size(340, 22)
        Me.KonfiguracjaToolStripMenuItem.Text = "&Konfiguracja"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(337, 6)
        '
        'UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem
        '
        Me.UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem.Name = "UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem"
        Me.UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem.Size = New System.Drawing.Size(340, 22)
        Me.UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem.Text = "Ustawianie harmonogramu automatycznej wysyłki"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(337, 6)
        '
        'ZmianaBazyToolStripMenuItem
        '
        Me.ZmianaBazyToolStripMenuItem.Image = My.Resources.Resources.Refresh_16x161
        Me.ZmianaBazyToolStripMenuItem.Name = "ZmianaBazyToolStripMenuItem"
        Me.ZmianaBazyToolStripMenuItem.Size = New System.Drawing.Size(340, 22)
        Me.ZmianaBazyToolStripMenuItem.Text = "&Zmiana bazy"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(337, 6)
        '
        'PrzekształcanieLEMATToolStripMenuItem
        '
        Me.PrzekształcanieLEMATToolStripMenuItem.Name = "PrzekształcanieLEMATToolStripMenuItem"
        Me.PrzekształcanieLEMATToolStripMenuItem.Size = New System.Drawing.Size(340, 22)
        Me.PrzekształcanieLEMATToolStripMenuItem.Text = "Przekształcanie LEMAR"
        Me.PrzekształcanieLEMATToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(337, 6)
        Me.ToolStripSeparator3.Visible = False
        '
        'WyjścieToolStripMenuItem
        '
        Me.WyjścieToolStripMenuItem.Image = My.Resources.Resources.Log_Out_16x161
        Me.WyjścieToolStripMenuItem.Name = "WyjścieToolStripMenuItem"
        Me.WyjścieToolStripMenuItem.Size = New System.Drawing.Size(340, 22)
        Me.WyjścieToolStripMenuItem.Text = "&Wyjście"
        '
        'PomocToolStripMenuItem
        '
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstrukcjaObsługiToolStripMenuItem, Me.ToolStripSeparator4, Me.OProgramieToolStripMenuItem})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        Me.PomocToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.PomocToolStripMenuItem.Text = "P&omoc"
        '
        'InstrukcjaObsługiToolStripMenuItem
        '
        Me.InstrukcjaObsługiToolStripMenuItem.Image = My.Resources.Resources.Help_16x16
        Me.InstrukcjaObsługiToolStripMenuItem.Name = "InstrukcjaObsługiToolStripMenuItem"
        Me.InstrukcjaObsługiToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.InstrukcjaObsługiToolStripMenuItem.Text = "&Instrukcja Obsługi"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(166, 6)
        '
        'OProgramieToolStripMenuItem
        '
        Me.OProgramieToolStripMenuItem.Name = "OProgramieToolStripMenuItem"
        Me.OProgramieToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.OProgramieToolStripMenuItem.Text = "O pro&gramie"
        '
        'WerDem
        '
        Me.WerDem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WerDem.AutoSize = True
        Me.WerDem.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.WerDem.ForeColor = System.Drawing.Color.Red
        Me.WerDem.Location = New System.Drawing.Point(650, 0)
        Me.WerDem.Name = "WerDem"
        Me.WerDem.Size = New System.Drawing.Size(161, 24)
        Me.WerDem.TabIndex = 3
        Me.WerDem.Text = "WERSJA DEMO"
        Me.WerDem.Visible = False
        '
        'dgv_log
        '
        Me.dgv_log.AllowUserToAddRows = False
        Me.dgv_log.AllowUserToDeleteRows = False
        Me.dgv_log.AllowUserToOrderColumns = True
        Me.dgv_log.AllowUserToResizeRows = False
        Me.dgv_log.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_log.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_log.ContextMenuStrip = Me.mnu_dg_log
        Me.dgv_log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_log.Location = New System.Drawing.Point(0, 0)
        Me.dgv_log.MultiSelect = False
        Me.dgv_log.Name = "dgv_log"
        Me.dgv_log.ReadOnly = True
        Me.dgv_log.RowHeadersVisible = False
        Me.dgv_log.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_log.Size = New System.Drawing.Size(1180, 212)
        Me.dgv_log.TabIndex = 0
        '
        'mnu_dg_log
        '
        Me.mnu_dg_log.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_dg_log_pokazOpis, Me.ToolStripSeparator5, Me.mnu_dg_log_KopiujGrid})
        Me.mnu_dg_log.Name = "mnu_dg_log"
        Me.mnu_dg_log.Size = New System.Drawing.Size(207, 54)
        '
        'mnu_dg_log_pokazOpis
        '
        Me.mnu_dg_log_pokazOpis.Name = "mnu_dg_log_pokazOpis"
        Me.mnu_dg_log_pokazOpis.Size = New System.Drawing.Size(206, 22)
        Me.mnu_dg_log_pokazOpis.Text = "&Pokaż indywidualny Opis"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(203, 6)
        '
        'mnu_dg_log_KopiujGrid
        '
        Me.mnu_dg_log_KopiujGrid.Name = "mnu_dg_log_KopiujGrid"
        Me.mnu_dg_log_KopiujGrid.Size = New System.Drawing.Size(206, 22)
        Me.mnu_dg_log_KopiujGrid.Text = "&Kopiuj listę do schowka"
        '
        'dgv_dok
        '
        Me.dgv_dok.AllowUserToAddRows = False
        Me.dgv_dok.AllowUserToDeleteRows = False
        Me.dgv_dok.AllowUserToOrderColumns = True
        Me.dgv_dok.AllowUserToResizeRows = False
        Me.dgv_dok.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_dok.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_dok.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv_dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok.ContextMenuStrip = Me.mnu_dgv_dok
        Me.dgv_dok.Location = New System.Drawing.Point(6, 3)
        Me.dgv_dok.Name = "dgv_dok"
        Me.dgv_dok.ReadOnly = True
        Me.dgv_dok.RowHeadersVisible = False
        Me.dgv_dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok.Size = New System.Drawing.Size(1013, 281)
        Me.dgv_dok.TabIndex = 9
        '
        'mnu_dgv_dok
        '
        Me.mnu_dgv_dok.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_dgv_dok_ZmienSzablon, Me.ToolStripSeparator8, Me.mnu_dgv_dok_PokazOpis, Me.mnu_dgv_dok_UstawOpis, Me.mnu_dgv_dok_UsunOpis, Me.ToolStripSeparator7, Me.mnu_dgv_dok_DodajPliki, Me.mnu_dgv_dok_UsunPliki, Me.ToolStripSeparator6, Me.mnu_dgv_dok_KopiujGrid})
        Me.mnu_dgv_dok.Name = "mnu_dgv_dok"
        Me.mnu_dgv_dok.Size = New System.Drawing.Size(234, 176)
        '
        'mnu_dgv_dok_ZmienSzablon
        '
        Me.mnu_dgv_dok_ZmienSzablon.Name = "mnu_dgv_dok_ZmienSzablon"
        Me.mnu_dgv_dok_ZmienSzablon.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_ZmienSzablon.Text = "Zmień szablon wysyłki email"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(230, 6)
        '
        'mnu_dgv_dok_PokazOpis
        '
        Me.mnu_dgv_dok_PokazOpis.Name = "mnu_dgv_dok_PokazOpis"
        Me.mnu_dgv_dok_PokazOpis.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_PokazOpis.Text = "&Pokaż indywidualny Opis"
        '
        'mnu_dgv_dok_UstawOpis
        '
        Me.mnu_dgv_dok_UstawOpis.Name = "mnu_dgv_dok_UstawOpis"
        Me.mnu_dgv_dok_UstawOpis.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_UstawOpis.Text = "&Ustaw indywidualny Opis"
        '
        'mnu_dgv_dok_UsunOpis
        '
        Me.mnu_dgv_dok_UsunOpis.Name = "mnu_dgv_dok_UsunOpis"
        Me.mnu_dgv_dok_UsunOpis.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_UsunOpis.Text = "&Usuń indywidualny Opis"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(230, 6)
        '
        'mnu_dgv_dok_DodajPliki
        '
        Me.mnu_dgv_dok_DodajPliki.Name = "mnu_dgv_dok_DodajPliki"
        Me.mnu_dgv_dok_DodajPliki.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_DodajPliki.Text = "&Dodaj/Popraw pliki do wysyłki"
        '
        'mnu_dgv_dok_UsunPliki
        '
        Me.mnu_dgv_dok_UsunPliki.Name = "mnu_dgv_dok_UsunPliki"
        Me.mnu_dgv_dok_UsunPliki.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_UsunPliki.Text = "Usuń &pliki z wysyłki"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(230, 6)
        '
        'mnu_dgv_dok_KopiujGrid
        '
        Me.mnu_dgv_dok_KopiujGrid.Name = "mnu_dgv_dok_KopiujGrid"
        Me.mnu_dgv_dok_KopiujGrid.Size = New System.Drawing.Size(233, 22)
        Me.mnu_dgv_dok_KopiujGrid.Text = "&Kopiuj listę do schowka"
        '
        'lb_log_wysylek
        '
        Me.lb_log_wysylek.AutoSize = True
        Me.lb_log_wysylek.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_log_wysylek.Location = New System.Drawing.Point(14, 10)
        Me.lb_log_wysylek.Name = "lb_log_wysylek"
        Me.lb_log_wysylek.Size = New System.Drawing.Size(99, 16)
        Me.lb_log_wysylek.TabIndex = 0
        Me.lb_log_wysylek.Text = "Log wysyłek:"
        '
        'bt_dodaj_dok_automat
        '
        Me.bt_dodaj_dok_automat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_dodaj_dok_automat.Location = New System.Drawing.Point(1033, 3)
        Me.bt_dodaj_dok_automat.Name = "bt_dodaj_dok_automat"
        Me.bt_dodaj_dok_automat.Size = New System.Drawing.Size(135, 48)
        Me.bt_dodaj_dok_automat.TabIndex = 0
        Me.bt_dodaj_dok_automat.Text = "Automatycznie dodaj dokumenty"
        Me.bt_dodaj_dok_automat.UseVisualStyleBackColor = True
        '
        'lb_LogStatus
        '
        Me.lb_LogStatus.AutoSize = True
        Me.lb_LogStatus.Location = New System.Drawing.Point(317, 12)
        Me.lb_LogStatus.Name = "lb_LogStatus"
        Me.lb_LogStatus.Size = New System.Drawing.Size(40, 13)
        Me.lb_LogStatus.TabIndex = 3
        Me.lb_LogStatus.Text = "Status:"
        '
        'lk_odswiez
        '
        Me.lk_odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_odswiez.AutoSize = True
        Me.lk_odswiez.LinkColor = System.Drawing.Color.Black
        Me.lk_odswiez.Location = New System.Drawing.Point(1117, 12)
        Me.lk_odswiez.Name = "lk_odswiez"
        Me.lk_odswiez.Size = New System.Drawing.Size(47, 13)
        Me.lk_odswiez.TabIndex = 8
        Me.lk_odswiez.TabStop = True
        Me.lk_odswiez.Text = "Odśwież"
        '
        'bt_przerwij_wysylke
        '
        Me.bt_przerwij_wysylke.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_przerwij_wysylke.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_przerwij_wysylke.ForeColor = System.Drawing.Color.OrangeRed
        Me.bt_przerwij_wysylke.Location = New System.Drawing.Point(921, 5)
        Me.bt_przerwij_wysylke.Name = "bt_przerwij_wysylke"
        Me.bt_przerwij_wysylke.Size = New System.Drawing.Size(190, 33)
        Me.bt_przerwij_wysylke.TabIndex = 7
        Me.bt_przerwij_wysylke.Text = "Przerwij wysyłkę E-mail"
        Me.bt_przerwij_wysylke.UseVisualStyleBackColor = True
        Me.bt_przerwij_wysylke.Visible = False
        '
        'lb_Okres
        '
        Me.lb_Okres.AutoSize = True
        Me.lb_Okres.Location = New System.Drawing.Point(120, 12)
        Me.lb_Okres.Name = "lb_Okres"
        Me.lb_Okres.Size = New System.Drawing.Size(41, 13)
        Me.lb_Okres.TabIndex = 1
        Me.lb_Okres.Text = "Okres: "
        '
        'lk_Okres
        '
        Me.lk_Okres.AutoSize = True
        Me.lk_Okres.LinkColor = System.Drawing.Color.Black
        Me.lk_Okres.Location = New System.Drawing.Point(167, 12)
        Me.lk_Okres.Name = "lk_Okres"
        Me.lk_Okres.Size = New System.Drawing.Size(76, 13)
        Me.lk_Okres.TabIndex = 2
        Me.lk_Okres.TabStop = True
        Me.lk_Okres.Text = "Wybierz Okres"
        '
        'Panel_Split
        '
        Me.Panel_Split.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Split.IsSplitterFixed = True
        Me.Panel_Split.Location = New System.Drawing.Point(0, 24)
        Me.Panel_Split.Name = "Panel_Split"
        Me.Panel_Split.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Panel_Split.Panel1
        '
        Me.Panel_Split.Panel1.Controls.Add(Me.Panel_DokuData)
        Me.Panel_Split.Panel1.Controls.Add(Me.pnl_WysylkaTop)
        '
        'Panel_Split.Panel2
        '
        Me.Panel_Split.Panel2.Controls.Add(Me.PanelLog_Grid)
        Me.Panel_Split.Panel2.Controls.Add(Me.PanelLog_F8)
        Me.Panel_Split.Panel2.Controls.Add(Me.PanelLog_Top)
        Me.Panel_Split.Size = New System.Drawing.Size(1180, 615)
        Me.Panel_Split.SplitterDistance = 319
        Me.Panel_Split.TabIndex = 1
        '
        'Panel_DokuData
        '
        Me.Panel_DokuData.Controls.Add(Me.dgv_dok)
        Me.Panel_DokuData.Controls.Add(Me.bt_dodaj_dok_automat)
        Me.Panel_DokuData.Controls.Add(Me.lk_auto_nal_dzien)
        Me.Panel_DokuData.Controls.Add(Me.bt_koniec)
        Me.Panel_DokuData.Controls.Add(Me.ch_auto_nal_dzien)
        Me.Panel_DokuData.Controls.Add(Me.dt_auto_dok)
        Me.Panel_DokuData.Controls.Add(Me.lb_auto_dok)
        Me.Panel_DokuData.Controls.Add(Me.bt_dodaj_dok)
        Me.Panel_DokuData.Controls.Add(Me.bt_wyslij_dok)
        Me.Panel_DokuData.Controls.Add(Me.bt_usun_dok)
        Me.Panel_DokuData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_DokuData.Location = New System.Drawing.Point(0, 31)
        Me.Panel_DokuData.Name = "Panel_DokuData"
        Me.Panel_DokuData.Size = New System.Drawing.Size(1180, 288)
        Me.Panel_DokuData.TabIndex = 1
        '
        'lk_auto_nal_dzien
        '
        Me.lk_auto_nal_dzien.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_auto_nal_dzien.AutoSize = True
        Me.lk_auto_nal_dzien.LinkColor = System.Drawing.Color.Black
        Me.lk_auto_nal_dzien.Location = New System.Drawing.Point(1052, 61)
        Me.lk_auto_nal_dzien.Name = "lk_auto_nal_dzien"
        Me.lk_auto_nal_dzien.Size = New System.Drawing.Size(112, 13)
        Me.lk_auto_nal_dzien.TabIndex = 2
        Me.lk_auto_nal_dzien.TabStop = True
        Me.lk_auto_nal_dzien.Text = "Na dzień + przetermin."
        Me.lk_auto_nal_dzien.Visible = False
        '
        'bt_koniec
        '
        Me.bt_koniec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_koniec.Image = My.Resources.Resources.Log_Out_16x16
        Me.bt_koniec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_koniec.Location = New System.Drawing.Point(1033, 245)
        Me.bt_koniec.Name = "bt_koniec"
        Me.bt_koniec.Size = New System.Drawing.Size(135, 39)
        Me.bt_koniec.TabIndex = 8
        Me.bt_koniec.Text = "&Zakończ"
        Me.bt_koniec.UseVisualStyleBackColor = True
        '
        'ch_auto_nal_dzien
        '
        Me.ch_auto_nal_dzien.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ch_auto_nal_dzien.AutoSize = True
        Me.ch_auto_nal_dzien.Location = New System.Drawing.Point(1030, 61)
        Me.ch_auto_nal_dzien.Name = "ch_auto_nal_dzien"
        Me.ch_auto_nal_dzien.Size = New System.Drawing.Size(15, 14)
        Me.ch_auto_nal_dzien.TabIndex = 1
        Me.ch_auto_nal_dzien.UseVisualStyleBackColor = True
        '
        'dt_auto_dok
        '
        Me.dt_auto_dok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dt_auto_dok.CustomFormat = "yyyy-MM-dd"
        Me.dt_auto_dok.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_auto_dok.Location = New System.Drawing.Point(1079, 85)
        Me.dt_auto_dok.Name = "dt_auto_dok"
        Me.dt_auto_dok.Size = New System.Drawing.Size(94, 20)
        Me.dt_auto_dok.TabIndex = 4
        '
        'lb_auto_dok
        '
        Me.lb_auto_dok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_auto_dok.AutoSize = True
        Me.lb_auto_dok.Location = New System.Drawing.Point(1024, 88)
        Me.lb_auto_dok.Name = "lb_auto_dok"
        Me.lb_auto_dok.Size = New System.Drawing.Size(50, 13)
        Me.lb_auto_dok.TabIndex = 3
        Me.lb_auto_dok.Text = "na dzień:"
        '
        'bt_dodaj_dok
        '
        Me.bt_dodaj_dok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_dodaj_dok.Image = My.Resources.Resources.Add_16x16
        Me.bt_dodaj_dok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_dodaj_dok.Location = New System.Drawing.Point(1051, 118)
        Me.bt_dodaj_dok.Name = "bt_dodaj_dok"
        Me.bt_dodaj_dok.Size = New System.Drawing.Size(94, 25)
        Me.bt_dodaj_dok.TabIndex = 5
        Me.bt_dodaj_dok.Text = "&Dodaj"
        Me.bt_dodaj_dok.UseVisualStyleBackColor = True
        '
        'bt_wyslij_dok
        '
        Me.bt_wyslij_dok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_wyslij_dok.Image = My.Resources.Resources.Mail_icon_24x24
        Me.bt_wyslij_dok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wyslij_dok.Location = New System.Drawing.Point(1033, 185)
        Me.bt_wyslij_dok.Name = "bt_wyslij_dok"
        Me.bt_wyslij_dok.Size = New System.Drawing.Size(135, 48)
        Me.bt_wyslij_dok.TabIndex = 7
        Me.bt_wyslij_dok.Text = "Wyślij dodane dokumenty"
        Me.bt_wyslij_dok.UseVisualStyleBackColor = True
        '
        'bt_usun_dok
        '
        Me.bt_usun_dok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_usun_dok.Image = My.Resources.Resources.Button_Delete
        Me.bt_usun_dok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_usun_dok.Location = New System.Drawing.Point(1051, 149)
        Me.bt_usun_dok.Name = "bt_usun_dok"
        Me.bt_usun_dok.Size = New System.Drawing.Size(94, 25)
        Me.bt_usun_dok.TabIndex = 6
        Me.bt_usun_dok.Text = "&Usuń"
        Me.bt_usun_dok.UseVisualStyleBackColor = True
        '
        'pnl_WysylkaTop
        '
        Me.pnl_WysylkaTop.AutoSize = True
        Me.pnl_WysylkaTop.Controls.Add(Me.lb_wys)
        Me.pnl_WysylkaTop.Controls.Add(Me.rb_fs_kfs)
        Me.pnl_WysylkaTop.Controls.Add(Me.rb_nal)
        Me.pnl_WysylkaTop.Controls.Add(Me.rb_wez)
        Me.pnl_WysylkaTop.Controls.Add(Me.rb_Mailing)
        Me.pnl_WysylkaTop.Controls.Add(Me.rb_KSeF)
        Me.pnl_WysylkaTop.Controls.Add(Me.lb_wzorzec_wysylki)
        Me.pnl_WysylkaTop.Controls.Add(Me.lk_wzorzec_wysylki)
        Me.pnl_WysylkaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_WysylkaTop.Location = New System.Drawing.Point(0, 0)
        Me.pnl_WysylkaTop.Name = "pnl_WysylkaTop"
        Me.pnl_WysylkaTop.Padding = New System.Windows.Forms.Padding(0, 3, 0, 5)
        Me.pnl_WysylkaTop.Size = New System.Drawing.Size(1180, 31)
        Me.pnl_WysylkaTop.TabIndex = 0
        '
        'lb_wys
        '
        Me.lb_wys.AutoSize = True
        Me.lb_wys.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_wys.Location = New System.Drawing.Point(3, 3)
        Me.lb_wys.Name = "lb_wys"
        Me.lb_wys.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.lb_wys.Size = New System.Drawing.Size(64, 18)
        Me.lb_wys.TabIndex = 0
        Me.lb_wys.Text = "Wysyłka: "
        '
        'rb_fs_kfs
        '
        Me.rb_fs_kfs.AutoSize = True
        Me.rb_fs_kfs.Location = New System.Drawing.Point(73, 6)
        Me.rb_fs_kfs.Name = "rb_fs_kfs"
        Me.rb_fs_kfs.Size = New System.Drawing.Size(131, 17)
        Me.rb_fs_kfs.TabIndex = 1
        Me.rb_fs_kfs.TabStop = True
        Me.rb_fs_kfs.Text = "Dokumenty Sprzedaży"
        Me.rb_fs_kfs.UseVisualStyleBackColor = True
        '
        'rb_nal
        '
        Me.rb_nal.AutoSize = True
        Me.rb_nal.Location = New System.Drawing.Point(210, 6)
        Me.rb_nal.Name = "rb_nal"
        Me.rb_nal.Size = New System.Drawing.Size(154, 17)
        Me.rb_nal.TabIndex = 2
        Me.rb_nal.TabStop = True
        Me.rb_nal.Text = "Informacja o należnościach"
        Me.rb_nal.UseVisualStyleBackColor = True
        '
        'rb_wez
        '
        Me.rb_wez.AutoSize = True
        Me.rb_wez.Location = New System.Drawing.Point(370, 6)
        Me.rb_wez.Name = "rb_wez"
        Me.rb_wez.Size = New System.Drawing.Size(128, 17)
        Me.rb_wez.TabIndex = 3
        Me.rb_wez.TabStop = True
        Me.rb_wez.Text = "Wezwania do zapłaty"
        Me.rb_wez.UseVisualStyleBackColor = True
        '
        'rb_Mailing
        '
        Me.rb_Mailing.AutoSize = True
        Me.rb_Mailing.Location = New System.Drawing.Point(504, 6)
        Me.rb_Mailing.Name = "rb_Mailing"
        Me.rb_Mailing.Size = New System.Drawing.Size(131, 17)
        Me.rb_Mailing.TabIndex = 4
        Me.rb_Mailing.TabStop = True
        Me.rb_Mailing.Text = "Informacje do klientów"
        Me.rb_Mailing.UseVisualStyleBackColor = True
        '
        'rb_KSeF
        '
        Me.rb_KSeF.AutoSize = True
        Me.rb_KSeF.Location = New System.Drawing.Point(641, 6)
        Me.rb_KSeF.Name = "rb_KSeF"
        Me.rb_KSeF.Size = New System.Drawing.Size(51, 17)
        Me.rb_KSeF.TabIndex = 5
        Me.rb_KSeF.TabStop = True
        Me.rb_KSeF.Text = "KSeF"
        Me.rb_KSeF.UseVisualStyleBackColor = True
        '
        'lb_wzorzec_wysylki
        '
        Me.lb_wzorzec_wysylki.AutoSize = True
        Me.lb_wzorzec_wysylki.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_wzorzec_wysylki.Location = New System.Drawing.Point(698, 3)
        Me.lb_wzorzec_wysylki.Name = "lb_wzorzec_wysylki"
        Me.lb_wzorzec_wysylki.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.lb_wzorzec_wysylki.Size = New System.Drawing.Size(106, 18)
        Me.lb_wzorzec_wysylki.TabIndex = 6
        Me.lb_wzorzec_wysylki.Text = "Wzorzec wysyłki:"
        '
        'lk_wzorzec_wysylki
        '
        Me.lk_wzorzec_wysylki.AutoSize = True
        Me.lk_wzorzec_wysylki.LinkColor = System.Drawing.Color.Black
        Me.lk_wzorzec_wysylki.Location = New System.Drawing.Point(810, 3)
        Me.lk_wzorzec_wysylki.Name = "lk_wzorzec_wysylki"
        Me.lk_wzorzec_wysylki.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.lk_wzorzec_wysylki.Size = New System.Drawing.Size(45, 18)
        Me.lk_wzorzec_wysylki.TabIndex = 7
        Me.lk_wzorzec_wysylki.TabStop = True
        Me.lk_wzorzec_wysylki.Text = "Wybierz"
        '
        'PanelLog_Grid
        '
        Me.PanelLog_Grid.Controls.Add(Me.dgv_log)
        Me.PanelLog_Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLog_Grid.Location = New System.Drawing.Point(0, 80)
        Me.PanelLog_Grid.Name = "PanelLog_Grid"
        Me.PanelLog_Grid.Size = New System.Drawing.Size(1180, 212)
        Me.PanelLog_Grid.TabIndex = 34
        '
        'PanelLog_F8
        '
        Me.PanelLog_F8.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelLog_F8.Controls.Add(Me.bt_F8_Czysc)
        Me.PanelLog_F8.Controls.Add(Me.bt_F8_Zamknij)
        Me.PanelLog_F8.Controls.Add(Me.bt_F8_OK)
        Me.PanelLog_F8.Controls.Add(Me.tx_F8)
        Me.PanelLog_F8.Controls.Add(Me.lb_Wybierz)
        Me.PanelLog_F8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLog_F8.Location = New System.Drawing.Point(0, 44)
        Me.PanelLog_F8.Name = "PanelLog_F8"
        Me.PanelLog_F8.Size = New System.Drawing.Size(1180, 36)
        Me.PanelLog_F8.TabIndex = 1
        Me.PanelLog_F8.Visible = False
        '
        'bt_F8_Czysc
        '
        Me.bt_F8_Czysc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Czysc.Location = New System.Drawing.Point(1002, 6)
        Me.bt_F8_Czysc.Name = "bt_F8_Czysc"
        Me.bt_F8_Czysc.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Czysc.TabIndex = 3
        Me.bt_F8_Czysc.Text = "&Czyść"
        Me.bt_F8_Czysc.UseVisualStyleBackColor = True
        '
        'bt_F8_Zamknij
        '
        Me.bt_F8_Zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Zamknij.Location = New System.Drawing.Point(1083, 6)
        Me.bt_F8_Zamknij.Name = "bt_F8_Zamknij"
        Me.bt_F8_Zamknij.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Zamknij.TabIndex = 4
        Me.bt_F8_Zamknij.Text = "&Zamknij"
        Me.bt_F8_Zamknij.UseVisualStyleBackColor = True
        '
        'bt_F8_OK
        '
        Me.bt_F8_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_OK.Location = New System.Drawing.Point(921, 6)
        Me.bt_F8_OK.Name = "bt_F8_OK"
        Me.bt_F8_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_OK.TabIndex = 2
        Me.bt_F8_OK.Text = "&Wybierz"
        Me.bt_F8_OK.UseVisualStyleBackColor = True
        '
        'tx_F8
        '
        Me.tx_F8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_F8.Location = New System.Drawing.Point(43, 8)
        Me.tx_F8.Name = "tx_F8"
        Me.tx_F8.Size = New System.Drawing.Size(872, 20)
        Me.tx_F8.TabIndex = 1
        '
        'lb_Wybierz
        '
        Me.lb_Wybierz.AutoSize = True
        Me.lb_Wybierz.Location = New System.Drawing.Point(11, 11)
        Me.lb_Wybierz.Name = "lb_Wybierz"
        Me.lb_Wybierz.Size = New System.Drawing.Size(26, 13)
        Me.lb_Wybierz.TabIndex = 0
        Me.lb_Wybierz.Text = "Filtr:"
        '
        'PanelLog_Top
        '
        Me.PanelLog_Top.Controls.Add(Me.lk_LogRodzajWysylki)
        Me.PanelLog_Top.Controls.Add(Me.lb_LogRodzajWysylki)
        Me.PanelLog_Top.Controls.Add(Me.lk_LogStatus)
        Me.PanelLog_Top.Controls.Add(Me.bt_przerwij_wysylke)
        Me.PanelLog_Top.Controls.Add(Me.lb_Okres)
        Me.PanelLog_Top.Controls.Add(Me.lb_log_wysylek)
        Me.PanelLog_Top.Controls.Add(Me.lk_odswiez)
        Me.PanelLog_Top.Controls.Add(Me.lb_LogStatus)
        Me.PanelLog_Top.Controls.Add(Me.lk_Okres)
        Me.PanelLog_Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLog_Top.Location = New System.Drawing.Point(0, 0)
        Me.PanelLog_Top.Name = "PanelLog_Top"
        Me.PanelLog_Top.Size = New System.Drawing.Size(1180, 44)
        Me.PanelLog_Top.TabIndex = 0
        '
        'lk_LogRodzajWysylki
        '
        Me.lk_LogRodzajWysylki.AutoSize = True
        Me.lk_LogRodzajWysylki.LinkColor = System.Drawing.Color.Black
        Me.lk_LogRodzajWysylki.Location = New System.Drawing.Point(577, 12)
        Me.lk_LogRodzajWysylki.Name = "lk_LogRodzajWysylki"
        Me.lk_LogRodzajWysylki.Size = New System.Drawing.Size(81, 13)
        Me.lk_LogRodzajWysylki.TabIndex = 6
        Me.lk_LogRodzajWysylki.TabStop = True
        Me.lk_LogRodzajWysylki.Text = "Wybierz Rodzaj"
        '
        'lb_LogRodzajWysylki
        '
        Me.lb_LogRodzajWysylki.AutoSize = True
        Me.lb_LogRodzajWysylki.Location = New System.Drawing.Point(487, 12)
        Me.lb_LogRodzajWysylki.Name = "lb_LogRodzajWysylki"
        Me.lb_LogRodzajWysylki.Size = New System.Drawing.Size(84, 13)
        Me.lb_LogRodzajWysylki.TabIndex = 5
        Me.lb_LogRodzajWysylki.Text = "Rodzaj Wysyłki:"
        '
        'lk_LogStatus
        '
        Me.lk_LogStatus.AutoSize = True
        Me.lk_LogStatus.LinkColor = System.Drawing.Color.Black
        Me.lk_LogStatus.Location = New System.Drawing.Point(363, 12)
        Me.lk_LogStatus.Name = "lk_LogStatus"
        Me.lk_LogStatus.Size = New System.Drawing.Size(78, 13)
        Me.lk_LogStatus.TabIndex = 4
        Me.lk_LogStatus.TabStop = True
        Me.lk_LogStatus.Text = "Wybierz Status"
        '
        'pic_NowaWersja
        '
        Me.pic_NowaWersja.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_NowaWersja.Image = My.Resources.Resources.NowaWersjaPlaska_270x25
        Me.pic_NowaWersja.Location = New System.Drawing.Point(910, -1)
        Me.pic_NowaWersja.Name = "pic_NowaWersja"
        Me.pic_NowaWersja.Size = New System.Drawing.Size(270, 25)
        Me.pic_NowaWersja.TabIndex = 5
        Me.pic_NowaWersja.TabStop = False
        Me.pic_NowaWersja.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1180, 661)
        Me.Controls.Add(Me.pic_NowaWersja)
        Me.Controls.Add(Me.WerDem)
        Me.Controls.Add(Me.Panel_Split)
        Me.Controls.Add(Me.SS1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(1024, 700)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wysyłka Faktur Należności Wezwań GT"
        Me.SS1.ResumeLayout(False)
        Me.SS1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dgv_log, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnu_dg_log.ResumeLayout(False)
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnu_dgv_dok.ResumeLayout(False)
        Me.Panel_Split.Panel1.ResumeLayout(False)
        Me.Panel_Split.Panel1.PerformLayout()
        Me.Panel_Split.Panel2.ResumeLayout(False)
        CType(Me.Panel_Split, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Split.ResumeLayout(False)
        Me.Panel_DokuData.ResumeLayout(False)
        Me.Panel_DokuData.PerformLayout()
        Me.pnl_WysylkaTop.ResumeLayout(False)
        Me.pnl_WysylkaTop.PerformLayout()
        Me.PanelLog_Grid.ResumeLayout(False)
        Me.PanelLog_F8.ResumeLayout(False)
        Me.PanelLog_F8.PerformLayout()
        Me.PanelLog_Top.ResumeLayout(False)
        Me.PanelLog_Top.PerformLayout()
        CType(Me.pic_NowaWersja, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
