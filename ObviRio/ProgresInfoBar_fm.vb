' Puts the form at the StartPoint its creator sets before showing it.
Imports System.Windows.Forms

Friend Class ProgresInfoBar_fm
    Friend StartPoint As Point

    Private Sub ProgresInfoBar_fm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = StartPoint
    End Sub
End Class
