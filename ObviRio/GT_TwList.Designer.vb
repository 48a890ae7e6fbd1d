Partial Class GT_TwList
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PanelMenu = New System.Windows.Forms.FlowLayoutPanel()
        Me.lb_Rodzaj = New System.Windows.Forms.Label()
        Me.lk_Rodzaj = New System.Windows.Forms.LinkLabel()
        Me.lb_typ = New System.Windows.Forms.Label()
        Me.lk_typ = New System.Windows.Forms.LinkLabel()
        Me.lb_Grupa = New System.Windows.Forms.Label()
        Me.lk_Grupa = New System.Windows.Forms.LinkLabel()
        Me.lb_Cecha = New System.Windows.Forms.Label()
        Me.lk_Cecha = New System.Windows.Forms.LinkLabel()
        Me.lb_Flaga = New System.Windows.Forms.Label()
        Me.lk_Flaga = New System.Windows.Forms.LinkLabel()
        Me.PanelF8 = New System.Windows.Forms.Panel()
        Me.bt_F8_Czysc = New System.Windows.Forms.Button()
        Me.bt_F8_Zamknij = New System.Windows.Forms.Button()
        Me.bt_F8_OK = New System.Windows.Forms.Button()
        Me.tx_F8 = New System.Windows.Forms.TextBox()
        Me.lb_Wybierz = New System.Windows.Forms.Label()
        Me.PanelDown = New System.Windows.Forms.Panel()
        Me.lb_IloscTw = New System.Windows.Forms.Label()
        Me.lk_ZaznaczTw = New System.Windows.Forms.LinkLabel()
        Me.lk_Odswiez = New System.Windows.Forms.LinkLabel()
        Me.lb_Tekst = New System.Windows.Forms.Label()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.bt_Ok = New System.Windows.Forms.Button()
        Me.PanelDok = New System.Windows.Forms.Panel()
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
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
        Me.PanelMenu.Controls.Add(Me.lb_Grupa)
        Me.PanelMenu.Controls.Add(Me.lk_Grupa)
        Me.PanelMenu.Controls.Add(Me.lb_Cecha)
        Me.PanelMenu.Controls.Add(Me.lk_Cecha)
        Me.PanelMenu.Controls.Add(Me.lb_Flaga)
        Me.PanelMenu.Controls.Add(Me.lk_Flaga)
        Me.PanelMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMenu.Location = New System.Drawing.Point(0, 0)
        Me.PanelMenu.Name = "PanelMenu"
        Me.PanelMenu.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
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
        Me.lb_Rodzaj.Text = "Towary Rodzaju:"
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
        Me.lb_typ.Text = "Status:"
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
        'lb_Grupa
        '
        Me.lb_Grupa.AutoSize = True
        Me.lb_Grupa.Location = New System.Drawing.Point(254, 10)
        Me.lb_Grupa.Name = "lb_Grupa"
        Me.lb_Grupa.Size = New System.Drawing.Size(53, 13)
        Me.lb_Grupa.TabIndex = 4
        Me.lb_Grupa.Text = "z grupy:"
        Me.lb_Grupa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Grupa
        '
        Me.lk_Grupa.AutoSize = True
        Me.lk_Grupa.LinkColor = System.Drawing.Color.Black
        Me.lk_Grupa.Location = New System.Drawing.Point(313, 10)
        Me.lk_Grupa.Name = "lk_Grupa"
        Me.lk_Grupa.Size = New System.Drawing.Size(45, 13)
        Me.lk_Grupa.TabIndex = 5
        Me.lk_Grupa.TabStop = True
        Me.lk_Grupa.Text = "Wybierz"
        '
        'lb_Cecha
        '
        Me.lb_Cecha.AutoSize = True
        Me.lb_Cecha.Location = New System.Drawing.Point(457, 10)
        Me.lb_Cecha.Name = "lb_Cecha"
        Me.lb_Cecha.Size = New System.Drawing.Size(55, 13)
        Me.lb_Cecha.TabIndex = 6
        Me.lb_Cecha.Text = "z Cechą:"
        Me.lb_Cecha.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Cecha
        '
        Me.lk_Cecha.AutoSize = True
        Me.lk_Cecha.LinkColor = System.Drawing.Color.Black
        Me.lk_Cecha.Location = New System.Drawing.Point(518, 10)
        Me.lk_Cecha.Name = "lk_Cecha"
        Me.lk_Cecha.Size = New System.Drawing.Size(45, 13)
        Me.lk_Cecha.TabIndex = 7
        Me.lk_Cecha.TabStop = True
        Me.lk_Cecha.Text = "Wybierz"
        '
        'lb_Flaga
        '
        Me.lb_Flaga.AutoSize = True
        Me.lb_Flaga.Location = New System.Drawing.Point(600, 10)
        Me.lb_Flaga.Name = "lb_Flaga"
        Me.lb_Flaga.Size = New System.Drawing.Size(36, 13)
        Me.lb_Flaga.TabIndex = 8
        Me.lb_Flaga.Text = "z flagą:"
        Me.lb_Flaga.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_Flaga
        '
        Me.lk_Flaga.AutoSize = True
        Me.lk_Flaga.LinkColor = System.Drawing.Color.Black
        Me.lk_Flaga.Location = New System.Drawing.Point(650, 10)
        Me.lk_Flaga.Name = "lk_Flaga"
        Me.lk_Flaga.Size = New System.Drawing.Size(45, 13)
        Me.lk_Flaga.TabIndex = 9
        Me.lk_Flaga.TabStop = True
        Me.lk_Flaga.Text = "Wybierz"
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
        Me.PanelDown.Controls.Add(Me.lb_IloscTw)
        Me.PanelDown.Controls.Add(Me.lb_Tekst)
        Me.PanelDown.Controls.Add(Me.lk_ZaznaczTw)
        Me.PanelDown.Controls.Add(Me.lk_Odswiez)
        Me.PanelDown.Controls.Add(Me.bt_Anuluj)
        Me.PanelDown.Controls.Add(Me.bt_Ok)
        Me.PanelDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDown.Location = New System.Drawing.Point(0, 622)
        Me.PanelDown.Name = "PanelDown"
        Me.PanelDown.Size = New System.Drawing.Size(1119, 44)
        Me.PanelDown.TabIndex = 1
        '
        'lb_IloscTw
        '
        Me.lb_IloscTw.AutoSize = True
        Me.lb_IloscTw.Location = New System.Drawing.Point(245, 16)
        Me.lb_IloscTw.Name = "lb_IloscTw"
        Me.lb_IloscTw.Size = New System.Drawing.Size(99, 13)
        Me.lb_IloscTw.TabIndex = 4
        Me.lb_IloscTw.Text = "Ilość towarów: "
        Me.lb_IloscTw.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lk_ZaznaczTw
        '
        Me.lk_ZaznaczTw.AutoSize = True
        Me.lk_ZaznaczTw.LinkColor = System.Drawing.Color.Black
        Me.lk_ZaznaczTw.Location = New System.Drawing.Point(12, 16)
        Me.lk_ZaznaczTw.Name = "lk_ZaznaczTw"
        Me.lk_ZaznaczTw.Size = New System.Drawing.Size(105, 13)
        Me.lk_ZaznaczTw.TabIndex = 2
        Me.lk_ZaznaczTw.TabStop = True
        Me.lk_ZaznaczTw.Text = "Zaznacz Towary"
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
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(978, 6)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(94, 32)
        Me.bt_Anuluj.TabIndex = 1
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_Ok
        '
        Me.bt_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ok.Location = New System.Drawing.Point(854, 6)
        Me.bt_Ok.Name = "bt_Ok"
        Me.bt_Ok.Size = New System.Drawing.Size(94, 32)
        Me.bt_Ok.TabIndex = 0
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
        'GT_TwList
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
        Me.MinimumSize = New System.Drawing.Size(800, 400)
        Me.Name = "GT_TwList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lista Towarów"
        Me.PanelMenu.ResumeLayout(False)
        Me.PanelMenu.PerformLayout()
        Me.PanelF8.ResumeLayout(False)
        Me.PanelF8.PerformLayout()
        Me.PanelDown.ResumeLayout(False)
        Me.PanelDown.PerformLayout()
        Me.PanelDok.ResumeLayout(False)
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_Zaznacz.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelMenu As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lb_Rodzaj As System.Windows.Forms.Label
    Friend WithEvents lk_Rodzaj As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_typ As System.Windows.Forms.Label
    Friend WithEvents lk_typ As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Grupa As System.Windows.Forms.Label
    Friend WithEvents lk_Grupa As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Cecha As System.Windows.Forms.Label
    Friend WithEvents lk_Cecha As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Flaga As System.Windows.Forms.Label
    Friend WithEvents lk_Flaga As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Tekst As System.Windows.Forms.Label
    Friend WithEvents PanelF8 As System.Windows.Forms.Panel
    Friend WithEvents bt_F8_Czysc As System.Windows.Forms.Button
    Friend WithEvents bt_F8_Zamknij As System.Windows.Forms.Button
    Friend WithEvents bt_F8_OK As System.Windows.Forms.Button
    Friend WithEvents tx_F8 As System.Windows.Forms.TextBox
    Friend WithEvents lb_Wybierz As System.Windows.Forms.Label
    Friend WithEvents PanelDown As System.Windows.Forms.Panel
    Friend WithEvents lk_ZaznaczTw As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_Odswiez As System.Windows.Forms.LinkLabel
    Friend WithEvents bt_Anuluj As System.Windows.Forms.Button
    Friend WithEvents bt_Ok As System.Windows.Forms.Button
    Friend WithEvents PanelDok As System.Windows.Forms.Panel
    Friend WithEvents dgv_dok As System.Windows.Forms.DataGridView
    Friend WithEvents CMnu_Zaznacz As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ZaznaczWszystkieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdznaczWszystkieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OdwrocZaznacznieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WybierzZaznaczoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lb_IloscTw As Label
    Friend WithEvents ToolTip1 As ToolTip

End Class
