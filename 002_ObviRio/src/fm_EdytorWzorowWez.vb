Public Class fm_EdytorWzorowWez
    Inherits Form
    Public IdWzorca As Integer
    Public DtEmail As DataTable
End Class
