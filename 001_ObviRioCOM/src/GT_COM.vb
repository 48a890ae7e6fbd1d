Public Class GT_COM
    Public Shared Function GTConnection(d As ZestManLib.IZestawienieComDane) As StructBazaSQL
        Return Nothing
    End Function
    Public Shared Function DllFileName(ProgId As String) As String
        Return ""
    End Function
    Public Structure StructBazaSQL
        Public InitOK As Boolean
        Public GTUserId As Integer
        Public GTUserNazwiskoImie As String
        Public GTUserHaslo As String
        Public WinAuth As Boolean
        Public SqlBaza As String
        Public SqlSrv As String
        Public SqlLogin As String
        Public SqlHaslo As String
    End Structure
End Class
