Public Class GT_DekodujHaslo
    Public Shared Function InsertGT_DecodePassword(HasloZakodowane As String, ByRef HasloOdkodowane As String) As Boolean
        Return True
    End Function
End Class
