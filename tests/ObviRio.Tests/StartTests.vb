''' <summary>The program's shared helpers as the start path uses them.</summary>
Public Class StartTests
    <Fact>
    Public Sub Str2Date_ReadsPolishDate()
        Assert.Equal(New Date(2026, 12, 15), Wspolne_RALSAZA.Str2Date("15.12.2026"))
    End Sub
End Class
