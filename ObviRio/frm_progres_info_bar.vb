' Shows a small always-on-top wait window with a message and an endless marquee bar, over the
' centre of an owner form or of the screen.
Imports System.Windows.Forms
Imports System.Drawing

Public Class fm_progress_info_bar

End Class

''' <summary>
''' Has no title-bar buttons, so the code that shows it is left to close it.
''' </summary>
Friend Class cWaitSpinnerForm
    Inherits System.Windows.Forms.Form

    Private Const CLIENT_W As Integer = 420
    Private Const CLIENT_H As Integer = 100
    Private Const lMarginPad As Integer = 18

    Public Sub New(textInfo As String, owner As Form)
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.Text = "Proszę czekać"
        Me.BackColor = SystemColors.Window
        Font = New Font("Segoe UI", 9.0F, FontStyle.Regular)
        Me.ClientSize = New System.Drawing.Size(CLIENT_W, CLIENT_H)


        Dim lb As New Label() With {
            .Text = textInfo,
            .AutoSize = False,
            .TextAlign = ContentAlignment.MiddleCenter,
            .Font = New Font("Segoe UI", 9.5F, FontStyle.Regular),
            .ForeColor = SystemColors.WindowText,
            .Location = New System.Drawing.Point(lMarginPad, lMarginPad),
            .Size = New System.Drawing.Size(CLIENT_W - lMarginPad - lMarginPad, 24)
        }
        Me.Controls.Add(lb)

        ' Sits 14 pixels below the label: 18 + 24 + 14 = 56 from the top, 18 high, ending at 74 of
        ' the 100-pixel client height.
        Dim pg As New ProgressBar() With {
            .Style = ProgressBarStyle.Marquee,
            .MarqueeAnimationSpeed = 30,
            .Location = New System.Drawing.Point(lMarginPad, lb.Bottom + 14),
            .Size = New System.Drawing.Size(CLIENT_W - lMarginPad - lMarginPad, lMarginPad)
        }
        Me.Controls.Add(pg)

        ' Centring waits for Shown and uses outer sizes with integer division: an owner at x 100
        ' and 800 wide, with a window 440 wide, gives 100 + 180 = 280. A disposed owner or any
        ' error leaves the window where it opened.
        If owner IsNot Nothing Then
            StartPosition = FormStartPosition.Manual
            AddHandler Me.Shown, Sub(s, e)
                                     Try
                                         If Not owner.IsDisposed Then
                                             Dim x = owner.Location.X + (owner.Width - Me.Width) \ 2
                                             Dim y = owner.Location.Y + (owner.Height - Me.Height) \ 2
                                             Me.Location = New Point(x, y)
                                         End If
                                     Catch
                                     End Try
                                 End Sub
        Else
            StartPosition = FormStartPosition.CenterScreen
        End If
    End Sub
End Class
