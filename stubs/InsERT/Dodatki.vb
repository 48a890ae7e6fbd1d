' Stand-in for InsERT.Dodatki of Sfera (the host's automation), which the operator login uses to
' check a typed password against pd_Uzytkownik.uz_Haslo (GT_Login.vb SprawdzHasloGTNX).
' Contract shared with GT_DekodujHaslo (ObviRio) and the database stand-in
' (stubs/SubiektDb stores "demo" as 004F005900200031): the stored form of a password is, for each
' UTF-16 code unit c at position i (from 0), c Xor ((&H2B + 17 * i) And &HFF) as four upper-case
' hex digits; "" stays "".
Namespace InsERT
    Public Class Dodatki                               ' New InsERT.Dodatki  GT_Login.vb:218
        ''' <summary>Gives the stored form of a plain password.</summary>
        Public Function Szyfruj(Haslo As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            For Each c As Char In If(Haslo, "")
                sb.Append((AscW(c) Xor ((&H2B + 17 * i) And &HFF)).ToString("X4"))
                i += 1
            Next
            Return sb.ToString
        End Function
        ''' <summary>True when two stored forms belong to the same password.</summary>
        Public Function SzyfrySaRowne(Szyfr1 As String, Szyfr2 As String) As Boolean
            Return String.Equals(If(Szyfr1, "").Trim, If(Szyfr2, "").Trim, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class
End Namespace
