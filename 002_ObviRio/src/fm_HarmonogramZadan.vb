Public Class fm_HarmonogramZadan
    Inherits Form
    Public Function UstawDBSQL(KodTSK As String) As Boolean
        Return True
    End Function
End Class
