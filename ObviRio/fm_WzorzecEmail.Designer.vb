<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_WzorzecEmail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_WzorzecEmail))
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.lk_szablon = New System.Windows.Forms.LinkLabel()
        Me.lb_Szablon = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'bt_OK
        '
        Me.bt_OK.Image = Global.ObviRio.My.Resources.Resources.Check_16x16
        Me.bt_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_OK.Location = New System.Drawing.Point(418, 51)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_OK.TabIndex = 0
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = Global.ObviRio.My.Resources.Resources.Delete_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(508, 51)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_Anuluj.TabIndex = 1
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'lk_szablon
        '
        Me.lk_szablon.AutoSize = True
        Me.lk_szablon.LinkColor = System.Drawing.Color.Black
        Me.lk_szablon.Location = New System.Drawing.Point(175, 13)
        Me.lk_szablon.Name = "lk_szablon"
        Me.lk_szablon.Size = New System.Drawing.Size(45, 13)
        Me.lk_szablon.TabIndex = 2
        Me.lk_szablon.TabStop = True
        Me.lk_szablon.Text = "Wybierz"
        '
        'lb_Szablon
        '
        Me.lb_Szablon.AutoSize = True
        Me.lb_Szablon.Location = New System.Drawing.Point(13, 13)
        Me.lb_Szablon.Name = "lb_Szablon"
        Me.lb_Szablon.Size = New System.Drawing.Size(156, 13)
        Me.lb_Szablon.TabIndex = 3
        Me.lb_Szablon.Text = "Wybierz nowy szablon wysyłki: "
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_WzorzecEmail
        '
        Me.AcceptButton = Me.bt_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(595, 86)
        Me.Controls.Add(Me.lb_Szablon)
        Me.Controls.Add(Me.lk_szablon)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.Controls.Add(Me.bt_OK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_WzorzecEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wybierz nowy wzorzec wysyłki Email"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents bt_OK As Button
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents lk_szablon As LinkLabel
    Friend WithEvents lb_Szablon As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
