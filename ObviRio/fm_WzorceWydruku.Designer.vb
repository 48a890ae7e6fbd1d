<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_WzorceWydruku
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
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_WzorceWydruku))
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
        Me.lk_Odswiez = New System.Windows.Forms.LinkLabel()
        Me.FlGP = New System.Windows.Forms.FlowLayoutPanel()
        Me.lb_Wzorzec = New System.Windows.Forms.Label()
        Me.lk_Wzorzec = New System.Windows.Forms.LinkLabel()
        Me.lb_Magazyn = New System.Windows.Forms.Label()
        Me.lk_Magazyn = New System.Windows.Forms.LinkLabel()
        Me.lb_CechaKh = New System.Windows.Forms.Label()
        Me.lk_CechaKh = New System.Windows.Forms.LinkLabel()
        Me.lb_Waluta = New System.Windows.Forms.Label()
        Me.lk_Waluta = New System.Windows.Forms.LinkLabel()
        Me.lb_Kategoria = New System.Windows.Forms.Label()
        Me.lk_Kategoria = New System.Windows.Forms.LinkLabel()
        Me.lb_Panstwo = New System.Windows.Forms.Label()
        Me.lk_Panstwo = New System.Windows.Forms.LinkLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.lb_kolejnosc = New System.Windows.Forms.Label()
        Me.lb_KolejnoscWyb = New System.Windows.Forms.Label()
        Me.bt_koniec = New System.Windows.Forms.Button()
        Me.bt_down = New System.Windows.Forms.Button()
        Me.bt_up = New System.Windows.Forms.Button()
        Me.bt_popraw_dok = New System.Windows.Forms.Button()
        Me.bt_usun_dok = New System.Windows.Forms.Button()
        Me.bt_dodaj_dok = New System.Windows.Forms.Button()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlGP.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgv_dok
        '
        Me.dgv_dok.AllowUserToAddRows = False
        Me.dgv_dok.AllowUserToDeleteRows = False
        Me.dgv_dok.AllowUserToResizeRows = False
        Me.dgv_dok.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_dok.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_dok.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.dgv_dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_dok.Location = New System.Drawing.Point(0, 34)
        Me.dgv_dok.Name = "dgv_dok"
        Me.dgv_dok.ReadOnly = True
        Me.dgv_dok.RowHeadersVisible = False
        Me.dgv_dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok.Size = New System.Drawing.Size(1147, 499)
        Me.dgv_dok.TabIndex = 5
        '
        'lk_Odswiez
        '
        Me.lk_Odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_Odswiez.AutoSize = True
        Me.lk_Odswiez.LinkColor = System.Drawing.Color.Black
        Me.lk_Odswiez.Location = New System.Drawing.Point(1184, 34)
        Me.lk_Odswiez.Name = "lk_Odswiez"
        Me.lk_Odswiez.Size = New System.Drawing.Size(47, 13)
        Me.lk_Odswiez.TabIndex = 43
        Me.lk_Odswiez.TabStop = True
        Me.lk_Odswiez.Text = "Odśwież"
        '
        'FlGP
        '
        Me.FlGP.Controls.Add(Me.lb_Wzorzec)
        Me.FlGP.Controls.Add(Me.lk_Wzorzec)
        Me.FlGP.Controls.Add(Me.lb_Magazyn)
        Me.FlGP.Controls.Add(Me.lk_Magazyn)
        Me.FlGP.Controls.Add(Me.lb_CechaKh)
        Me.FlGP.Controls.Add(Me.lk_CechaKh)
        Me.FlGP.Controls.Add(Me.lb_Waluta)
        Me.FlGP.Controls.Add(Me.lk_Waluta)
        Me.FlGP.Controls.Add(Me.lb_Kategoria)
        Me.FlGP.Controls.Add(Me.lk_Kategoria)
        Me.FlGP.Controls.Add(Me.lb_Panstwo)
        Me.FlGP.Controls.Add(Me.lk_Panstwo)
        Me.FlGP.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlGP.Location = New System.Drawing.Point(0, 0)
        Me.FlGP.Name = "FlGP"
        Me.FlGP.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.FlGP.Size = New System.Drawing.Size(1262, 31)
        Me.FlGP.TabIndex = 44
        '
        'lb_Wzorzec
        '
        Me.lb_Wzorzec.AutoSize = True
        Me.lb_Wzorzec.Location = New System.Drawing.Point(3, 10)
        Me.lb_Wzorzec.Name = "lb_Wzorzec"
        Me.lb_Wzorzec.Size = New System.Drawing.Size(89, 13)
        Me.lb_Wzorzec.TabIndex = 2
        Me.lb_Wzorzec.Text = "Typ Dokumentu: "
        '
        'lk_Wzorzec
        '
        Me.lk_Wzorzec.AutoSize = True
        Me.lk_Wzorzec.LinkColor = System.Drawing.Color.Black
        Me.lk_Wzorzec.Location = New System.Drawing.Point(98, 10)
        Me.lk_Wzorzec.Name = "lk_Wzorzec"
        Me.lk_Wzorzec.Size = New System.Drawing.Size(45, 13)
        Me.lk_Wzorzec.TabIndex = 3
        Me.lk_Wzorzec.TabStop = True
        Me.lk_Wzorzec.Text = "Wybierz"
        '
        'lb_Magazyn
        '
        Me.lb_Magazyn.AutoSize = True
        Me.lb_Magazyn.Location = New System.Drawing.Point(149, 10)
        Me.lb_Magazyn.Name = "lb_Magazyn"
        Me.lb_Magazyn.Size = New System.Drawing.Size(53, 13)
        Me.lb_Magazyn.TabIndex = 0
        Me.lb_Magazyn.Text = "Magazyn:"
        '
        'lk_Magazyn
        '
        Me.lk_Magazyn.AutoSize = True
        Me.lk_Magazyn.LinkColor = System.Drawing.Color.Black
        Me.lk_Magazyn.Location = New System.Drawing.Point(208, 10)
        Me.lk_Magazyn.Name = "lk_Magazyn"
        Me.lk_Magazyn.Size = New System.Drawing.Size(45, 13)
        Me.lk_Magazyn.TabIndex = 1
        Me.lk_Magazyn.TabStop = True
        Me.lk_Magazyn.Text = "Wybierz"
        '
        'lb_CechaKh
        '
        Me.lb_CechaKh.AutoSize = True
        Me.lb_CechaKh.Location = New System.Drawing.Point(259, 10)
        Me.lb_CechaKh.Name = "lb_CechaKh"
        Me.lb_CechaKh.Size = New System.Drawing.Size(105, 13)
        Me.lb_CechaKh.TabIndex = 4
        Me.lb_CechaKh.Text = "Cecha Kontrahenta: "
        '
        'lk_CechaKh
        '
        Me.lk_CechaKh.AutoSize = True
        Me.lk_CechaKh.LinkColor = System.Drawing.Color.Black
        Me.lk_CechaKh.Location = New System.Drawing.Point(370, 10)
        Me.lk_CechaKh.Name = "lk_CechaKh"
        Me.lk_CechaKh.Size = New System.Drawing.Size(45, 13)
        Me.lk_CechaKh.TabIndex = 5
        Me.lk_CechaKh.TabStop = True
        Me.lk_CechaKh.Text = "Wybierz"
        '
        'lb_Waluta
        '
        Me.lb_Waluta.AutoSize = True
        Me.lb_Waluta.Location = New System.Drawing.Point(421, 10)
        Me.lb_Waluta.Name = "lb_Waluta"
        Me.lb_Waluta.Size = New System.Drawing.Size(103, 13)
        Me.lb_Waluta.TabIndex = 6
        Me.lb_Waluta.Text = "Waluta dokumentu: "
        '
        'lk_Waluta
        '
        Me.lk_Waluta.AutoSize = True
        Me.lk_Waluta.LinkColor = System.Drawing.Color.Black
        Me.lk_Waluta.Location = New System.Drawing.Point(530, 10)
        Me.lk_Waluta.Name = "lk_Waluta"
        Me.lk_Waluta.Size = New System.Drawing.Size(45, 13)
        Me.lk_Waluta.TabIndex = 7
        Me.lk_Waluta.TabStop = True
        Me.lk_Waluta.Text = "Wybierz"
        '
        'lb_Kategoria
        '
        Me.lb_Kategoria.AutoSize = True
        Me.lb_Kategoria.Location = New System.Drawing.Point(581, 10)
        Me.lb_Kategoria.Name = "lb_Kategoria"
        Me.lb_Kategoria.Size = New System.Drawing.Size(114, 13)
        Me.lb_Kategoria.TabIndex = 8
        Me.lb_Kategoria.Text = "Kategoria dokumentu: "
        '
        'lk_Kategoria
        '
        Me.lk_Kategoria.AutoSize = True
        Me.lk_Kategoria.LinkColor = System.Drawing.Color.Black
        Me.lk_Kategoria.Location = New System.Drawing.Point(701, 10)
        Me.lk_Kategoria.Name = "lk_Kategoria"
        Me.lk_Kategoria.Size = New System.Drawing.Size(45, 13)
        Me.lk_Kategoria.TabIndex = 9
        Me.lk_Kategoria.TabStop = True
        Me.lk_Kategoria.Text = "Wybierz"
        '
        'lb_Panstwo
        '
        Me.lb_Panstwo.AutoSize = True
        Me.lb_Panstwo.Location = New System.Drawing.Point(752, 10)
        Me.lb_Panstwo.Name = "lb_Panstwo"
        Me.lb_Panstwo.Size = New System.Drawing.Size(115, 13)
        Me.lb_Panstwo.TabIndex = 10
        Me.lb_Panstwo.Text = "Państwo Kontrahenta: "
        '
        'lk_Panstwo
        '
        Me.lk_Panstwo.AutoSize = True
        Me.lk_Panstwo.LinkColor = System.Drawing.Color.Black
        Me.lk_Panstwo.Location = New System.Drawing.Point(873, 10)
        Me.lk_Panstwo.Name = "lk_Panstwo"
        Me.lk_Panstwo.Size = New System.Drawing.Size(45, 13)
        Me.lk_Panstwo.TabIndex = 11
        Me.lk_Panstwo.TabStop = True
        Me.lk_Panstwo.Text = "Wybierz"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.lb_kolejnosc)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 539)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(1262, 39)
        Me.PanelBottom.TabIndex = 45
        '
        'lb_kolejnosc
        '
        Me.lb_kolejnosc.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_kolejnosc.AutoSize = True
        Me.lb_kolejnosc.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_kolejnosc.Location = New System.Drawing.Point(64, 12)
        Me.lb_kolejnosc.Name = "lb_kolejnosc"
        Me.lb_kolejnosc.Size = New System.Drawing.Size(1118, 18)
        Me.lb_kolejnosc.TabIndex = 0
        Me.lb_kolejnosc.Text = "Kolejność doboru wzorca wyduku następuje wg kolumny KOLEJNOŚĆ. Jeśli pierwszy war" & _
            "unek zostanie spełniony, to następny nie jest sprawdzany"
        '
        'lb_KolejnoscWyb
        '
        Me.lb_KolejnoscWyb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_KolejnoscWyb.AutoSize = True
        Me.lb_KolejnoscWyb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_KolejnoscWyb.Location = New System.Drawing.Point(1160, 70)
        Me.lb_KolejnoscWyb.MaximumSize = New System.Drawing.Size(94, 30)
        Me.lb_KolejnoscWyb.Name = "lb_KolejnoscWyb"
        Me.lb_KolejnoscWyb.Size = New System.Drawing.Size(91, 26)
        Me.lb_KolejnoscWyb.TabIndex = 46
        Me.lb_KolejnoscWyb.Text = "Kolejność wyboru wzorca"
        Me.lb_KolejnoscWyb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bt_koniec
        '
        Me.bt_koniec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_koniec.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_koniec.Image = My.Resources.Resources.Log_Out_16x16
        Me.bt_koniec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_koniec.Location = New System.Drawing.Point(1156, 494)
        Me.bt_koniec.Name = "bt_koniec"
        Me.bt_koniec.Size = New System.Drawing.Size(97, 39)
        Me.bt_koniec.TabIndex = 42
        Me.bt_koniec.Text = "&Zakończ"
        Me.bt_koniec.UseVisualStyleBackColor = True
        '
        'bt_down
        '
        Me.bt_down.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_down.Image = My.Resources.Resources.Down_24x24
        Me.bt_down.Location = New System.Drawing.Point(1217, 99)
        Me.bt_down.Name = "bt_down"
        Me.bt_down.Size = New System.Drawing.Size(33, 33)
        Me.bt_down.TabIndex = 48
        Me.bt_down.UseVisualStyleBackColor = True
        '
        'bt_up
        '
        Me.bt_up.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_up.Image = My.Resources.Resources.Up_24x24
        Me.bt_up.Location = New System.Drawing.Point(1163, 99)
        Me.bt_up.Name = "bt_up"
        Me.bt_up.Size = New System.Drawing.Size(33, 33)
        Me.bt_up.TabIndex = 47
        Me.bt_up.UseVisualStyleBackColor = True
        '
        'bt_popraw_dok
        '
        Me.bt_popraw_dok.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_popraw_dok.Image = My.Resources.Resources.Edit_16x16
        Me.bt_popraw_dok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_popraw_dok.Location = New System.Drawing.Point(1156, 289)
        Me.bt_popraw_dok.Name = "bt_popraw_dok"
        Me.bt_popraw_dok.Size = New System.Drawing.Size(94, 25)
        Me.bt_popraw_dok.TabIndex = 41
        Me.bt_popraw_dok.Text = "&Popraw"
        Me.bt_popraw_dok.UseVisualStyleBackColor = True
        '
        'bt_usun_dok
        '
        Me.bt_usun_dok.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_usun_dok.Image = My.Resources.Resources.Button_Delete
        Me.bt_usun_dok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_usun_dok.Location = New System.Drawing.Point(1156, 258)
        Me.bt_usun_dok.Name = "bt_usun_dok"
        Me.bt_usun_dok.Size = New System.Drawing.Size(94, 25)
        Me.bt_usun_dok.TabIndex = 40
        Me.bt_usun_dok.Text = "&Usuń"
        Me.bt_usun_dok.UseVisualStyleBackColor = True
        '
        'bt_dodaj_dok
        '
        Me.bt_dodaj_dok.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_dodaj_dok.Image = My.Resources.Resources.Add_16x16
        Me.bt_dodaj_dok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_dodaj_dok.Location = New System.Drawing.Point(1156, 227)
        Me.bt_dodaj_dok.Name = "bt_dodaj_dok"
        Me.bt_dodaj_dok.Size = New System.Drawing.Size(94, 25)
        Me.bt_dodaj_dok.TabIndex = 39
        Me.bt_dodaj_dok.Text = "&Dodaj"
        Me.bt_dodaj_dok.UseVisualStyleBackColor = True
        '
        'fm_WzorceWydruku
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bt_koniec
        Me.ClientSize = New System.Drawing.Size(1262, 578)
        Me.Controls.Add(Me.bt_down)
        Me.Controls.Add(Me.bt_up)
        Me.Controls.Add(Me.lb_KolejnoscWyb)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.FlGP)
        Me.Controls.Add(Me.lk_Odswiez)
        Me.Controls.Add(Me.bt_koniec)
        Me.Controls.Add(Me.bt_popraw_dok)
        Me.Controls.Add(Me.bt_usun_dok)
        Me.Controls.Add(Me.bt_dodaj_dok)
        Me.Controls.Add(Me.dgv_dok)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 600)
        Me.Name = "fm_WzorceWydruku"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zaawansowane reguły doboru wzorców wydruku"
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlGP.ResumeLayout(False)
        Me.FlGP.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgv_dok As System.Windows.Forms.DataGridView
    Friend WithEvents bt_usun_dok As System.Windows.Forms.Button
    Friend WithEvents bt_dodaj_dok As System.Windows.Forms.Button
    Friend WithEvents bt_popraw_dok As System.Windows.Forms.Button
    Friend WithEvents bt_koniec As System.Windows.Forms.Button
    Friend WithEvents lk_Odswiez As System.Windows.Forms.LinkLabel
    Friend WithEvents FlGP As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lb_Magazyn As System.Windows.Forms.Label
    Friend WithEvents lk_Magazyn As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Wzorzec As System.Windows.Forms.Label
    Friend WithEvents lk_Wzorzec As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_CechaKh As System.Windows.Forms.Label
    Friend WithEvents lk_CechaKh As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Waluta As System.Windows.Forms.Label
    Friend WithEvents lk_Waluta As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lb_Kategoria As System.Windows.Forms.Label
    Friend WithEvents lk_Kategoria As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Panstwo As System.Windows.Forms.Label
    Friend WithEvents lk_Panstwo As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents lb_kolejnosc As System.Windows.Forms.Label
    Friend WithEvents lb_KolejnoscWyb As System.Windows.Forms.Label
    Friend WithEvents bt_up As System.Windows.Forms.Button
    Friend WithEvents bt_down As System.Windows.Forms.Button
End Class
