Partial Public Class Form1
    ''' <summary>
    ''' Menu Program, "Przekształcanie LEMAR", shown only for the company with NIP 0000000000. The
    ''' program's files hold no code or description of this conversion, so nothing is done here.
    ''' </summary>
    Private Sub LemarPrzeksztalc()
    End Sub
End Class
