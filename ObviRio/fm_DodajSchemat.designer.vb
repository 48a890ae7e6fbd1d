<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_DodajSchemat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_DodajSchemat))
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.bt_Ok = New System.Windows.Forms.Button()
        Me.lb_TypWydruku = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lb_Magazyn = New System.Windows.Forms.Label()
        Me.lb_CechaKh = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lb_Waluta = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lk_TypWydruku = New System.Windows.Forms.LinkLabel()
        Me.lk_WzorzecWydruku = New System.Windows.Forms.LinkLabel()
        Me.lk_CechaKh = New System.Windows.Forms.LinkLabel()
        Me.lk_Magazyn = New System.Windows.Forms.LinkLabel()
        Me.lk_Waluta = New System.Windows.Forms.LinkLabel()
        Me.lk_Kategoria = New System.Windows.Forms.LinkLabel()
        Me.lb_Kategoria = New System.Windows.Forms.Label()
        Me.lk_Panstwo = New System.Windows.Forms.LinkLabel()
        Me.lb_Panstwo = New System.Windows.Forms.Label()
        Me.lk_WzorzecWysylki = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelDown = New System.Windows.Forms.Panel()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelDane = New System.Windows.Forms.Panel()
        Me.lk_UwagiPodtytulEmail = New System.Windows.Forms.LinkLabel()
        Me.tx_UwagiPodtytulEmail = New System.Windows.Forms.TextBox()
        Me.lb_UwagiPodtytulEmail = New System.Windows.Forms.Label()
        Me.PanelDown.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelDane.SuspendLayout()
        Me.SuspendLayout()
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = Global.ObviRio.My.Resources.Resources.Cancel_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(509, 8)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(94, 32)
        Me.bt_Anuluj.TabIndex = 1
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_Ok
        '
        Me.bt_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Ok.Image = Global.ObviRio.My.Resources.Resources.Check_16x16
        Me.bt_Ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Ok.Location = New System.Drawing.Point(396, 8)
        Me.bt_Ok.Name = "bt_Ok"
        Me.bt_Ok.Size = New System.Drawing.Size(94, 32)
        Me.bt_Ok.TabIndex = 0
        Me.bt_Ok.Text = "&OK"
        Me.bt_Ok.UseVisualStyleBackColor = True
        '
        'lb_TypWydruku
        '
        Me.lb_TypWydruku.AutoSize = True
        Me.lb_TypWydruku.Location = New System.Drawing.Point(16, 9)
        Me.lb_TypWydruku.Name = "lb_TypWydruku"
        Me.lb_TypWydruku.Size = New System.Drawing.Size(74, 13)
        Me.lb_TypWydruku.TabIndex = 0
        Me.lb_TypWydruku.Text = "Typ Wydruku:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Wzorzec Wydruku:"
        '
        'lb_Magazyn
        '
        Me.lb_Magazyn.AutoSize = True
        Me.lb_Magazyn.Location = New System.Drawing.Point(16, 54)
        Me.lb_Magazyn.Name = "lb_Magazyn"
        Me.lb_Magazyn.Size = New System.Drawing.Size(53, 13)
        Me.lb_Magazyn.TabIndex = 3
        Me.lb_Magazyn.Text = "Magazyn:"
        '
        'lb_CechaKh
        '
        Me.lb_CechaKh.AutoSize = True
        Me.lb_CechaKh.Location = New System.Drawing.Point(16, 80)
        Me.lb_CechaKh.Name = "lb_CechaKh"
        Me.lb_CechaKh.Size = New System.Drawing.Size(101, 13)
        Me.lb_CechaKh.TabIndex = 5
        Me.lb_CechaKh.Text = "Cecha kontrahenta:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Filtry:"
        '
        'lb_Waluta
        '
        Me.lb_Waluta.AutoSize = True
        Me.lb_Waluta.Location = New System.Drawing.Point(16, 106)
        Me.lb_Waluta.Name = "lb_Waluta"
        Me.lb_Waluta.Size = New System.Drawing.Size(100, 13)
        Me.lb_Waluta.TabIndex = 7
        Me.lb_Waluta.Text = "Waluta dokumentu:"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'lk_TypWydruku
        '
        Me.lk_TypWydruku.AutoSize = True
        Me.lk_TypWydruku.LinkColor = System.Drawing.Color.Black
        Me.lk_TypWydruku.Location = New System.Drawing.Point(140, 9)
        Me.lk_TypWydruku.Name = "lk_TypWydruku"
        Me.lk_TypWydruku.Size = New System.Drawing.Size(45, 13)
        Me.lk_TypWydruku.TabIndex = 1
        Me.lk_TypWydruku.TabStop = True
        Me.lk_TypWydruku.Text = "Wybierz"
        '
        'lk_WzorzecWydruku
        '
        Me.lk_WzorzecWydruku.AutoSize = True
        Me.lk_WzorzecWydruku.LinkColor = System.Drawing.Color.Black
        Me.lk_WzorzecWydruku.Location = New System.Drawing.Point(140, 32)
        Me.lk_WzorzecWydruku.Name = "lk_WzorzecWydruku"
        Me.lk_WzorzecWydruku.Size = New System.Drawing.Size(45, 13)
        Me.lk_WzorzecWydruku.TabIndex = 3
        Me.lk_WzorzecWydruku.TabStop = True
        Me.lk_WzorzecWydruku.Text = "Wybierz"
        '
        'lk_CechaKh
        '
        Me.lk_CechaKh.AutoSize = True
        Me.lk_CechaKh.LinkColor = System.Drawing.Color.Black
        Me.lk_CechaKh.Location = New System.Drawing.Point(140, 80)
        Me.lk_CechaKh.Name = "lk_CechaKh"
        Me.lk_CechaKh.Size = New System.Drawing.Size(45, 13)
        Me.lk_CechaKh.TabIndex = 6
        Me.lk_CechaKh.TabStop = True
        Me.lk_CechaKh.Text = "Wybierz"
        '
        'lk_Magazyn
        '
        Me.lk_Magazyn.AutoSize = True
        Me.lk_Magazyn.LinkColor = System.Drawing.Color.Black
        Me.lk_Magazyn.Location = New System.Drawing.Point(140, 54)
        Me.lk_Magazyn.Name = "lk_Magazyn"
        Me.lk_Magazyn.Size = New System.Drawing.Size(45, 13)
        Me.lk_Magazyn.TabIndex = 4
        Me.lk_Magazyn.TabStop = True
        Me.lk_Magazyn.Text = "Wybierz"
        '
        'lk_Waluta
        '
        Me.lk_Waluta.AutoSize = True
        Me.lk_Waluta.LinkColor = System.Drawing.Color.Black
        Me.lk_Waluta.Location = New System.Drawing.Point(140, 106)
        Me.lk_Waluta.Name = "lk_Waluta"
        Me.lk_Waluta.Size = New System.Drawing.Size(45, 13)
        Me.lk_Waluta.TabIndex = 8
        Me.lk_Waluta.TabStop = True
        Me.lk_Waluta.Text = "Wybierz"
        '
        'lk_Kategoria
        '
        Me.lk_Kategoria.AutoSize = True
        Me.lk_Kategoria.LinkColor = System.Drawing.Color.Black
        Me.lk_Kategoria.Location = New System.Drawing.Point(140, 132)
        Me.lk_Kategoria.Name = "lk_Kategoria"
        Me.lk_Kategoria.Size = New System.Drawing.Size(45, 13)
        Me.lk_Kategoria.TabIndex = 10
        Me.lk_Kategoria.TabStop = True
        Me.lk_Kategoria.Text = "Wybierz"
        '
        'lb_Kategoria
        '
        Me.lb_Kategoria.AutoSize = True
        Me.lb_Kategoria.Location = New System.Drawing.Point(16, 132)
        Me.lb_Kategoria.Name = "lb_Kategoria"
        Me.lb_Kategoria.Size = New System.Drawing.Size(111, 13)
        Me.lb_Kategoria.TabIndex = 9
        Me.lb_Kategoria.Text = "Kategoria dokumentu:"
        '
        'lk_Panstwo
        '
        Me.lk_Panstwo.AutoSize = True
        Me.lk_Panstwo.LinkColor = System.Drawing.Color.Black
        Me.lk_Panstwo.Location = New System.Drawing.Point(140, 158)
        Me.lk_Panstwo.Name = "lk_Panstwo"
        Me.lk_Panstwo.Size = New System.Drawing.Size(45, 13)
        Me.lk_Panstwo.TabIndex = 12
        Me.lk_Panstwo.TabStop = True
        Me.lk_Panstwo.Text = "Wybierz"
        '
        'lb_Panstwo
        '
        Me.lb_Panstwo.AutoSize = True
        Me.lb_Panstwo.Location = New System.Drawing.Point(16, 158)
        Me.lb_Panstwo.Name = "lb_Panstwo"
        Me.lb_Panstwo.Size = New System.Drawing.Size(111, 13)
        Me.lb_Panstwo.TabIndex = 11
        Me.lb_Panstwo.Text = "Państwo kontrahenta:"
        '
        'lk_WzorzecWysylki
        '
        Me.lk_WzorzecWysylki.AutoSize = True
        Me.lk_WzorzecWysylki.LinkColor = System.Drawing.Color.Black
        Me.lk_WzorzecWysylki.Location = New System.Drawing.Point(140, 10)
        Me.lk_WzorzecWysylki.Name = "lk_WzorzecWysylki"
        Me.lk_WzorzecWysylki.Size = New System.Drawing.Size(45, 13)
        Me.lk_WzorzecWysylki.TabIndex = 1
        Me.lk_WzorzecWysylki.TabStop = True
        Me.lk_WzorzecWysylki.Text = "Wybierz"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(118, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Wzorzec wysyłki Email:"
        '
        'PanelDown
        '
        Me.PanelDown.BackColor = System.Drawing.SystemColors.Window
        Me.PanelDown.Controls.Add(Me.bt_Ok)
        Me.PanelDown.Controls.Add(Me.bt_Anuluj)
        Me.PanelDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDown.Location = New System.Drawing.Point(0, 286)
        Me.PanelDown.Name = "PanelDown"
        Me.PanelDown.Size = New System.Drawing.Size(616, 47)
        Me.PanelDown.TabIndex = 2
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.lb_TypWydruku)
        Me.PanelTop.Controls.Add(Me.lk_TypWydruku)
        Me.PanelTop.Controls.Add(Me.lk_WzorzecWydruku)
        Me.PanelTop.Controls.Add(Me.Label1)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(616, 50)
        Me.PanelTop.TabIndex = 0
        '
        'PanelDane
        '
        Me.PanelDane.Controls.Add(Me.lb_UwagiPodtytulEmail)
        Me.PanelDane.Controls.Add(Me.tx_UwagiPodtytulEmail)
        Me.PanelDane.Controls.Add(Me.lk_UwagiPodtytulEmail)
        Me.PanelDane.Controls.Add(Me.Label8)
        Me.PanelDane.Controls.Add(Me.lb_Magazyn)
        Me.PanelDane.Controls.Add(Me.lb_CechaKh)
        Me.PanelDane.Controls.Add(Me.lk_WzorzecWysylki)
        Me.PanelDane.Controls.Add(Me.Label4)
        Me.PanelDane.Controls.Add(Me.lb_Waluta)
        Me.PanelDane.Controls.Add(Me.lk_Panstwo)
        Me.PanelDane.Controls.Add(Me.lk_CechaKh)
        Me.PanelDane.Controls.Add(Me.lb_Panstwo)
        Me.PanelDane.Controls.Add(Me.lk_Magazyn)
        Me.PanelDane.Controls.Add(Me.lk_Kategoria)
        Me.PanelDane.Controls.Add(Me.lk_Waluta)
        Me.PanelDane.Controls.Add(Me.lb_Kategoria)
        Me.PanelDane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDane.Location = New System.Drawing.Point(0, 50)
        Me.PanelDane.Name = "PanelDane"
        Me.PanelDane.Size = New System.Drawing.Size(616, 236)
        Me.PanelDane.TabIndex = 1
        '
        'lk_UwagiPodtytulEmail
        '
        Me.lk_UwagiPodtytulEmail.AutoSize = True
        Me.lk_UwagiPodtytulEmail.LinkColor = System.Drawing.Color.Black
        Me.lk_UwagiPodtytulEmail.Location = New System.Drawing.Point(16, 183)
        Me.lk_UwagiPodtytulEmail.Name = "lk_UwagiPodtytulEmail"
        Me.lk_UwagiPodtytulEmail.Size = New System.Drawing.Size(45, 13)
        Me.lk_UwagiPodtytulEmail.TabIndex = 13
        Me.lk_UwagiPodtytulEmail.TabStop = True
        Me.lk_UwagiPodtytulEmail.Text = "Wybierz"
        '
        'tx_UwagiPodtytulEmail
        '
        Me.tx_UwagiPodtytulEmail.Location = New System.Drawing.Point(206, 180)
        Me.tx_UwagiPodtytulEmail.Name = "tx_UwagiPodtytulEmail"
        Me.tx_UwagiPodtytulEmail.Size = New System.Drawing.Size(397, 20)
        Me.tx_UwagiPodtytulEmail.TabIndex = 14
        Me.tx_UwagiPodtytulEmail.Visible = False
        '
        'lb_UwagiPodtytulEmail
        '
        Me.lb_UwagiPodtytulEmail.AutoSize = True
        Me.lb_UwagiPodtytulEmail.Location = New System.Drawing.Point(203, 203)
        Me.lb_UwagiPodtytulEmail.Name = "lb_UwagiPodtytulEmail"
        Me.lb_UwagiPodtytulEmail.Size = New System.Drawing.Size(273, 13)
        Me.lb_UwagiPodtytulEmail.TabIndex = 15
        Me.lb_UwagiPodtytulEmail.Text = "Uwaga: Małe/duże litery NIE są istotne przy porównaniu"
        Me.lb_UwagiPodtytulEmail.Visible = False
        '
        'fm_DodajSchemat
        '
        Me.AcceptButton = Me.bt_Ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(616, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelDane)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelDown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_DodajSchemat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schemat wyboru wzorca wydruku do wysyłki E-mail"
        Me.TopMost = True
        Me.PanelDown.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelDane.ResumeLayout(False)
        Me.PanelDane.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents bt_Ok As Button
    Friend WithEvents lb_TypWydruku As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lb_Magazyn As Label
    Friend WithEvents lb_CechaKh As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lb_Waluta As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents lk_TypWydruku As LinkLabel
    Friend WithEvents lk_WzorzecWydruku As LinkLabel
    Friend WithEvents lk_CechaKh As LinkLabel
    Friend WithEvents lk_Magazyn As LinkLabel
    Friend WithEvents lk_Waluta As LinkLabel
    Friend WithEvents lk_Kategoria As LinkLabel
    Friend WithEvents lb_Kategoria As Label
    Friend WithEvents lk_Panstwo As LinkLabel
    Friend WithEvents lb_Panstwo As Label
    Friend WithEvents lk_WzorzecWysylki As LinkLabel
    Friend WithEvents Label8 As Label
    Friend WithEvents PanelDown As Panel
    Friend WithEvents PanelTop As Panel
    Friend WithEvents PanelDane As Panel
    Friend WithEvents tx_UwagiPodtytulEmail As TextBox
    Friend WithEvents lk_UwagiPodtytulEmail As LinkLabel
    Friend WithEvents lb_UwagiPodtytulEmail As Label
End Class
