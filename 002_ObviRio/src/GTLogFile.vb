Public Class GTLogFile
    Public Class LogInfo
        Public DT As Date
        Public Opis As String
        Public IsError As Boolean
    End Class
    Public Sub New(p1 As Boolean, KatalogLogu As String, p3 As Boolean)
    End Sub
    Public Sub ZapiszLog(Opis As String, CzyBlad As Boolean)
    End Sub
    Public ReadOnly Property LLogInfo As List(Of LogInfo)
End Class
