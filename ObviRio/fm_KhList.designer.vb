Partial Class fm_KhList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PanelMenu = New System.Windows.Forms.FlowLayoutPanel()
        Me.lb_Rodzaj = New System.Windows.Forms.Label()
        Me.lk_Rodzaj = New System.Windows.Forms.LinkLabel()
        Me.lb_typ = New System.Windows.Forms.Label()
        Me.lk_typ = New System.Windows.Forms.LinkLabel()
        Me.lb_Aktywny = New System.Windows.Forms.Label()
        Me.lk_Aktywny = New System.Windows.Forms.LinkLabel()
        Me.lb_Grupa = New System.Windows.Forms.Label()
        Me.lk_Grupa = New System.Windows.Forms.LinkLabel()
        Me.lb_Cecha = New System.Windows.Forms.Label()
        Me.lk_Cecha = New System.Windows.Forms.LinkLabel()
        Me.lb_Flaga = New System.Windows.Forms.Label()
        Me.lk_Flaga = New System.Windows.Forms.LinkLabel()
        Me.lb_ZgodaMark = New System.Windows.Forms.Label()
        Me.lk_ZgodaMark = New System.Windows.Forms.LinkLabel()
        Me.lb_ZgodaEmail = New System.Windows.Forms.Label()
        Me.lk_ZgodaEmail = New System.Windows.Forms.LinkLabel()
        Me.lb_ZgodaDaneO = New System.Windows.Forms.Label()
        Me.lk_ZgodaDaneO = New System.Windows.Forms.LinkLabel()
        Me.lb_WyslaneInfo = New System.Windows.Forms.Label()
        Me.lk_WyslaneInfo = New System.Windows.Forms.LinkLabel()
        Me.lb_Obrot = New System.Windows.Forms.Label()
        Me.lk_Obrot = New System.Windows.Forms.LinkLabel()
        Me.PanelF8 = New System.Windows.Forms.Panel()
        Me.bt_F8_Czysc = New System.Windows.Forms.Button()
        Me.bt_F8_Zamknij = New System.Windows.Forms.Button()
        Me.bt_F8_OK = New System.Windows.Forms.Button()
        Me.tx_F8 = New System.Windows.Forms.TextBox()
        Me.lb_Wybierz = New System.Windows.Forms.Label()
        Me.PanelDown = New System.Windows.Forms.Panel()
        Me.lb_IloscKh = New System.Windows.Forms.Label()
        Me.lk_ZaznaczKh = New System.Windows.Forms.LinkLabel()
        Me.lk_Odswiez = New System.Windows.Forms.LinkLabel()
        Me.lb_Tekst = New System.Windows.Forms.Label()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.bt_Ok = New System.Windows.Forms.Button()
        Me.bt_Kreator = New System.Windows.Forms.Button()
        Me.PanelDok = New System.Windows.Forms.Panel()
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
        Me.ch_kh_TenSamEmailPomin = New System.Windows.Forms.CheckBox()
        Me.CMnu_Zaznacz = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZaznaczWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OdwrocZaznacznieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WybierzZaznaczoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelMenu.SuspendLayout()
        Me.PanelF8.SuspendLayout()
        Me.PanelDown.SuspendLayout()
        Me.PanelDok.SuspendLayout()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMnu_Zaznacz.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMenu
        '
        Me.PanelMenu.AutoSize = True
        Me.PanelMenu.Controls.Add(Me.lb_Rodzaj)
        Me.PanelMenu.Controls.Add(Me.lk_Rodzaj)
        Me.PanelMenu.Controls.Add(Me.lb_typ)
        Me.PanelMenu.Controls.Add(Me.lk_typ)
        Me.PanelMenu.Controls.Add(Me.lb_Aktywny)
        Me.PanelMenu.Controls.Add(Me.lk_Aktywny)
        Me.PanelMenu.Controls.Add(Me.lb_Grupa)
        Me.PanelMenu.Controls.Add(Me.lk_Grupa)
        Me.PanelMenu.Controls.Add(Me.lb_Cecha)
        Me.PanelMenu.Controls.Add(Me.lk_Cecha)
        Me.PanelMenu.Controls.Add(Me.lb_Flaga)
        Me.PanelMenu.Controls.Add(Me.lk_Flaga)
        Me.PanelMenu.Controls.Add(Me.lb_ZgodaMark)
        Me.PanelMenu.Controls.Add(Me.lk_ZgodaMark)
        Me.PanelMenu.Controls.Add(Me.lb_ZgodaEmail)
        Me.PanelMenu.Controls.Add(Me.lk_ZgodaEmail)
        Me.PanelMenu.Controls.Add(Me.lb_ZgodaDaneO)
        Me.PanelMenu.Controls.Add(Me.lk_ZgodaDaneO)
        Me.PanelMenu.Controls.Add(Me.lb_WyslaneInfo)
        Me.PanelMenu.Controls.Add(Me.lk_WyslaneInfo)
        Me.PanelMenu.Controls.Add(Me.lb_Obrot)
        Me.PanelMenu.Controls.Add(Me.lk_Obrot)
        Me.PanelMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenu.Location = New System.Drawing.Point(0, 0)
        Me.PanelMenu.Name = "PanelMenu"
        Me.PanelMenu.Padding = New System.Windows.Forms.Padding(0, 10, 0, 10)
        Me.PanelMenu.Size = New System.Drawing.Size(1119, 23)
        Me.PanelMenu.TabIndex = 3
        '
        'lb_Rodzaj
        '
        Me.lb_Rodzaj.AutoSize = True
        Me.lb_Rodzaj.Location = New System.Drawing.Point(3, 10)
        Me.lb_Rodzaj.Name = "lb_Rodzaj"
        Me.lb_Rodzaj.Size = New System.Drawing.Size(38, 13)
        Me.lb_Rodzaj.TabIndex = 0
        Me.lb_Rodzaj.Text = "Kontrahenci Rodzaju:"
        Me.lb_Rodzaj.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Rodzaj
        '
        Me.lk_Rodzaj.AutoSize = True
        Me.lk_Rodzaj.LinkColor = System.Drawing.Color.Black
        Me.lk_Rodzaj.Location = New System.Drawing.Point(77, 10)
        Me.lk_Rodzaj.Name = "lk_Rodzaj"
        Me.lk_Rodzaj.Size = New System.Drawing.Size(45, 13)
        Me.lk_Rodzaj.TabIndex = 1
        Me.lk_Rodzaj.TabStop = True
        Me.lk_Rodzaj.Text = "Wybierz"
        '
        'lb_typ
        '
        Me.lb_typ.AutoSize = True
        Me.lb_typ.Location = New System.Drawing.Point(130, 10)
        Me.lb_typ.Name = "lb_typ"
        Me.lb_typ.Size = New System.Drawing.Size(99, 13)
        Me.lb_typ.TabIndex = 2
        Me.lb_typ.Text = "Typu:"
        Me.lb_typ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_typ
        '
        Me.lk_typ.AutoSize = True
        Me.lk_typ.LinkColor = System.Drawing.Color.Black
        Me.lk_typ.Location = New System.Drawing.Point(203, 10)
        Me.lk_typ.Name = "lk_typ"
        Me.lk_typ.Size = New System.Drawing.Size(45, 13)
        Me.lk_typ.TabIndex = 3
        Me.lk_typ.TabStop = True
        Me.lk_typ.Text = "Wybierz"
        '
        'lb_Aktywny
        '
        Me.lb_Aktywny.AutoSize = True
        Me.lb_Aktywny.Location = New System.Drawing.Point(254, 10)
        Me.lb_Aktywny.Name = "lb_Aktywny"
        Me.lb_Aktywny.Size = New System.Drawing.Size(99, 13)
        Me.lb_Aktywny.TabIndex = 4
        Me.lb_Aktywny.Text = "Status:"
        Me.lb_Aktywny.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Aktywny
        '
        Me.lk_Aktywny.AutoSize = True
        Me.lk_Aktywny.LinkColor = System.Drawing.Color.Black
        Me.lk_Aktywny.Location = New System.Drawing.Point(313, 10)
        Me.lk_Aktywny.Name = "lk_Aktywny"
        Me.lk_Aktywny.Size = New System.Drawing.Size(45, 13)
        Me.lk_Aktywny.TabIndex = 5
        Me.lk_Aktywny.TabStop = True
        Me.lk_Aktywny.Text = "Wybierz"
        '
        'lb_Grupa
        '
        Me.lb_Grupa.AutoSize = True
        Me.lb_Grupa.Location = New System.Drawing.Point(254, 10)
        Me.lb_Grupa.Name = "lb_Grupa"
        Me.lb_Grupa.Size = New System.Drawing.Size(53, 13)
        Me.lb_Grupa.TabIndex = 6
        Me.lb_Grupa.Text = "z grupy:"
        Me.lb_Grupa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Grupa
        '
        Me.lk_Grupa.AutoSize = True
        Me.lk_Grupa.LinkColor = System.Drawing.Color.Black
        Me.lk_Grupa.Location = New System.Drawing.Point(457, 10)
        Me.lk_Grupa.Name = "lk_Grupa"
        Me.lk_Grupa.Size = New System.Drawing.Size(45, 13)
        Me.lk_Grupa.TabIndex = 7
        Me.lk_Grupa.TabStop = True
        Me.lk_Grupa.Text = "Wybierz"
        '
        'lb_Cecha
        '
        Me.lb_Cecha.AutoSize = True
        Me.lb_Cecha.Location = New System.Drawing.Point(518, 10)
        Me.lb_Cecha.Name = "lb_Cecha"
        Me.lb_Cecha.Size = New System.Drawing.Size(55, 13)
        Me.lb_Cecha.TabIndex = 8
        Me.lb_Cecha.Text = "z Cechą:"
        Me.lb_Cecha.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Cecha
        '
        Me.lk_Cecha.AutoSize = True
        Me.lk_Cecha.LinkColor = System.Drawing.Color.Black
        Me.lk_Cecha.Location = New System.Drawing.Point(650, 10)
        Me.lk_Cecha.Name = "lk_Cecha"
        Me.lk_Cecha.Size = New System.Drawing.Size(45, 13)
        Me.lk_Cecha.TabIndex = 9
        Me.lk_Cecha.TabStop = True
        Me.lk_Cecha.Text = "Wybierz"
        '
        'lb_Flaga
        '
        Me.lb_Flaga.AutoSize = True
        Me.lb_Flaga.Location = New System.Drawing.Point(690, 10)
        Me.lb_Flaga.Name = "lb_Flaga"
        Me.lb_Flaga.Size = New System.Drawing.Size(36, 13)
        Me.lb_Flaga.TabIndex = 10
        Me.lb_Flaga.Text = "z flagą:"
        Me.lb_Flaga.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Flaga
        '
        Me.lk_Flaga.AutoSize = True
        Me.lk_Flaga.LinkColor = System.Drawing.Color.Black
        Me.lk_Flaga.Location = New System.Drawing.Point(750, 10)
        Me.lk_Flaga.Name = "lk_Flaga"
        Me.lk_Flaga.Size = New System.Drawing.Size(45, 13)
        Me.lk_Flaga.TabIndex = 11
        Me.lk_Flaga.TabStop = True
        Me.lk_Flaga.Text = "Wybierz"
        '
        'lb_ZgodaMark
        '
        Me.lb_ZgodaMark.AutoSize = True
        Me.lb_ZgodaMark.Location = New System.Drawing.Point(750, 10)
        Me.lb_ZgodaMark.Name = "lb_ZgodaMark"
        Me.lb_ZgodaMark.Size = New System.Drawing.Size(36, 13)
        Me.lb_ZgodaMark.TabIndex = 12
        Me.lb_ZgodaMark.Text = "Zgoda Marketingowa:"
        Me.lb_ZgodaMark.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_ZgodaMark
        '
        Me.lk_ZgodaMark.AutoSize = True
        Me.lk_ZgodaMark.LinkColor = System.Drawing.Color.Black
        Me.lk_ZgodaMark.Location = New System.Drawing.Point(850, 10)
        Me.lk_ZgodaMark.Name = "lk_ZgodaMark"
        Me.lk_ZgodaMark.Size = New System.Drawing.Size(45, 13)
        Me.lk_ZgodaMark.TabIndex = 13
        Me.lk_ZgodaMark.TabStop = True
        Me.lk_ZgodaMark.Text = "Wybierz"
        '
        'lb_ZgodaEmail
        '
        Me.lb_ZgodaEmail.AutoSize = True
        Me.lb_ZgodaEmail.Location = New System.Drawing.Point(890, 10)
        Me.lb_ZgodaEmail.Name = "lb_ZgodaEmail"
        Me.lb_ZgodaEmail.Size = New System.Drawing.Size(36, 13)
        Me.lb_ZgodaEmail.TabIndex = 14
        Me.lb_ZgodaEmail.Text = "Zgoda wysyłka Email:"
        Me.lb_ZgodaEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_ZgodaEmail
        '
        Me.lk_ZgodaEmail.AutoSize = True
        Me.lk_ZgodaEmail.LinkColor = System.Drawing.Color.Black
        Me.lk_ZgodaEmail.Location = New System.Drawing.Point(950, 10)
        Me.lk_ZgodaEmail.Name = "lk_ZgodaEmail"
        Me.lk_ZgodaEmail.Size = New System.Drawing.Size(45, 13)
        Me.lk_ZgodaEmail.TabIndex = 15
        Me.lk_ZgodaEmail.TabStop = True
        Me.lk_ZgodaEmail.Text = "Wybierz"
        '
        'lb_ZgodaDaneO
        '
        Me.lb_ZgodaDaneO.AutoSize = True
        Me.lb_ZgodaDaneO.Location = New System.Drawing.Point(990, 10)
        Me.lb_ZgodaDaneO.Name = "lb_ZgodaDaneO"
        Me.lb_ZgodaDaneO.Size = New System.Drawing.Size(36, 13)
        Me.lb_ZgodaDaneO.TabIndex = 16
        Me.lb_ZgodaDaneO.Text = "Zgoda przetwarzanie danych osobowych:"
        Me.lb_ZgodaDaneO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_ZgodaDaneO
        '
        Me.lk_ZgodaDaneO.AutoSize = True
        Me.lk_ZgodaDaneO.LinkColor = System.Drawing.Color.Black
        Me.lk_ZgodaDaneO.Location = New System.Drawing.Point(1050, 10)
        Me.lk_ZgodaDaneO.Name = "lk_ZgodaDaneO"
        Me.lk_ZgodaDaneO.Size = New System.Drawing.Size(45, 13)
        Me.lk_ZgodaDaneO.TabIndex = 17
        Me.lk_ZgodaDaneO.TabStop = True
        Me.lk_ZgodaDaneO.Text = "Wybierz"
        '
        'lb_WyslaneInfo
        '
        Me.lb_WyslaneInfo.AutoSize = True
        Me.lb_WyslaneInfo.Location = New System.Drawing.Point(1090, 10)
        Me.lb_WyslaneInfo.Name = "lb_WyslaneInfo"
        Me.lb_WyslaneInfo.Size = New System.Drawing.Size(36, 13)
        Me.lb_WyslaneInfo.TabIndex = 18
        Me.lb_WyslaneInfo.Text = "Wysłka wiadomości:"
        Me.lb_WyslaneInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_WyslaneInfo
        '
        Me.lk_WyslaneInfo.AutoSize = True
        Me.lk_WyslaneInfo.LinkColor = System.Drawing.Color.Black
        Me.lk_WyslaneInfo.Location = New System.Drawing.Point(1150, 10)
        Me.lk_WyslaneInfo.Name = "lk_WyslaneInfo"
        Me.lk_WyslaneInfo.Size = New System.Drawing.Size(45, 13)
        Me.lk_WyslaneInfo.TabIndex = 19
        Me.lk_WyslaneInfo.TabStop = True
        Me.lk_WyslaneInfo.Text = "Wybierz"
        '
        'lb_Obrot
        '
        Me.lb_Obrot.AutoSize = True
        Me.lb_Obrot.Location = New System.Drawing.Point(1190, 10)
        Me.lb_Obrot.Name = "lb_Obrot"
        Me.lb_Obrot.Size = New System.Drawing.Size(36, 13)
        Me.lb_Obrot.TabIndex = 20
        Me.lb_Obrot.Text = "Ostatni obrót:"
        Me.lb_Obrot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Obrot
        '
        Me.lk_Obrot.AutoSize = True
        Me.lk_Obrot.LinkColor = System.Drawing.Color.Black
        Me.lk_Obrot.Location = New System.Drawing.Point(1250, 10)
        Me.lk_Obrot.Name = "lk_Obrot"
        Me.lk_Obrot.Size = New System.Drawing.Size(45, 13)
        Me.lk_Obrot.TabIndex = 21
        Me.lk_Obrot.TabStop = True
        Me.lk_Obrot.Text = "Wybierz"
        '
        'PanelF8
        '
        Me.PanelF8.Controls.Add(Me.bt_F8_Czysc)
        Me.PanelF8.Controls.Add(Me.bt_F8_Zamknij)
        Me.PanelF8.Controls.Add(Me.bt_F8_OK)
        Me.PanelF8.Controls.Add(Me.tx_F8)
        Me.PanelF8.Controls.Add(Me.lb_Wybierz)
        Me.PanelF8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelF8.Location = New System.Drawing.Point(0, 23)
        Me.PanelF8.Name = "PanelF8"
        Me.PanelF8.Size = New System.Drawing.Size(1119, 39)
        Me.PanelF8.TabIndex = 2
        Me.PanelF8.Visible = False
        '
        'bt_F8_Czysc
        '
        Me.bt_F8_Czysc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Czysc.Location = New System.Drawing.Point(954, 7)
        Me.bt_F8_Czysc.Name = "bt_F8_Czysc"
        Me.bt_F8_Czysc.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Czysc.TabIndex = 3
        Me.bt_F8_Czysc.Text = "&Czyść"
        Me.bt_F8_Czysc.UseVisualStyleBackColor = True
        '
        'bt_F8_Zamknij
        '
        Me.bt_F8_Zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Zamknij.Location = New System.Drawing.Point(1035, 7)
        Me.bt_F8_Zamknij.Name = "bt_F8_Zamknij"
        Me.bt_F8_Zamknij.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Zamknij.TabIndex = 4
        Me.bt_F8_Zamknij.Text = "&Zamknij"
        Me.bt_F8_Zamknij.UseVisualStyleBackColor = True
        '
        'bt_F8_OK
        '
        Me.bt_F8_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_OK.Location = New System.Drawing.Point(873, 7)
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
        Me.tx_F8.Location = New System.Drawing.Point(35, 9)
        Me.tx_F8.Name = "tx_F8"
        Me.tx_F8.Size = New System.Drawing.Size(832, 20)
        Me.tx_F8.TabIndex = 1
        '
        'lb_Tekst
        '
        Me.lb_Tekst.AutoSize = True
        Me.lb_Tekst.Location = New System.Drawing.Point(400, 16)
        Me.lb_Tekst.Name = "lb_Tekst"
        Me.lb_Tekst.Size = New System.Drawing.Size(26, 13)
        Me.lb_Tekst.TabIndex = 15
        Me.lb_Tekst.Text = "Filtr:"
        Me.lb_Tekst.Visible = False
        '
        'lb_Wybierz
        '
        Me.lb_Wybierz.AutoSize = True
        Me.lb_Wybierz.Location = New System.Drawing.Point(3, 12)
        Me.lb_Wybierz.Name = "lb_Wybierz"
        Me.lb_Wybierz.Size = New System.Drawing.Size(26, 13)
        Me.lb_Wybierz.TabIndex = 0
        Me.lb_Wybierz.Text = "Filtr:"
        '
        'PanelDown
        '
        Me.PanelDown.Controls.Add(Me.lb_Tekst)
        Me.PanelDown.Controls.Add(Me.bt_Kreator)
        Me.PanelDown.Controls.Add(Me.bt_Ok)
        Me.PanelDown.Controls.Add(Me.bt_Anuluj)
        Me.PanelDown.Controls.Add(Me.lk_Odswiez)
        Me.PanelDown.Controls.Add(Me.lk_ZaznaczKh)
        Me.PanelDown.Controls.Add(Me.lb_IloscKh)
        Me.PanelDown.Controls.Add(Me.ch_kh_TenSamEmailPomin)
        Me.PanelDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDown.Location = New System.Drawing.Point(0, 622)
        Me.PanelDown.Name = "PanelDown"
        Me.PanelDown.Size = New System.Drawing.Size(1119, 44)
        Me.PanelDown.TabIndex = 1
        '
        'lb_IloscKh
        '
        Me.lb_IloscKh.AutoSize = True
        Me.lb_IloscKh.Location = New System.Drawing.Point(225, 15)
        Me.lb_IloscKh.Name = "lb_IloscKh"
        Me.lb_IloscKh.Size = New System.Drawing.Size(99, 13)
        Me.lb_IloscKh.TabIndex = 5
        Me.lb_IloscKh.Text = "Ilość kontrahentów: "
        Me.lb_IloscKh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ch_kh_TenSamEmailPomin
        '
        Me.ch_kh_TenSamEmailPomin.AutoSize = True
        Me.ch_kh_TenSamEmailPomin.Location = New System.Drawing.Point(380, 16)
        Me.ch_kh_TenSamEmailPomin.Name = "ch_kh_TenSamEmailPomin"
        Me.ch_kh_TenSamEmailPomin.Size = New System.Drawing.Size(169, 17)
        Me.ch_kh_TenSamEmailPomin.TabIndex = 6
        Me.ch_kh_TenSamEmailPomin.Text = "&Nie dodawaj kolejnych firm z tym samym zestawem E-mail"
        Me.ch_kh_TenSamEmailPomin.UseVisualStyleBackColor = True
        Me.ch_kh_TenSamEmailPomin.Checked = true
        '
        'lk_ZaznaczKh
        '
        Me.lk_ZaznaczKh.AutoSize = True
        Me.lk_ZaznaczKh.LinkColor = System.Drawing.Color.Black
        Me.lk_ZaznaczKh.Location = New System.Drawing.Point(12, 16)
        Me.lk_ZaznaczKh.Name = "lk_ZaznaczKh"
        Me.lk_ZaznaczKh.Size = New System.Drawing.Size(105, 13)
        Me.lk_ZaznaczKh.TabIndex = 4
        Me.lk_ZaznaczKh.TabStop = True
        Me.lk_ZaznaczKh.Text = "Zaznacz Kontrahentów"
        '
        'lk_Odswiez
        '
        Me.lk_Odswiez.AutoSize = True
        Me.lk_Odswiez.LinkColor = System.Drawing.Color.Black
        Me.lk_Odswiez.Location = New System.Drawing.Point(150, 16)
        Me.lk_Odswiez.Name = "lk_Odswiez"
        Me.lk_Odswiez.Size = New System.Drawing.Size(47, 13)
        Me.lk_Odswiez.TabIndex = 3
        Me.lk_Odswiez.TabStop = True
        Me.lk_Odswiez.Text = "Odśwież"
        '
        'bt_Kreator
        '
        Me.bt_Kreator.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Kreator.Image = My.Resources.Resources.connect_icon_16x16
        Me.bt_Kreator.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Kreator.Location = New System.Drawing.Point(614, 6)
        Me.bt_Kreator.Name = "bt_Kreator"
        Me.bt_Kreator.Size = New System.Drawing.Size(220, 32)
        Me.bt_Kreator.TabIndex = 0
        Me.bt_Kreator.Text = "&Zaznacz kontrahentów w.g. obrotów"
        Me.bt_Kreator.UseVisualStyleBackColor = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(978, 6)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(94, 32)
        Me.bt_Anuluj.TabIndex = 2
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_Ok
        '
        Me.bt_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Ok.Image = My.Resources.Resources.Check_16x16
        Me.bt_Ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ok.Location = New System.Drawing.Point(854, 6)
        Me.bt_Ok.Name = "bt_Ok"
        Me.bt_Ok.Size = New System.Drawing.Size(94, 32)
        Me.bt_Ok.TabIndex = 1
        Me.bt_Ok.Text = "&OK"
        Me.bt_Ok.UseVisualStyleBackColor = True
        '
        'PanelDok
        '
        Me.PanelDok.Controls.Add(Me.dgv_dok)
        Me.PanelDok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDok.Location = New System.Drawing.Point(0, 62)
        Me.PanelDok.Name = "PanelDok"
        Me.PanelDok.Size = New System.Drawing.Size(1119, 560)
        Me.PanelDok.TabIndex = 0
        '
        'dgv_dok
        '
        Me.dgv_dok.AllowUserToAddRows = False
        Me.dgv_dok.AllowUserToDeleteRows = False
        Me.dgv_dok.AllowUserToOrderColumns = True
        Me.dgv_dok.AllowUserToResizeRows = False
        Me.dgv_dok.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_dok.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok.ContextMenuStrip = Me.CMnu_Zaznacz
        Me.dgv_dok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_dok.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_dok.Location = New System.Drawing.Point(0, 0)
        Me.dgv_dok.Name = "dgv_dok"
        Me.dgv_dok.ReadOnly = True
        Me.dgv_dok.RowHeadersVisible = False
        Me.dgv_dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok.Size = New System.Drawing.Size(1119, 560)
        Me.dgv_dok.TabIndex = 0
        '
        'CMnu_Zaznacz
        '
        Me.CMnu_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZaznaczWszystkieToolStripMenuItem, Me.OdznaczWszystkieToolStripMenuItem, Me.ToolStripSeparator1, Me.OdwrocZaznacznieToolStripMenuItem, Me.ToolStripSeparator2, Me.WybierzZaznaczoneToolStripMenuItem})
        Me.CMnu_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_Zaznacz.Size = New System.Drawing.Size(180, 104)
        '
        'ZaznaczWszystkieToolStripMenuItem
        '
        Me.ZaznaczWszystkieToolStripMenuItem.Name = "ZaznaczWszystkieToolStripMenuItem"
        Me.ZaznaczWszystkieToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ZaznaczWszystkieToolStripMenuItem.Text = "&Zaznacz Wszystkie"
        '
        'OdznaczWszystkieToolStripMenuItem
        '
        Me.OdznaczWszystkieToolStripMenuItem.Name = "OdznaczWszystkieToolStripMenuItem"
        Me.OdznaczWszystkieToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OdznaczWszystkieToolStripMenuItem.Text = "&Odznacz Wszystkie"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(176, 6)
        '
        'OdwrocZaznacznieToolStripMenuItem
        '
        Me.OdwrocZaznacznieToolStripMenuItem.Name = "OdwrocZaznacznieToolStripMenuItem"
        Me.OdwrocZaznacznieToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OdwrocZaznacznieToolStripMenuItem.Text = "Odw&róć zaznacznie"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(176, 6)
        '
        'WybierzZaznaczoneToolStripMenuItem
        '
        Me.WybierzZaznaczoneToolStripMenuItem.Name = "WybierzZaznaczoneToolStripMenuItem"
        Me.WybierzZaznaczoneToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.WybierzZaznaczoneToolStripMenuItem.Text = "Wybierz z&aznaczone"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_KhList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(1119, 666)
        Me.Controls.Add(Me.PanelDok)
        Me.Controls.Add(Me.PanelDown)
        Me.Controls.Add(Me.PanelF8)
        Me.Controls.Add(Me.PanelMenu)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1200, 400)
        Me.Name = "fm_KhList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lista Kontrahentów"
        Me.PanelMenu.ResumeLayout(false)
        Me.PanelMenu.PerformLayout
        Me.PanelF8.ResumeLayout(false)
        Me.PanelF8.PerformLayout
        Me.PanelDown.ResumeLayout(false)
        Me.PanelDown.PerformLayout
        Me.PanelDok.ResumeLayout(false)
        CType(Me.dgv_dok,System.ComponentModel.ISupportInitialize).EndInit
        Me.CMnu_Zaznacz.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents PanelMenu As FlowLayoutPanel
    Friend WithEvents lb_Rodzaj As Label
    Friend WithEvents lk_Rodzaj As LinkLabel
    Friend WithEvents lb_typ As Label
    Friend WithEvents lk_typ As LinkLabel
    Friend WithEvents lb_Aktywny As Label
    Friend WithEvents lk_Aktywny As LinkLabel
    Friend WithEvents lb_Grupa As Label
    Friend WithEvents lk_Grupa As LinkLabel
    Friend WithEvents lb_Cecha As Label
    Friend WithEvents lk_Cecha As LinkLabel
    Friend WithEvents lb_Flaga As Label
    Friend WithEvents lk_Flaga As LinkLabel
    Friend WithEvents lb_ZgodaMark As Label
    Friend WithEvents lk_ZgodaMark As LinkLabel
    Friend WithEvents lb_ZgodaEmail As Label
    Friend WithEvents lk_ZgodaEmail As LinkLabel
    Friend WithEvents lb_ZgodaDaneO As Label
    Friend WithEvents lk_ZgodaDaneO As LinkLabel
    Friend WithEvents lb_WyslaneInfo As Label
    Friend WithEvents lk_WyslaneInfo As LinkLabel
    Friend WithEvents lb_Obrot As Label
    Friend WithEvents lk_Obrot As LinkLabel
    Friend WithEvents lb_Tekst As Label
    Friend WithEvents PanelF8 As Panel
    Friend WithEvents bt_F8_Czysc As Button
    Friend WithEvents bt_F8_Zamknij As Button
    Friend WithEvents bt_F8_OK As Button
    Friend WithEvents tx_F8 As TextBox
    Friend WithEvents lb_Wybierz As Label
    Friend WithEvents PanelDown As Panel
    Friend WithEvents lk_ZaznaczKh As LinkLabel
    Friend WithEvents lk_Odswiez As LinkLabel
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents bt_Ok As Button
    Friend WithEvents bt_Kreator As Button
    Friend WithEvents PanelDok As Panel
    Friend WithEvents dgv_dok As DataGridView
    Friend WithEvents ch_kh_TenSamEmailPomin As CheckBox
    Friend WithEvents CMnu_Zaznacz As ContextMenuStrip
    Friend WithEvents ZaznaczWszystkieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OdznaczWszystkieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents OdwrocZaznacznieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents WybierzZaznaczoneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lb_IloscKh As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
