Partial Class fm_wybor_opcji
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.Panel_F8 = New System.Windows.Forms.Panel()
        Me.tx_F8 = New System.Windows.Forms.TextBox()
        Me.lb_F8_Wybierz = New System.Windows.Forms.Label()
        Me.bt_F8_OK = New System.Windows.Forms.Button()
        Me.bt_F8_Zamknij = New System.Windows.Forms.Button()
        Me.PanelBtOKAn = New System.Windows.Forms.FlowLayoutPanel()
        Me.PanelForm = New System.Windows.Forms.Panel()
        Me.chl_opcje = New System.Windows.Forms.CheckedListBox()
        Me.lk_Zaznaczenie = New System.Windows.Forms.LinkLabel()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.MnuZaznacz = New System.Windows.Forms.ContextMenuStrip()
        Me.MnuPZaznacz = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPOdznacz = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPOdwroc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuPF8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel_F8.SuspendLayout()
        Me.PanelBtOKAn.SuspendLayout()
        Me.PanelForm.SuspendLayout()
        Me.MnuZaznacz.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_F8
        '
        Me.Panel_F8.Controls.Add(Me.bt_F8_Zamknij)
        Me.Panel_F8.Controls.Add(Me.bt_F8_OK)
        Me.Panel_F8.Controls.Add(Me.lb_F8_Wybierz)
        Me.Panel_F8.Controls.Add(Me.tx_F8)
        Me.Panel_F8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_F8.Location = New System.Drawing.Point(0, 0)
        Me.Panel_F8.Name = "Panel_F8"
        Me.Panel_F8.Size = New System.Drawing.Size(412, 33)
        Me.Panel_F8.TabIndex = 0
        Me.Panel_F8.Visible = False
        '
        'tx_F8
        '
        Me.tx_F8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tx_F8.Location = New System.Drawing.Point(44, 5)
        Me.tx_F8.Name = "tx_F8"
        Me.tx_F8.Size = New System.Drawing.Size(300, 20)
        Me.tx_F8.TabIndex = 1
        '
        'lb_F8_Wybierz
        '
        Me.lb_F8_Wybierz.AutoSize = True
        Me.lb_F8_Wybierz.Location = New System.Drawing.Point(12, 9)
        Me.lb_F8_Wybierz.Name = "lb_F8_Wybierz"
        Me.lb_F8_Wybierz.Size = New System.Drawing.Size(26, 13)
        Me.lb_F8_Wybierz.TabIndex = 0
        Me.lb_F8_Wybierz.Text = "Filtr:"
        '
        'bt_F8_OK
        '
        Me.bt_F8_OK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_F8_OK.Location = New System.Drawing.Point(350, 5)
        Me.bt_F8_OK.Name = "bt_F8_OK"
        Me.bt_F8_OK.Size = New System.Drawing.Size(22, 22)
        Me.bt_F8_OK.TabIndex = 2
        Me.bt_F8_OK.Text = "V"
        Me.bt_F8_OK.UseVisualStyleBackColor = True
        '
        'bt_F8_Zamknij
        '
        Me.bt_F8_Zamknij.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.bt_F8_Zamknij.Location = New System.Drawing.Point(378, 5)
        Me.bt_F8_Zamknij.Name = "bt_F8_Zamknij"
        Me.bt_F8_Zamknij.Size = New System.Drawing.Size(22, 22)
        Me.bt_F8_Zamknij.TabIndex = 3
        Me.bt_F8_Zamknij.Text = "X"
        Me.bt_F8_Zamknij.UseVisualStyleBackColor = True
        '
        'PanelBtOKAn
        '
        Me.PanelBtOKAn.Controls.Add(Me.bt_Anuluj)
        Me.PanelBtOKAn.Controls.Add(Me.bt_OK)
        Me.PanelBtOKAn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBtOKAn.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.PanelBtOKAn.Location = New System.Drawing.Point(0, 303)
        Me.PanelBtOKAn.Name = "PanelBtOKAn"
        Me.PanelBtOKAn.Padding = New System.Windows.Forms.Padding(10, 5, 10, 0)
        Me.PanelBtOKAn.Size = New System.Drawing.Size(412, 39)
        Me.PanelBtOKAn.TabIndex = 2
        '
        'PanelForm
        '
        Me.PanelForm.BackColor = System.Drawing.SystemColors.Window
        Me.PanelForm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelForm.Controls.Add(Me.lk_Zaznaczenie)
        Me.PanelForm.Controls.Add(Me.chl_opcje)
        Me.PanelForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelForm.Location = New System.Drawing.Point(0, 33)
        Me.PanelForm.Name = "PanelForm"
        Me.PanelForm.Size = New System.Drawing.Size(412, 270)
        Me.PanelForm.TabIndex = 1
        '
        'chl_opcje
        '
        Me.chl_opcje.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.chl_opcje.CheckOnClick = True
        Me.chl_opcje.ContextMenuStrip = Me.MnuZaznacz
        Me.chl_opcje.FormattingEnabled = True
        Me.chl_opcje.HorizontalScrollbar = True
        Me.chl_opcje.Location = New System.Drawing.Point(8, 8)
        Me.chl_opcje.Name = "chl_opcje"
        Me.chl_opcje.Size = New System.Drawing.Size(395, 214)
        Me.chl_opcje.TabIndex = 0
        '
        'lk_Zaznaczenie
        '
        Me.lk_Zaznaczenie.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.lk_Zaznaczenie.AutoSize = True
        Me.lk_Zaznaczenie.LinkColor = System.Drawing.Color.Black
        Me.lk_Zaznaczenie.Location = New System.Drawing.Point(8, 238)
        Me.lk_Zaznaczenie.Name = "lk_Zaznaczenie"
        Me.lk_Zaznaczenie.Size = New System.Drawing.Size(68, 13)
        Me.lk_Zaznaczenie.TabIndex = 1
        Me.lk_Zaznaczenie.TabStop = True
        Me.lk_Zaznaczenie.Text = "Zaznaczenie"
        '
        'bt_OK
        '
        Me.bt_OK.Location = New System.Drawing.Point(233, 8)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_OK.TabIndex = 0
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Location = New System.Drawing.Point(314, 8)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_Anuluj.TabIndex = 1
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'MnuZaznacz
        '
        Me.MnuZaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPZaznacz, Me.MnuPOdznacz, Me.MnuPOdwroc, Me.ToolStripSeparator1, Me.MnuPF8})
        Me.MnuZaznacz.Name = "MnuZaznacz"
        Me.MnuZaznacz.Size = New System.Drawing.Size(182, 98)
        '
        'MnuPZaznacz
        '
        Me.MnuPZaznacz.Name = "MnuPZaznacz"
        Me.MnuPZaznacz.Size = New System.Drawing.Size(181, 22)
        Me.MnuPZaznacz.Text = "&Zaznacz Wszystko (+ numeryczna)"
        '
        'MnuPOdznacz
        '
        Me.MnuPOdznacz.Name = "MnuPOdznacz"
        Me.MnuPOdznacz.Size = New System.Drawing.Size(181, 22)
        Me.MnuPOdznacz.Text = "&Odznacz Wszystko (- numeryczna)"
        '
        'MnuPOdwroc
        '
        Me.MnuPOdwroc.Name = "MnuPOdwroc"
        Me.MnuPOdwroc.Size = New System.Drawing.Size(181, 22)
        Me.MnuPOdwroc.Text = "O&dwróć zaznaczenie"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(178, 6)
        '
        'MnuPF8
        '
        Me.MnuPF8.Name = "MnuPF8"
        Me.MnuPF8.Size = New System.Drawing.Size(181, 22)
        Me.MnuPF8.Text = "Filtruj (F8)"
        '
        'fm_wybor_opcji
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(412, 342)
        Me.Controls.Add(Me.PanelForm)
        Me.Controls.Add(Me.PanelBtOKAn)
        Me.Controls.Add(Me.Panel_F8)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(324, 170)
        Me.Name = "Form2"
        Me.KeyPreview = True
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wybór opcji"
        Me.TopMost = True
        Me.Panel_F8.ResumeLayout(False)
        Me.Panel_F8.PerformLayout()
        Me.PanelBtOKAn.ResumeLayout(False)
        Me.PanelForm.ResumeLayout(False)
        Me.PanelForm.PerformLayout()
        Me.MnuZaznacz.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Panel_F8 As System.Windows.Forms.Panel
    Friend WithEvents bt_F8_Zamknij As System.Windows.Forms.Button
    Friend WithEvents bt_F8_OK As System.Windows.Forms.Button
    Friend WithEvents lb_F8_Wybierz As System.Windows.Forms.Label
    Friend WithEvents tx_F8 As System.Windows.Forms.TextBox
    Friend WithEvents PanelBtOKAn As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PanelForm As System.Windows.Forms.Panel
    Friend WithEvents chl_opcje As System.Windows.Forms.CheckedListBox
    Friend WithEvents lk_Zaznaczenie As System.Windows.Forms.LinkLabel
    Friend WithEvents bt_OK As System.Windows.Forms.Button
    Friend WithEvents bt_Anuluj As System.Windows.Forms.Button
    Friend WithEvents MnuZaznacz As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuPZaznacz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPOdznacz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPOdwroc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuPF8 As System.Windows.Forms.ToolStripMenuItem
End Class
