<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_WyborPozycjiDodanie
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_WyborPozycjiDodanie))
        Me.PanelMenu = New System.Windows.Forms.FlowLayoutPanel()
        Me.lb_Okres = New System.Windows.Forms.Label()
        Me.lk_Okres = New System.Windows.Forms.LinkLabel()
        Me.lb_Dokument = New System.Windows.Forms.Label()
        Me.lk_Dokument = New System.Windows.Forms.LinkLabel()
        Me.lb_ZgodaWysylka = New System.Windows.Forms.Label()
        Me.lk_ZgodaWysylka = New System.Windows.Forms.LinkLabel()
        Me.lb_Magazyn = New System.Windows.Forms.Label()
        Me.lk_Magazyn = New System.Windows.Forms.LinkLabel()
        Me.lb_Wyslane = New System.Windows.Forms.Label()
        Me.lk_Wyslane = New System.Windows.Forms.LinkLabel()
        Me.lb_Naleznosci = New System.Windows.Forms.Label()
        Me.lk_Naleznosci = New System.Windows.Forms.LinkLabel()
        Me.lb_Flaga = New System.Windows.Forms.Label()
        Me.lk_Flaga = New System.Windows.Forms.LinkLabel()
        Me.lb_sposob = New System.Windows.Forms.Label()
        Me.lk_sposob = New System.Windows.Forms.LinkLabel()
        Me.lb_KSeF = New System.Windows.Forms.Label()
        Me.lk_KSeF = New System.Windows.Forms.LinkLabel()
        Me.PanelF8 = New System.Windows.Forms.Panel()
        Me.bt_F8_Czysc = New System.Windows.Forms.Button()
        Me.bt_F8_Zamknij = New System.Windows.Forms.Button()
        Me.bt_F8_OK = New System.Windows.Forms.Button()
        Me.tx_F8 = New System.Windows.Forms.TextBox()
        Me.lb_Wybierz = New System.Windows.Forms.Label()
        Me.PanelDown = New System.Windows.Forms.Panel()
        Me.lk_ZaznaczDok = New System.Windows.Forms.LinkLabel()
        Me.lk_Odswiez = New System.Windows.Forms.LinkLabel()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.bt_Ok = New System.Windows.Forms.Button()
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
        Me.CMnu_Zaznacz = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZaznaczWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OdwrocZaznacznieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WybierzZaznaczoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplCont1 = New System.Windows.Forms.SplitContainer()
        Me.dgv_kh = New System.Windows.Forms.DataGridView()
        Me.CMnu_ZaznaczKh = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZaznaczWszystkieToolStripMenuItemKh = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczWszystkieToolStripMenuItemKh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.OdwrocZaznacznieToolStripMenuItemKh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.WybierzZaznaczoneToolStripMenuItemKh = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelKhOdswiez = New System.Windows.Forms.Panel()
        Me.lk_ZaznaczKh = New System.Windows.Forms.LinkLabel()
        Me.PanelMenu.SuspendLayout()
        Me.PanelF8.SuspendLayout()
        Me.PanelDown.SuspendLayout()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMnu_Zaznacz.SuspendLayout()
        CType(Me.SplCont1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplCont1.Panel1.SuspendLayout()
        Me.SplCont1.Panel2.SuspendLayout()
        Me.SplCont1.SuspendLayout()
        CType(Me.dgv_kh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMnu_ZaznaczKh.SuspendLayout()
        Me.PanelKhOdswiez.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMenu
        '
        Me.PanelMenu.AutoSize = True
        Me.PanelMenu.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelMenu.Controls.Add(Me.lb_Okres)
        Me.PanelMenu.Controls.Add(Me.lk_Okres)
        Me.PanelMenu.Controls.Add(Me.lb_Dokument)
        Me.PanelMenu.Controls.Add(Me.lk_Dokument)
        Me.PanelMenu.Controls.Add(Me.lb_ZgodaWysylka)
        Me.PanelMenu.Controls.Add(Me.lk_ZgodaWysylka)
        Me.PanelMenu.Controls.Add(Me.lb_Magazyn)
        Me.PanelMenu.Controls.Add(Me.lk_Magazyn)
        Me.PanelMenu.Controls.Add(Me.lb_Wyslane)
        Me.PanelMenu.Controls.Add(Me.lk_Wyslane)
        Me.PanelMenu.Controls.Add(Me.lb_Naleznosci)
        Me.PanelMenu.Controls.Add(Me.lk_Naleznosci)
        Me.PanelMenu.Controls.Add(Me.lb_Flaga)
        Me.PanelMenu.Controls.Add(Me.lk_Flaga)
        Me.PanelMenu.Controls.Add(Me.lb_sposob)
        Me.PanelMenu.Controls.Add(Me.lk_sposob)
        Me.PanelMenu.Controls.Add(Me.lb_KSeF)
        Me.PanelMenu.Controls.Add(Me.lk_KSeF)
        Me.PanelMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenu.Location = New System.Drawing.Point(0, 0)
        Me.PanelMenu.Name = "PanelMenu"
        Me.PanelMenu.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.PanelMenu.Size = New System.Drawing.Size(1153, 23)
        Me.PanelMenu.TabIndex = 0
        '
        'lb_Okres
        '
        Me.lb_Okres.AutoSize = True
        Me.lb_Okres.Location = New System.Drawing.Point(3, 10)
        Me.lb_Okres.Name = "lb_Okres"
        Me.lb_Okres.Size = New System.Drawing.Size(38, 13)
        Me.lb_Okres.TabIndex = 0
        Me.lb_Okres.Text = "Okres:"
        Me.lb_Okres.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Okres
        '
        Me.lk_Okres.AutoSize = True
        Me.lk_Okres.LinkColor = System.Drawing.Color.Black
        Me.lk_Okres.Location = New System.Drawing.Point(47, 10)
        Me.lk_Okres.Name = "lk_Okres"
        Me.lk_Okres.Size = New System.Drawing.Size(45, 13)
        Me.lk_Okres.TabIndex = 1
        Me.lk_Okres.TabStop = True
        Me.lk_Okres.Text = "Wybierz"
        '
        'lb_Dokument
        '
        Me.lb_Dokument.AutoSize = True
        Me.lb_Dokument.Location = New System.Drawing.Point(98, 10)
        Me.lb_Dokument.Name = "lb_Dokument"
        Me.lb_Dokument.Size = New System.Drawing.Size(99, 13)
        Me.lb_Dokument.TabIndex = 2
        Me.lb_Dokument.Text = "Typy Dokumentów:"
        Me.lb_Dokument.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lb_Dokument.Visible = False
        '
        'lk_Dokument
        '
        Me.lk_Dokument.AutoSize = True
        Me.lk_Dokument.LinkColor = System.Drawing.Color.Black
        Me.lk_Dokument.Location = New System.Drawing.Point(203, 10)
        Me.lk_Dokument.Name = "lk_Dokument"
        Me.lk_Dokument.Size = New System.Drawing.Size(45, 13)
        Me.lk_Dokument.TabIndex = 3
        Me.lk_Dokument.TabStop = True
        Me.lk_Dokument.Text = "Wybierz"
        Me.lk_Dokument.Visible = False
        '
        'lb_ZgodaWysylka
        '
        Me.lb_ZgodaWysylka.AutoSize = True
        Me.lb_ZgodaWysylka.Location = New System.Drawing.Point(254, 10)
        Me.lb_ZgodaWysylka.Name = "lb_ZgodaWysylka"
        Me.lb_ZgodaWysylka.Size = New System.Drawing.Size(98, 13)
        Me.lb_ZgodaWysylka.TabIndex = 4
        Me.lb_ZgodaWysylka.Text = "Zgoda na wysyłkę:"
        Me.lb_ZgodaWysylka.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_ZgodaWysylka
        '
        Me.lk_ZgodaWysylka.AutoSize = True
        Me.lk_ZgodaWysylka.LinkColor = System.Drawing.Color.Black
        Me.lk_ZgodaWysylka.Location = New System.Drawing.Point(358, 10)
        Me.lk_ZgodaWysylka.Name = "lk_ZgodaWysylka"
        Me.lk_ZgodaWysylka.Size = New System.Drawing.Size(45, 13)
        Me.lk_ZgodaWysylka.TabIndex = 5
        Me.lk_ZgodaWysylka.TabStop = True
        Me.lk_ZgodaWysylka.Text = "Wybierz"
        '
        'lb_Magazyn
        '
        Me.lb_Magazyn.AutoSize = True
        Me.lb_Magazyn.Location = New System.Drawing.Point(409, 10)
        Me.lb_Magazyn.Name = "lb_Magazyn"
        Me.lb_Magazyn.Size = New System.Drawing.Size(53, 13)
        Me.lb_Magazyn.TabIndex = 6
        Me.lb_Magazyn.Text = "Magazyn:"
        Me.lb_Magazyn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Magazyn
        '
        Me.lk_Magazyn.AutoSize = True
        Me.lk_Magazyn.LinkColor = System.Drawing.Color.Black
        Me.lk_Magazyn.Location = New System.Drawing.Point(468, 10)
        Me.lk_Magazyn.Name = "lk_Magazyn"
        Me.lk_Magazyn.Size = New System.Drawing.Size(45, 13)
        Me.lk_Magazyn.TabIndex = 7
        Me.lk_Magazyn.TabStop = True
        Me.lk_Magazyn.Text = "Wybierz"
        '
        'lb_Wyslane
        '
        Me.lb_Wyslane.AutoSize = True
        Me.lb_Wyslane.Location = New System.Drawing.Point(519, 10)
        Me.lb_Wyslane.Name = "lb_Wyslane"
        Me.lb_Wyslane.Size = New System.Drawing.Size(133, 13)
        Me.lb_Wyslane.TabIndex = 8
        Me.lb_Wyslane.Text = "Dokumenty status wysyłki:"
        Me.lb_Wyslane.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Wyslane
        '
        Me.lk_Wyslane.AutoSize = True
        Me.lk_Wyslane.LinkColor = System.Drawing.Color.Black
        Me.lk_Wyslane.Location = New System.Drawing.Point(658, 10)
        Me.lk_Wyslane.Name = "lk_Wyslane"
        Me.lk_Wyslane.Size = New System.Drawing.Size(45, 13)
        Me.lk_Wyslane.TabIndex = 9
        Me.lk_Wyslane.TabStop = True
        Me.lk_Wyslane.Text = "Wybierz"
        '
        'lb_Naleznosci
        '
        Me.lb_Naleznosci.AutoSize = True
        Me.lb_Naleznosci.Location = New System.Drawing.Point(709, 10)
        Me.lb_Naleznosci.Name = "lb_Naleznosci"
        Me.lb_Naleznosci.Size = New System.Drawing.Size(62, 13)
        Me.lb_Naleznosci.TabIndex = 10
        Me.lb_Naleznosci.Text = "Należności:"
        Me.lb_Naleznosci.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lb_Naleznosci.Visible = False
        '
        'lk_Naleznosci
        '
        Me.lk_Naleznosci.AutoSize = True
        Me.lk_Naleznosci.LinkColor = System.Drawing.Color.Black
        Me.lk_Naleznosci.Location = New System.Drawing.Point(777, 10)
        Me.lk_Naleznosci.Name = "lk_Naleznosci"
        Me.lk_Naleznosci.Size = New System.Drawing.Size(45, 13)
        Me.lk_Naleznosci.TabIndex = 11
        Me.lk_Naleznosci.TabStop = True
        Me.lk_Naleznosci.Text = "Wybierz"
        Me.lk_Naleznosci.Visible = False
        '
        'lb_Flaga
        '
        Me.lb_Flaga.AutoSize = True
        Me.lb_Flaga.Location = New System.Drawing.Point(828, 10)
        Me.lb_Flaga.Name = "lb_Flaga"
        Me.lb_Flaga.Size = New System.Drawing.Size(36, 13)
        Me.lb_Flaga.TabIndex = 12
        Me.lb_Flaga.Text = "Flaga:"
        Me.lb_Flaga.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Flaga
        '
        Me.lk_Flaga.AutoSize = True
        Me.lk_Flaga.LinkColor = System.Drawing.Color.Black
        Me.lk_Flaga.Location = New System.Drawing.Point(870, 10)
        Me.lk_Flaga.Name = "lk_Flaga"
        Me.lk_Flaga.Size = New System.Drawing.Size(45, 13)
        Me.lk_Flaga.TabIndex = 13
        Me.lk_Flaga.TabStop = True
        Me.lk_Flaga.Text = "Wybierz"
        '
        'lb_sposob
        '
        Me.lb_sposob.AutoSize = True
        Me.lb_sposob.Location = New System.Drawing.Point(921, 10)
        Me.lb_sposob.Name = "lb_sposob"
        Me.lb_sposob.Size = New System.Drawing.Size(75, 13)
        Me.lb_sposob.TabIndex = 14
        Me.lb_sposob.Text = "Wyświetlanie: "
        Me.lb_sposob.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_sposob
        '
        Me.lk_sposob.AutoSize = True
        Me.lk_sposob.LinkColor = System.Drawing.Color.Black
        Me.lk_sposob.Location = New System.Drawing.Point(1002, 10)
        Me.lk_sposob.Name = "lk_sposob"
        Me.lk_sposob.Size = New System.Drawing.Size(45, 13)
        Me.lk_sposob.TabIndex = 15
        Me.lk_sposob.TabStop = True
        Me.lk_sposob.Text = "Wybierz"
        '
        'lb_KSeF
        '
        Me.lb_KSeF.AutoSize = True
        Me.lb_KSeF.Location = New System.Drawing.Point(1053, 10)
        Me.lb_KSeF.Name = "lb_KSeF"
        Me.lb_KSeF.Size = New System.Drawing.Size(39, 13)
        Me.lb_KSeF.TabIndex = 16
        Me.lb_KSeF.Text = "KSeF: "
        Me.lb_KSeF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_KSeF
        '
        Me.lk_KSeF.AutoSize = True
        Me.lk_KSeF.LinkColor = System.Drawing.Color.Black
        Me.lk_KSeF.Location = New System.Drawing.Point(1098, 10)
        Me.lk_KSeF.Name = "lk_KSeF"
        Me.lk_KSeF.Size = New System.Drawing.Size(45, 13)
        Me.lk_KSeF.TabIndex = 17
        Me.lk_KSeF.TabStop = True
        Me.lk_KSeF.Text = "Wybierz"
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
        Me.PanelF8.Size = New System.Drawing.Size(1153, 39)
        Me.PanelF8.TabIndex = 1
        Me.PanelF8.Visible = False
        '
        'bt_F8_Czysc
        '
        Me.bt_F8_Czysc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Czysc.Location = New System.Drawing.Point(988, 7)
        Me.bt_F8_Czysc.Name = "bt_F8_Czysc"
        Me.bt_F8_Czysc.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Czysc.TabIndex = 9
        Me.bt_F8_Czysc.Text = "&Czyść"
        Me.bt_F8_Czysc.UseVisualStyleBackColor = True
        '
        'bt_F8_Zamknij
        '
        Me.bt_F8_Zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Zamknij.Location = New System.Drawing.Point(1069, 7)
        Me.bt_F8_Zamknij.Name = "bt_F8_Zamknij"
        Me.bt_F8_Zamknij.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Zamknij.TabIndex = 8
        Me.bt_F8_Zamknij.Text = "&Zamknij"
        Me.bt_F8_Zamknij.UseVisualStyleBackColor = True
        '
        'bt_F8_OK
        '
        Me.bt_F8_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_OK.Location = New System.Drawing.Point(907, 7)
        Me.bt_F8_OK.Name = "bt_F8_OK"
        Me.bt_F8_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_OK.TabIndex = 7
        Me.bt_F8_OK.Text = "&Wybierz"
        Me.bt_F8_OK.UseVisualStyleBackColor = True
        '
        'tx_F8
        '
        Me.tx_F8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_F8.Location = New System.Drawing.Point(35, 9)
        Me.tx_F8.Name = "tx_F8"
        Me.tx_F8.Size = New System.Drawing.Size(866, 20)
        Me.tx_F8.TabIndex = 6
        '
        'lb_Wybierz
        '
        Me.lb_Wybierz.AutoSize = True
        Me.lb_Wybierz.Location = New System.Drawing.Point(3, 12)
        Me.lb_Wybierz.Name = "lb_Wybierz"
        Me.lb_Wybierz.Size = New System.Drawing.Size(26, 13)
        Me.lb_Wybierz.TabIndex = 5
        Me.lb_Wybierz.Text = "Filtr:"
        '
        'PanelDown
        '
        Me.PanelDown.Controls.Add(Me.lk_ZaznaczDok)
        Me.PanelDown.Controls.Add(Me.lk_Odswiez)
        Me.PanelDown.Controls.Add(Me.bt_Anuluj)
        Me.PanelDown.Controls.Add(Me.bt_Ok)
        Me.PanelDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDown.Location = New System.Drawing.Point(0, 604)
        Me.PanelDown.Name = "PanelDown"
        Me.PanelDown.Size = New System.Drawing.Size(1153, 44)
        Me.PanelDown.TabIndex = 2
        '
        'lk_ZaznaczDok
        '
        Me.lk_ZaznaczDok.AutoSize = True
        Me.lk_ZaznaczDok.LinkColor = System.Drawing.Color.Black
        Me.lk_ZaznaczDok.Location = New System.Drawing.Point(12, 16)
        Me.lk_ZaznaczDok.Name = "lk_ZaznaczDok"
        Me.lk_ZaznaczDok.Size = New System.Drawing.Size(105, 13)
        Me.lk_ZaznaczDok.TabIndex = 3
        Me.lk_ZaznaczDok.TabStop = True
        Me.lk_ZaznaczDok.Text = "Zaznacz Dokumenty"
        '
        'lk_Odswiez
        '
        Me.lk_Odswiez.AutoSize = True
        Me.lk_Odswiez.LinkColor = System.Drawing.Color.Black
        Me.lk_Odswiez.Location = New System.Drawing.Point(150, 16)
        Me.lk_Odswiez.Name = "lk_Odswiez"
        Me.lk_Odswiez.Size = New System.Drawing.Size(47, 13)
        Me.lk_Odswiez.TabIndex = 2
        Me.lk_Odswiez.TabStop = True
        Me.lk_Odswiez.Text = "Odśwież"
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = My.Resources.Resources.Cancel_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(1012, 6)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(94, 32)
        Me.bt_Anuluj.TabIndex = 1
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_Ok
        '
        Me.bt_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Ok.Image = My.Resources.Resources.Check_16x16
        Me.bt_Ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ok.Location = New System.Drawing.Point(888, 6)
        Me.bt_Ok.Name = "bt_Ok"
        Me.bt_Ok.Size = New System.Drawing.Size(94, 32)
        Me.bt_Ok.TabIndex = 0
        Me.bt_Ok.Text = "&OK"
        Me.bt_Ok.UseVisualStyleBackColor = True
        '
        'dgv_dok
        '
        Me.dgv_dok.AllowUserToAddRows = False
        Me.dgv_dok.AllowUserToDeleteRows = False
        Me.dgv_dok.AllowUserToOrderColumns = True
        Me.dgv_dok.AllowUserToResizeRows = False
        Me.dgv_dok.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_dok.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle26
        Me.dgv_dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok.ContextMenuStrip = Me.CMnu_Zaznacz
        Me.dgv_dok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_dok.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_dok.Location = New System.Drawing.Point(3, 3)
        Me.dgv_dok.Name = "dgv_dok"
        Me.dgv_dok.ReadOnly = True
        Me.dgv_dok.RowHeadersVisible = False
        Me.dgv_dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok.Size = New System.Drawing.Size(1147, 244)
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
        'SplCont1
        '
        Me.SplCont1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCont1.Location = New System.Drawing.Point(0, 62)
        Me.SplCont1.Name = "SplCont1"
        Me.SplCont1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplCont1.Panel1
        '
        Me.SplCont1.Panel1.Controls.Add(Me.dgv_kh)
        Me.SplCont1.Panel1.Controls.Add(Me.PanelKhOdswiez)
        Me.SplCont1.Panel1.Padding = New System.Windows.Forms.Padding(3)
        '
        'SplCont1.Panel2
        '
        Me.SplCont1.Panel2.Controls.Add(Me.dgv_dok)
        Me.SplCont1.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.SplCont1.Size = New System.Drawing.Size(1153, 542)
        Me.SplCont1.SplitterDistance = 288
        Me.SplCont1.TabIndex = 3
        '
        'dgv_kh
        '
        Me.dgv_kh.AllowUserToAddRows = False
        Me.dgv_kh.AllowUserToDeleteRows = False
        Me.dgv_kh.AllowUserToOrderColumns = True
        Me.dgv_kh.AllowUserToResizeRows = False
        Me.dgv_kh.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_kh.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.dgv_kh.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_kh.ContextMenuStrip = Me.CMnu_ZaznaczKh
        Me.dgv_kh.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_kh.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_kh.Location = New System.Drawing.Point(3, 3)
        Me.dgv_kh.Name = "dgv_kh"
        Me.dgv_kh.ReadOnly = True
        Me.dgv_kh.RowHeadersVisible = False
        Me.dgv_kh.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_kh.Size = New System.Drawing.Size(1147, 251)
        Me.dgv_kh.TabIndex = 0
        '
        'CMnu_ZaznaczKh
        '
        Me.CMnu_ZaznaczKh.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZaznaczWszystkieToolStripMenuItemKh, Me.OdznaczWszystkieToolStripMenuItemKh, Me.ToolStripSeparator3, Me.OdwrocZaznacznieToolStripMenuItemKh, Me.ToolStripSeparator4, Me.WybierzZaznaczoneToolStripMenuItemKh})
        Me.CMnu_ZaznaczKh.Name = "CMnu_Zaznacz"
        Me.CMnu_ZaznaczKh.Size = New System.Drawing.Size(180, 104)
        '
        'ZaznaczWszystkieToolStripMenuItemKh
        '
        Me.ZaznaczWszystkieToolStripMenuItemKh.Name = "ZaznaczWszystkieToolStripMenuItemKh"
        Me.ZaznaczWszystkieToolStripMenuItemKh.Size = New System.Drawing.Size(179, 22)
        Me.ZaznaczWszystkieToolStripMenuItemKh.Text = "&Zaznacz Wszystkie"
        '
        'OdznaczWszystkieToolStripMenuItemKh
        '
        Me.OdznaczWszystkieToolStripMenuItemKh.Name = "OdznaczWszystkieToolStripMenuItemKh"
        Me.OdznaczWszystkieToolStripMenuItemKh.Size = New System.Drawing.Size(179, 22)
        Me.OdznaczWszystkieToolStripMenuItemKh.Text = "&Odznacz Wszystkie"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(176, 6)
        '
        'OdwrocZaznacznieToolStripMenuItemKh
        '
        Me.OdwrocZaznacznieToolStripMenuItemKh.Name = "OdwrocZaznacznieToolStripMenuItemKh"
        Me.OdwrocZaznacznieToolStripMenuItemKh.Size = New System.Drawing.Size(179, 22)
        Me.OdwrocZaznacznieToolStripMenuItemKh.Text = "Odw&róć zaznacznie"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(176, 6)
        '
        'WybierzZaznaczoneToolStripMenuItemKh
        '
        Me.WybierzZaznaczoneToolStripMenuItemKh.Name = "WybierzZaznaczoneToolStripMenuItemKh"
        Me.WybierzZaznaczoneToolStripMenuItemKh.Size = New System.Drawing.Size(179, 22)
        Me.WybierzZaznaczoneToolStripMenuItemKh.Text = "Wybierz z&aznaczone"
        '
        'PanelKhOdswiez
        '
        Me.PanelKhOdswiez.Controls.Add(Me.lk_ZaznaczKh)
        Me.PanelKhOdswiez.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelKhOdswiez.Location = New System.Drawing.Point(3, 254)
        Me.PanelKhOdswiez.Name = "PanelKhOdswiez"
        Me.PanelKhOdswiez.Size = New System.Drawing.Size(1147, 31)
        Me.PanelKhOdswiez.TabIndex = 1
        '
        'lk_ZaznaczKh
        '
        Me.lk_ZaznaczKh.AutoSize = True
        Me.lk_ZaznaczKh.LinkColor = System.Drawing.Color.Black
        Me.lk_ZaznaczKh.Location = New System.Drawing.Point(9, 9)
        Me.lk_ZaznaczKh.Name = "lk_ZaznaczKh"
        Me.lk_ZaznaczKh.Size = New System.Drawing.Size(117, 13)
        Me.lk_ZaznaczKh.TabIndex = 4
        Me.lk_ZaznaczKh.TabStop = True
        Me.lk_ZaznaczKh.Text = "Zaznacz Kontrahentów"
        '
        'fm_WyborPozycjiDodanie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(1153, 648)
        Me.Controls.Add(Me.SplCont1)
        Me.Controls.Add(Me.PanelF8)
        Me.Controls.Add(Me.PanelMenu)
        Me.Controls.Add(Me.PanelDown)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1024, 600)
        Me.Name = "fm_WyborPozycjiDodanie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wybierz dokumenty"
        Me.PanelMenu.ResumeLayout(False)
        Me.PanelMenu.PerformLayout()
        Me.PanelF8.ResumeLayout(False)
        Me.PanelF8.PerformLayout()
        Me.PanelDown.ResumeLayout(False)
        Me.PanelDown.PerformLayout()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_Zaznacz.ResumeLayout(False)
        Me.SplCont1.Panel1.ResumeLayout(False)
        Me.SplCont1.Panel2.ResumeLayout(False)
        CType(Me.SplCont1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplCont1.ResumeLayout(False)
        CType(Me.dgv_kh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_ZaznaczKh.ResumeLayout(False)
        Me.PanelKhOdswiez.ResumeLayout(False)
        Me.PanelKhOdswiez.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelMenu As FlowLayoutPanel
    Friend WithEvents PanelF8 As Panel
    Friend WithEvents PanelDown As Panel
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents bt_Ok As Button
    Friend WithEvents lb_Okres As Label
    Friend WithEvents lk_Okres As LinkLabel
    Friend WithEvents lb_Dokument As Label
    Friend WithEvents lk_Dokument As LinkLabel
    Friend WithEvents lb_ZgodaWysylka As Label
    Friend WithEvents lk_ZgodaWysylka As LinkLabel
    Friend WithEvents lb_Magazyn As Label
    Friend WithEvents lk_Magazyn As LinkLabel
    Friend WithEvents lb_Wyslane As Label
    Friend WithEvents lk_Wyslane As LinkLabel
    Friend WithEvents dgv_dok As DataGridView
    Friend WithEvents lb_Naleznosci As Label
    Friend WithEvents lk_Naleznosci As LinkLabel
    Friend WithEvents bt_F8_Czysc As Button
    Friend WithEvents bt_F8_Zamknij As Button
    Friend WithEvents bt_F8_OK As Button
    Friend WithEvents tx_F8 As TextBox
    Friend WithEvents lb_Wybierz As Label
    Friend WithEvents lk_Odswiez As LinkLabel
    Friend WithEvents lk_ZaznaczDok As LinkLabel
    Friend WithEvents CMnu_Zaznacz As ContextMenuStrip
    Friend WithEvents ZaznaczWszystkieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents OdznaczWszystkieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OdwrocZaznacznieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lb_Flaga As Label
    Friend WithEvents lk_Flaga As LinkLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents WybierzZaznaczoneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SplCont1 As SplitContainer
    Friend WithEvents dgv_kh As DataGridView
    Friend WithEvents lb_sposob As Label
    Friend WithEvents lk_sposob As LinkLabel
    Friend WithEvents CMnu_ZaznaczKh As ContextMenuStrip
    Friend WithEvents ZaznaczWszystkieToolStripMenuItemKh As ToolStripMenuItem
    Friend WithEvents OdznaczWszystkieToolStripMenuItemKh As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents OdwrocZaznacznieToolStripMenuItemKh As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents WybierzZaznaczoneToolStripMenuItemKh As ToolStripMenuItem
    Friend WithEvents PanelKhOdswiez As Panel
    Friend WithEvents lk_ZaznaczKh As LinkLabel
    Friend WithEvents lb_KSeF As Label
    Friend WithEvents lk_KSeF As LinkLabel
End Class
