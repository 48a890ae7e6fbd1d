Partial Class GT_Login
    Inherits System.Windows.Forms.Form

    'Formularz przesłania metodę dispose, aby wyczyścić listę składników.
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

    'Wymagane przez Projektanta formularzy systemu Windows
    Private components As System.ComponentModel.IContainer

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows. 
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gt_pass = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmb_gtlogin = New System.Windows.Forms.ComboBox()
        Me.lbl_NxStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'bt_ok
        '
        Me.bt_ok.Location = New System.Drawing.Point(248, 76)
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bt_ok.Size = New System.Drawing.Size(88, 22)
        Me.bt_ok.TabIndex = 2
        Me.bt_ok.Text = "&OK"
        Me.bt_ok.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Location = New System.Drawing.Point(342, 76)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(88, 22)
        Me.bt_anuluj.TabIndex = 3
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Nazwa użytkownika : "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Hasło do Insert GT : "
        '
        'gt_pass
        '
        Me.gt_pass.Location = New System.Drawing.Point(173, 40)
        Me.gt_pass.Name = "gt_pass"
        Me.gt_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.gt_pass.Size = New System.Drawing.Size(257, 20)
        Me.gt_pass.TabIndex = 1
        Me.gt_pass.UseSystemPasswordChar = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'cmb_gtlogin
        '
        Me.cmb_gtlogin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_gtlogin.FormattingEnabled = True
        Me.cmb_gtlogin.Location = New System.Drawing.Point(173, 12)
        Me.cmb_gtlogin.Name = "cmb_gtlogin"
        Me.cmb_gtlogin.Size = New System.Drawing.Size(257, 21)
        Me.cmb_gtlogin.TabIndex = 5
        '
        'lbl_NxStatus
        '
        Me.lbl_NxStatus.AutoSize = True
        Me.lbl_NxStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbl_NxStatus.ForeColor = System.Drawing.Color.DarkBlue
        Me.lbl_NxStatus.Location = New System.Drawing.Point(13, 88)
        Me.lbl_NxStatus.Name = "lbl_NxStatus"
        Me.lbl_NxStatus.Size = New System.Drawing.Size(0, 15)
        Me.lbl_NxStatus.TabStop = False
        Me.lbl_NxStatus.Text = ""
        Me.lbl_NxStatus.Visible = False
        '
        'GT_Login1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 114)
        Me.Controls.Add(Me.lbl_NxStatus)
        Me.Controls.Add(Me.cmb_gtlogin)
        Me.Controls.Add(Me.gt_pass)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_ok)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ControlBox = False
        Me.Name = "GT_Login1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logowanie do podmiotu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gt_pass As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmb_gtlogin As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_NxStatus As System.Windows.Forms.Label
End Class
