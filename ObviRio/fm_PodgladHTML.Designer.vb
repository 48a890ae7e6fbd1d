<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_PodgladHTML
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_PodgladHTML))
        Me.ie_web = New System.Windows.Forms.WebBrowser()
        Me.MnuTag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.bt_Bold = New System.Windows.Forms.ToolStripButton()
        Me.bt_Italic = New System.Windows.Forms.ToolStripButton()
        Me.bt_Underline = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.bt_left = New System.Windows.Forms.ToolStripButton()
        Me.bt_Center = New System.Windows.Forms.ToolStripButton()
        Me.bt_Right = New System.Windows.Forms.ToolStripButton()
        Me.bt_JustFull = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.bt_InsertLink = New System.Windows.Forms.ToolStripButton()
        Me.bt_InsertImageEncode = New System.Windows.Forms.ToolStripButton()
        Me.bt_InsertImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmb_FontName = New System.Windows.Forms.ToolStripComboBox()
        Me.cmb_FontSize = New System.Windows.Forms.ToolStripComboBox()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.lb_txt = New System.Windows.Forms.Label()
        Me.lb_txt2 = New System.Windows.Forms.Label()
        Me.MenuTagRALSAZA = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuTagOpisFaktury = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuTagKopiuj = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTagWklej = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelPodglad = New System.Windows.Forms.Panel()
        Me.PanelDown = New System.Windows.Forms.Panel()
        Me.PanelFile = New System.Windows.Forms.Panel()
        Me.dgvFile = New System.Windows.Forms.DataGridView()
        Me.bt_PlikUsun = New System.Windows.Forms.Button()
        Me.bt_PlikDodaj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelFileCh = New System.Windows.Forms.Panel()
        Me.ch_ZalczPliki = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuTagRALSAZA.SuspendLayout()
        Me.PanelPodglad.SuspendLayout()
        Me.PanelDown.SuspendLayout()
        Me.PanelFile.SuspendLayout()
        CType(Me.dgvFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelFileCh.SuspendLayout()
        Me.SuspendLayout()
        '
        'ie_web
        '
        Me.ie_web.ContextMenuStrip = Me.MnuTag
        Me.ie_web.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ie_web.IsWebBrowserContextMenuEnabled = False
        Me.ie_web.Location = New System.Drawing.Point(0, 0)
        Me.ie_web.MinimumSize = New System.Drawing.Size(20, 20)
        Me.ie_web.Name = "ie_web"
        Me.ie_web.Size = New System.Drawing.Size(1093, 477)
        Me.ie_web.TabIndex = 0
        Me.ie_web.WebBrowserShortcutsEnabled = False
        '
        'MnuTag
        '
        Me.MnuTag.Name = "MnuTag"
        Me.MnuTag.Size = New System.Drawing.Size(61, 4)
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = My.Resources.Resources.Delete_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(983, 16)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(92, 30)
        Me.bt_Anuluj.TabIndex = 3
        Me.bt_Anuluj.Text = "&Zamknij"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bt_Bold, Me.bt_Italic, Me.bt_Underline, Me.ToolStripSeparator1, Me.bt_left, Me.bt_Center, Me.bt_Right, Me.bt_JustFull, Me.ToolStripSeparator2, Me.bt_InsertLink, Me.bt_InsertImageEncode, Me.bt_InsertImage, Me.ToolStripSeparator3, Me.cmb_FontName, Me.cmb_FontSize})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1093, 25)
        Me.ToolStrip1.TabIndex = 13
        Me.ToolStrip1.Text = "ToolStrip1"
        Me.ToolStrip1.Visible = False
        '
        'bt_Bold
        '
        Me.bt_Bold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_Bold.Image = CType(resources.GetObject("bt_Bold.Image"), System.Drawing.Image)
        Me.bt_Bold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_Bold.Name = "bt_Bold"
        Me.bt_Bold.Size = New System.Drawing.Size(23, 22)
        Me.bt_Bold.Text = "ToolStripButton1"
        Me.bt_Bold.ToolTipText = "Bold"
        '
        'bt_Italic
        '
        Me.bt_Italic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_Italic.Image = CType(resources.GetObject("bt_Italic.Image"), System.Drawing.Image)
        Me.bt_Italic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_Italic.Name = "bt_Italic"
        Me.bt_Italic.Size = New System.Drawing.Size(23, 22)
        Me.bt_Italic.Text = "ToolStripButton2"
        Me.bt_Italic.ToolTipText = "Italic"
        '
        'bt_Underline
        '
        Me.bt_Underline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_Underline.Image = CType(resources.GetObject("bt_Underline.Image"), System.Drawing.Image)
        Me.bt_Underline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_Underline.Name = "bt_Underline"
        Me.bt_Underline.Size = New System.Drawing.Size(23, 22)
        Me.bt_Underline.Text = "ToolStripButton3"
        Me.bt_Underline.ToolTipText = "Podkreślenie"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'bt_left
        '
        Me.bt_left.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_left.Image = CType(resources.GetObject("bt_left.Image"), System.Drawing.Image)
        Me.bt_left.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_left.Name = "bt_left"
        Me.bt_left.Size = New System.Drawing.Size(23, 22)
        Me.bt_left.Text = "ToolStripButton4"
        Me.bt_left.ToolTipText = "Do Lewa"
        '
        'bt_Center
        '
        Me.bt_Center.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_Center.Image = CType(resources.GetObject("bt_Center.Image"), System.Drawing.Image)
        Me.bt_Center.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_Center.Name = "bt_Center"
        Me.bt_Center.Size = New System.Drawing.Size(23, 22)
        Me.bt_Center.Text = "ToolStripButton5"
        Me.bt_Center.ToolTipText = "Wyśrodkuj"
        '
        'bt_Right
        '
        Me.bt_Right.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_Right.Image = CType(resources.GetObject("bt_Right.Image"), System.Drawing.Image)
        Me.bt_Right.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_Right.Name = "bt_Right"
        Me.bt_Right.Size = New System.Drawing.Size(23, 22)
        Me.bt_Right.Text = "ToolStripButton6"
        Me.bt_Right.ToolTipText = "Do Prawa"
        '
        'bt_JustFull
        '
        Me.bt_JustFull.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_JustFull.Image = CType(resources.GetObject("bt_JustFull.Image"), System.Drawing.Image)
        Me.bt_JustFull.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_JustFull.Name = "bt_JustFull"
        Me.bt_JustFull.Size = New System.Drawing.Size(23, 22)
        Me.bt_JustFull.Text = "ToolStripButton1"
        Me.bt_JustFull.ToolTipText = "Justify"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'bt_InsertLink
        '
        Me.bt_InsertLink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_InsertLink.Image = CType(resources.GetObject("bt_InsertLink.Image"), System.Drawing.Image)
        Me.bt_InsertLink.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_InsertLink.Name = "bt_InsertLink"
        Me.bt_InsertLink.Size = New System.Drawing.Size(23, 22)
        Me.bt_InsertLink.Text = "Wstaw Link"
        Me.bt_InsertLink.ToolTipText = "Wstaw Link"
        '
        'bt_InsertImageEncode
        '
        Me.bt_InsertImageEncode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_InsertImageEncode.Image = CType(resources.GetObject("bt_InsertImageEncode.Image"), System.Drawing.Image)
        Me.bt_InsertImageEncode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_InsertImageEncode.Name = "bt_InsertImageEncode"
        Me.bt_InsertImageEncode.Size = New System.Drawing.Size(23, 22)
        Me.bt_InsertImageEncode.Text = "Wstaw Obraz osadzony"
        '
        'bt_InsertImage
        '
        Me.bt_InsertImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_InsertImage.Image = CType(resources.GetObject("bt_InsertImage.Image"), System.Drawing.Image)
        Me.bt_InsertImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_InsertImage.Name = "bt_InsertImage"
        Me.bt_InsertImage.Size = New System.Drawing.Size(23, 22)
        Me.bt_InsertImage.Text = "ToolStripButton1"
        Me.bt_InsertImage.ToolTipText = "Wstaw Obraz"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'cmb_FontName
        '
        Me.cmb_FontName.Name = "cmb_FontName"
        Me.cmb_FontName.Size = New System.Drawing.Size(150, 25)
        '
        'cmb_FontSize
        '
        Me.cmb_FontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FontSize.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7"})
        Me.cmb_FontSize.Name = "cmb_FontSize"
        Me.cmb_FontSize.Size = New System.Drawing.Size(75, 25)
        '
        'Timer
        '
        Me.Timer.Interval = 200
        '
        'bt_OK
        '
        Me.bt_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_OK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_OK.Image = My.Resources.Resources.Check_16x16
        Me.bt_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_OK.Location = New System.Drawing.Point(858, 16)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(92, 30)
        Me.bt_OK.TabIndex = 2
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'lb_txt
        '
        Me.lb_txt.AutoSize = True
        Me.lb_txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_txt.Location = New System.Drawing.Point(12, 10)
        Me.lb_txt.Name = "lb_txt"
        Me.lb_txt.Size = New System.Drawing.Size(54, 13)
        Me.lb_txt.TabIndex = 0
        Me.lb_txt.Text = "Uwaga !"
        '
        'lb_txt2
        '
        Me.lb_txt2.AutoSize = True
        Me.lb_txt2.Location = New System.Drawing.Point(12, 25)
        Me.lb_txt2.Name = "lb_txt2"
        Me.lb_txt2.Size = New System.Drawing.Size(388, 13)
        Me.lb_txt2.TabIndex = 1
        Me.lb_txt2.Text = "Klawisz Enter - tworzy nowy akapit, Klawisz Shift+Enter - przechodzi do nowej lini" &
    "i"
        '
        'MenuTagRALSAZA
        '
        Me.MenuTagRALSAZA.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTagOpisFaktury, Me.ToolStripSeparator4, Me.MenuTagKopiuj, Me.MenuTagWklej})
        Me.MenuTagRALSAZA.Name = "MenuTagRALSAZA"
        Me.MenuTagRALSAZA.Size = New System.Drawing.Size(183, 76)
        '
        'MenuTagOpisFaktury
        '
        Me.MenuTagOpisFaktury.Name = "MenuTagOpisFaktury"
        Me.MenuTagOpisFaktury.Size = New System.Drawing.Size(182, 22)
        Me.MenuTagOpisFaktury.Text = "Wstaw: &Opis faktury:"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(179, 6)
        '
        'MenuTagKopiuj
        '
        Me.MenuTagKopiuj.Name = "MenuTagKopiuj"
        Me.MenuTagKopiuj.Size = New System.Drawing.Size(182, 22)
        Me.MenuTagKopiuj.Text = "&Kopiuj"
        '
        'MenuTagWklej
        '
        Me.MenuTagWklej.Name = "MenuTagWklej"
        Me.MenuTagWklej.Size = New System.Drawing.Size(182, 22)
        Me.MenuTagWklej.Text = "&Wklej"
        '
        'PanelPodglad
        '
        Me.PanelPodglad.Controls.Add(Me.ie_web)
        Me.PanelPodglad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPodglad.Location = New System.Drawing.Point(0, 25)
        Me.PanelPodglad.Name = "PanelPodglad"
        Me.PanelPodglad.Size = New System.Drawing.Size(1093, 477)
        Me.PanelPodglad.TabIndex = 0
        '
        'PanelDown
        '
        Me.PanelDown.BackColor = System.Drawing.SystemColors.Window
        Me.PanelDown.Controls.Add(Me.bt_Anuluj)
        Me.PanelDown.Controls.Add(Me.bt_OK)
        Me.PanelDown.Controls.Add(Me.lb_txt2)
        Me.PanelDown.Controls.Add(Me.lb_txt)
        Me.PanelDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDown.Location = New System.Drawing.Point(0, 606)
        Me.PanelDown.Name = "PanelDown"
        Me.PanelDown.Size = New System.Drawing.Size(1093, 59)
        Me.PanelDown.TabIndex = 2
        '
        'PanelFile
        '
        Me.PanelFile.BackColor = System.Drawing.SystemColors.Window
        Me.PanelFile.Controls.Add(Me.dgvFile)
        Me.PanelFile.Controls.Add(Me.bt_PlikUsun)
        Me.PanelFile.Controls.Add(Me.bt_PlikDodaj)
        Me.PanelFile.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFile.Location = New System.Drawing.Point(0, 526)
        Me.PanelFile.Name = "PanelFile"
        Me.PanelFile.Size = New System.Drawing.Size(1093, 80)
        Me.PanelFile.TabIndex = 1
        Me.PanelFile.Visible = False
        '
        'dgvFile
        '
        Me.dgvFile.AllowUserToAddRows = False
        Me.dgvFile.AllowUserToDeleteRows = False
        Me.dgvFile.AllowUserToResizeColumns = False
        Me.dgvFile.AllowUserToResizeRows = False
        Me.dgvFile.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFile.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvFile.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvFile.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFile.ColumnHeadersVisible = False
        Me.dgvFile.Location = New System.Drawing.Point(6, 6)
        Me.dgvFile.Name = "dgvFile"
        Me.dgvFile.ReadOnly = True
        Me.dgvFile.RowHeadersVisible = False
        Me.dgvFile.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvFile.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFile.Size = New System.Drawing.Size(1036, 68)
        Me.dgvFile.TabIndex = 1
        '
        'bt_PlikUsun
        '
        Me.bt_PlikUsun.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_PlikUsun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_PlikUsun.Location = New System.Drawing.Point(1050, 45)
        Me.bt_PlikUsun.Name = "bt_PlikUsun"
        Me.bt_PlikUsun.Size = New System.Drawing.Size(25, 25)
        Me.bt_PlikUsun.TabIndex = 3
        Me.bt_PlikUsun.UseVisualStyleBackColor = True
        '
        'bt_PlikDodaj
        '
        Me.bt_PlikDodaj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_PlikDodaj.Image = My.Resources.Resources.Add_16x16
        Me.bt_PlikDodaj.Location = New System.Drawing.Point(1050, 11)
        Me.bt_PlikDodaj.Name = "bt_PlikDodaj"
        Me.bt_PlikDodaj.Size = New System.Drawing.Size(25, 25)
        Me.bt_PlikDodaj.TabIndex = 2
        Me.bt_PlikDodaj.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'PanelFileCh
        '
        Me.PanelFileCh.BackColor = System.Drawing.SystemColors.Window
        Me.PanelFileCh.Controls.Add(Me.ch_ZalczPliki)
        Me.PanelFileCh.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFileCh.Location = New System.Drawing.Point(0, 502)
        Me.PanelFileCh.Name = "PanelFileCh"
        Me.PanelFileCh.Size = New System.Drawing.Size(1093, 24)
        Me.PanelFileCh.TabIndex = 14
        '
        'ch_ZalczPliki
        '
        Me.ch_ZalczPliki.AutoSize = True
        Me.ch_ZalczPliki.Location = New System.Drawing.Point(6, 4)
        Me.ch_ZalczPliki.Name = "ch_ZalczPliki"
        Me.ch_ZalczPliki.Size = New System.Drawing.Size(193, 17)
        Me.ch_ZalczPliki.TabIndex = 0
        Me.ch_ZalczPliki.Text = "Załącz dodatkowe pliki do wysyłki:"
        Me.ch_ZalczPliki.UseVisualStyleBackColor = True
        '
        'fm_PodgladHTML
        '
        Me.AcceptButton = Me.bt_Anuluj
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(1093, 665)
        Me.Controls.Add(Me.PanelPodglad)
        Me.Controls.Add(Me.PanelFileCh)
        Me.Controls.Add(Me.PanelFile)
        Me.Controls.Add(Me.PanelDown)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_PodgladHTML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Podgląd wiadomości"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuTagRALSAZA.ResumeLayout(False)
        Me.PanelPodglad.ResumeLayout(False)
        Me.PanelDown.ResumeLayout(False)
        Me.PanelDown.PerformLayout()
        Me.PanelFile.ResumeLayout(False)
        CType(Me.dgvFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelFileCh.ResumeLayout(False)
        Me.PanelFileCh.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ie_web As WebBrowser
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents bt_Bold As ToolStripButton
    Friend WithEvents bt_Italic As ToolStripButton
    Friend WithEvents bt_Underline As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents bt_left As ToolStripButton
    Friend WithEvents bt_Center As ToolStripButton
    Friend WithEvents bt_Right As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents bt_InsertLink As ToolStripButton
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents bt_JustFull As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents cmb_FontSize As ToolStripComboBox
    Friend WithEvents cmb_FontName As ToolStripComboBox
    Friend WithEvents bt_OK As Button
    Friend WithEvents MnuTag As ContextMenuStrip
    Friend WithEvents bt_InsertImage As ToolStripButton
    Friend WithEvents lb_txt As Label
    Friend WithEvents lb_txt2 As Label
    Friend WithEvents MenuTagRALSAZA As ContextMenuStrip
    Friend WithEvents MenuTagOpisFaktury As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents MenuTagWklej As ToolStripMenuItem
    Friend WithEvents MenuTagKopiuj As ToolStripMenuItem
    Friend WithEvents PanelPodglad As Panel
    Friend WithEvents PanelDown As Panel
    Friend WithEvents PanelFile As Panel
    Friend WithEvents bt_PlikUsun As Button
    Friend WithEvents bt_PlikDodaj As Button
    Friend WithEvents dgvFile As DataGridView
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents PanelFileCh As Panel
    Friend WithEvents ch_ZalczPliki As CheckBox
    Friend WithEvents bt_InsertImageEncode As ToolStripButton
End Class
