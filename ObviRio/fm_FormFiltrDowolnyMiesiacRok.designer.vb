Partial Class fm_FormFiltrDowolnyMiesiacRok
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.num_rok = New System.Windows.Forms.NumericUpDown()
        Me.cmb_mc = New System.Windows.Forms.ComboBox()
        Me.lk_mc = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.num_rok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bt_OK
        '
        Me.bt_OK.Location = New System.Drawing.Point(86, 54)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_OK.TabIndex = 1
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Location = New System.Drawing.Point(167, 54)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_Anuluj.TabIndex = 2
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.num_rok)
        Me.Panel1.Controls.Add(Me.cmb_mc)
        Me.Panel1.Controls.Add(Me.lk_mc)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(257, 48)
        Me.Panel1.TabIndex = 0
        '
        'num_rok
        '
        Me.num_rok.Location = New System.Drawing.Point(183, 16)
        Me.num_rok.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.num_rok.Minimum = New Decimal(New Integer() {1970, 0, 0, 0})
        Me.num_rok.Name = "num_rok"
        Me.num_rok.Size = New System.Drawing.Size(58, 20)
        Me.num_rok.TabIndex = 2
        Me.num_rok.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.num_rok.Value = New Decimal(New Integer() {1970, 0, 0, 0})
        '
        'cmb_mc
        '
        Me.cmb_mc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_mc.FormattingEnabled = True
        Me.cmb_mc.Location = New System.Drawing.Point(63, 15)
        Me.cmb_mc.Name = "cmb_mc"
        Me.cmb_mc.Size = New System.Drawing.Size(114, 21)
        Me.cmb_mc.TabIndex = 1
        '
        'lk_mc
        '
        Me.lk_mc.AutoSize = True
        Me.lk_mc.Location = New System.Drawing.Point(11, 18)
        Me.lk_mc.Name = "lk_mc"
        Me.lk_mc.Size = New System.Drawing.Size(46, 13)
        Me.lk_mc.TabIndex = 0
        Me.lk_mc.Text = "Miesiąc:"
        '
        'fm_FormFiltrDowolnyMiesiacRok
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.AcceptButton = Me.bt_OK
        Me.ClientSize = New System.Drawing.Size(257, 83)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.Controls.Add(Me.bt_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_FormFiltrDowolnyMiesiacRok"
        Me.ShowIcon = False
        Me.Icon = Nothing
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dowolny miesiąc"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.num_rok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents bt_OK As Button
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents cmb_mc As ComboBox
    Friend WithEvents lk_mc As Label
    Friend WithEvents num_rok As NumericUpDown
End Class
