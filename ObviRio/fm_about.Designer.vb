Partial Class fm_about
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lb_program_nazwa = New System.Windows.Forms.Label()
        Me.lb_program_wersja = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lictxt = New System.Windows.Forms.Label()
        Me.lb_nazwa = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lic_numer = New System.Windows.Forms.Label()
        Me.lb_nip = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(355, 162)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        If SplashScreen Then Me.OK_Button.Visible = False
        '
        'lb_program_nazwa
        '
        Me.lb_program_nazwa.AutoSize = True
        Me.lb_program_nazwa.Location = New System.Drawing.Point(140, 22)
        Me.lb_program_nazwa.Name = "lb_program_nazwa"
        Me.lb_program_nazwa.Size = New System.Drawing.Size(125, 16)
        Me.lb_program_nazwa.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_program_nazwa.TabIndex = 2
        Me.lb_program_nazwa.Text = CStr(Form1.Reg_Proj)
        '
        'lb_program_wersja
        '
        Me.lb_program_wersja.AutoSize = True
        Me.lb_program_wersja.Location = New System.Drawing.Point(140, 38)
        Me.lb_program_wersja.Name = "lb_program_wersja"
        Me.lb_program_wersja.Size = New System.Drawing.Size(88, 13)
        Me.lb_program_wersja.TabIndex = 3
        Me.lb_program_wersja.Text = "Wersja: 2.41 18.09.2026"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(140, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(183, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Firma Przykładowa Jan Nowak"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(140, 159)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "ul. Przykładowa 1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(140, 172)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "00-000 Miasto"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(140, 196)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "tel. 000-00-00-00"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(140, 209)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(90, 13)
        Me.LinkLabel1.TabIndex = 8
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "https://www.firma.example"
        '
        'lictxt
        '
        Me.lictxt.AutoSize = True
        Me.lictxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lictxt.Location = New System.Drawing.Point(140, 71)
        Me.lictxt.Name = "lictxt"
        Me.lictxt.Size = New System.Drawing.Size(80, 13)
        Me.lictxt.TabIndex = 9
        Me.lictxt.Text = "Licencja dla:"
        Me.lictxt.Visible = False
        '
        'lb_nazwa
        '
        Me.lb_nazwa.AutoSize = True
        Me.lb_nazwa.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_nazwa.Location = New System.Drawing.Point(140, 84)
        Me.lb_nazwa.Name = "lb_nazwa"
        Me.lb_nazwa.Size = New System.Drawing.Size(80, 16)
        Me.lb_nazwa.TabIndex = 10
        Me.lb_nazwa.Text = "Nazwa firmy"
        Me.lb_nazwa.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = My.Resources.logo_biale
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(17, 105)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(105, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lic_numer
        '
        Me.lic_numer.AutoSize = True
        Me.lic_numer.Location = New System.Drawing.Point(140, 116)
        Me.lic_numer.Name = "lic_numer"
        Me.lic_numer.Size = New System.Drawing.Size(54, 13)
        Me.lic_numer.TabIndex = 12
        Me.lic_numer.Text = "Numer lic."
        Me.lic_numer.Visible = False
        '
        'lb_nip
        '
        Me.lb_nip.AutoSize = True
        Me.lb_nip.Location = New System.Drawing.Point(140, 100)
        Me.lb_nip.Name = "lb_nip"
        Me.lb_nip.Size = New System.Drawing.Size(25, 13)
        Me.lb_nip.TabIndex = 13
        Me.lb_nip.Text = "NIP"
        Me.lb_nip.Visible = False
        '
        'fm_about
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 234)
        Me.Controls.Add(Me.lb_nip)
        Me.Controls.Add(Me.lic_numer)
        Me.Controls.Add(Me.lb_nazwa)
        Me.Controls.Add(Me.lictxt)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lb_program_wersja)
        Me.Controls.Add(Me.lb_program_nazwa)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = If(SplashScreen, System.Windows.Forms.FormBorderStyle.None, System.Windows.Forms.FormBorderStyle.FixedSingle)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MaximumSize = New System.Drawing.Size(449, 274)
        Me.Size = New System.Drawing.Size(449, 274)
        Me.Name = "fm_about"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CenterToScreen()
        Me.Text = "O programie"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lb_program_nazwa As System.Windows.Forms.Label
    Friend WithEvents lb_program_wersja As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lictxt As System.Windows.Forms.Label
    Friend WithEvents lb_nazwa As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lic_numer As System.Windows.Forms.Label
    Friend WithEvents lb_nip As System.Windows.Forms.Label
End Class
