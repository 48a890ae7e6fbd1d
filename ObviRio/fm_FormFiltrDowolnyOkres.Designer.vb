Partial Class fm_FormFiltrDowolnyOkres
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dtDo = New System.Windows.Forms.DateTimePicker()
        Me.dtOd = New System.Windows.Forms.DateTimePicker()
        Me.lk_dt2 = New System.Windows.Forms.Label()
        Me.lk_dt1 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bt_OK
        '
        Me.bt_OK.Location = New System.Drawing.Point(63, 84)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_OK.TabIndex = 1
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Location = New System.Drawing.Point(148, 84)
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
        Me.Panel1.Controls.Add(Me.dtDo)
        Me.Panel1.Controls.Add(Me.dtOd)
        Me.Panel1.Controls.Add(Me.lk_dt2)
        Me.Panel1.Controls.Add(Me.lk_dt1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(243, 78)
        Me.Panel1.TabIndex = 0
        '
        'dtDo
        '
        Me.dtDo.CustomFormat = "yyyy-MM-dd"
        Me.dtDo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDo.Location = New System.Drawing.Point(123, 43)
        Me.dtDo.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.dtDo.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtDo.Name = "dtDo"
        Me.dtDo.Size = New System.Drawing.Size(99, 20)
        Me.dtDo.TabIndex = 3
        '
        'dtOd
        '
        Me.dtOd.CustomFormat = "yyyy-MM-dd"
        Me.dtOd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtOd.Location = New System.Drawing.Point(123, 18)
        Me.dtOd.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.dtOd.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtOd.Name = "dtOd"
        Me.dtOd.Size = New System.Drawing.Size(99, 20)
        Me.dtOd.TabIndex = 2
        '
        'lk_dt2
        '
        Me.lk_dt2.AutoSize = True
        Me.lk_dt2.Location = New System.Drawing.Point(11, 43)
        Me.lk_dt2.Name = "lk_dt2"
        Me.lk_dt2.Size = New System.Drawing.Size(80, 13)
        Me.lk_dt2.TabIndex = 1
        Me.lk_dt2.Text = "Data końcowa:"
        '
        'lk_dt1
        '
        Me.lk_dt1.AutoSize = True
        Me.lk_dt1.Location = New System.Drawing.Point(11, 18)
        Me.lk_dt1.Name = "lk_dt1"
        Me.lk_dt1.Size = New System.Drawing.Size(94, 13)
        Me.lk_dt1.TabIndex = 0
        Me.lk_dt1.Text = "Data początkowa:"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.AcceptButton = Me.bt_OK
        Me.ClientSize = New System.Drawing.Size(243, 114)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.Controls.Add(Me.bt_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dowolny okres"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bt_OK As Button
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lk_dt1 As Label
    Friend WithEvents lk_dt2 As Label
    Friend WithEvents dtOd As DateTimePicker
    Friend WithEvents dtDo As DateTimePicker
End Class
