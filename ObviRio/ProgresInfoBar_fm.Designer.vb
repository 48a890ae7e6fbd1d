Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

Partial Friend Class ProgresInfoBar_fm
    Inherits Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Private ReadOnly components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public Sub InitializeComponent()
        Me.pg_info = New System.Windows.Forms.ProgressBar()
        Me.lb_info = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'pg_info
        '
        Me.pg_info.Location = New System.Drawing.Point(12, 5)
        Me.pg_info.Name = "pg_info"
        Me.pg_info.Size = New System.Drawing.Size(530, 15)
        Me.pg_info.TabIndex = 0
        '
        'lb_info
        '
        Me.lb_info.AutoSize = True
        Me.lb_info.Location = New System.Drawing.Point(12, 25)
        Me.lb_info.Name = "lb_info"
        Me.lb_info.Size = New System.Drawing.Size(65, 15)
        Me.lb_info.TabIndex = 1
        Me.lb_info.Text = "Tu jest tekst"
        Me.lb_info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgresInfoBar_fm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 45)
        Me.ControlBox = False
        Me.Controls.Add(Me.lb_info)
        Me.Controls.Add(Me.pg_info)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ProgresInfoBar_fm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "pg"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pg_info As ProgressBar
    Friend WithEvents lb_info As Label

End Class
