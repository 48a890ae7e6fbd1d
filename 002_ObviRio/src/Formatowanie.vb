Public Class Formatowanie
    Public Shared Function LiczbaSlownie(Liczba As Integer) As String
        Return ""
    End Function
End Class
