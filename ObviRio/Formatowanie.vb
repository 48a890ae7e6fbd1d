''' <summary>Number formatting for documents.</summary>
Public Class Formatowanie
    Private Shared ReadOnly Jednosci() As String = {"", "jeden", "dwa", "trzy", "cztery", "pięć", "sześć", "siedem", "osiem", "dziewięć",
        "dziesięć", "jedenaście", "dwanaście", "trzynaście", "czternaście", "piętnaście", "szesnaście", "siedemnaście", "osiemnaście", "dziewiętnaście"}
    Private Shared ReadOnly Dziesiatki() As String = {"", "", "dwadzieścia", "trzydzieści", "czterdzieści", "pięćdziesiąt", "sześćdziesiąt", "siedemdziesiąt", "osiemdziesiąt", "dziewięćdziesiąt"}
    Private Shared ReadOnly Setki() As String = {"", "sto", "dwieście", "trzysta", "czterysta", "pięćset", "sześćset", "siedemset", "osiemset", "dziewięćset"}
    ' Singular, 2-4 form, 5+ form of thousands, millions, billions.
    Private Shared ReadOnly Rzedy(,) As String = {{"", "", ""}, {"tysiąc", "tysiące", "tysięcy"}, {"milion", "miliony", "milionów"}, {"miliard", "miliardy", "miliardów"}}

    ''' <summary>
    ''' The whole number in Polish words, e.g. 1234 gives "jeden tysiąc dwieście trzydzieści
    ''' cztery", 0 gives "zero", negatives start with "minus". The caller adds the grosze.
    ''' </summary>
    Public Shared Function LiczbaSlownie(Liczba As Integer) As String
        If Liczba = 0 Then Return "zero"
        Dim n As Long = Math.Abs(CLng(Liczba))
        Dim Slowa As New List(Of String)
        Dim Rzad As Integer = 0
        Do While n > 0
            Dim Grupa As Integer = CInt(n Mod 1000)
            If Grupa > 0 Then
                Dim Czesc As New List(Of String)
                If Grupa \ 100 > 0 Then Czesc.Add(Setki(Grupa \ 100))
                Dim Reszta As Integer = Grupa Mod 100
                If Reszta >= 20 Then
                    Czesc.Add(Dziesiatki(Reszta \ 10))
                    If Reszta Mod 10 > 0 Then Czesc.Add(Jednosci(Reszta Mod 10))
                ElseIf Reszta > 0 Then
                    Czesc.Add(Jednosci(Reszta))
                End If
                If Rzad > 0 Then
                    Dim j As Integer = Grupa Mod 10
                    Czesc.Add(If(Grupa = 1, Rzedy(Rzad, 0), If(j >= 2 AndAlso j <= 4 AndAlso (Reszta < 12 OrElse Reszta > 14), Rzedy(Rzad, 1), Rzedy(Rzad, 2))))
                End If
                Slowa.Insert(0, String.Join(" ", Czesc))
            End If
            n \= 1000
            Rzad += 1
        Loop
        Return If(Liczba < 0, "minus ", "") & String.Join(" ", Slowa)
    End Function
End Class
