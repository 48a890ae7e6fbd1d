Partial Public Class fm_konfiguracja
    Public Structure STag
        Public Nazwa As String
        Public Opis As String
    End Structure
    Private Sub LoadTags()
    End Sub
    Private Sub ReloadKontaEmail()
    End Sub
End Class
