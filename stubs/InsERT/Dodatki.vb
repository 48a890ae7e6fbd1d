' Stand-in for InsERT.Dodatki of Sfera (the host's automation), which the operator login uses to
' check a typed password against pd_Uzytkownik.uz_Haslo (GT_Login.vb SprawdzHasloGTNX).
' Contract kept with the database stand-in (stubs/SubiektDb stores uz_Haslo as plain text) and
' with GT_DekodujHaslo: the stored form of a password is the password itself, so Szyfruj gives
' the text back unchanged and SzyfrySaRowne compares two stored forms exactly (case-sensitive).
Namespace InsERT
    Public Class Dodatki                               ' New InsERT.Dodatki  GT_Login.vb:218
        ''' <summary>Gives the stored form of a plain password.</summary>
        Public Function Szyfruj(Haslo As String) As String
            Return If(Haslo, "")
        End Function
        ''' <summary>True when two stored forms belong to the same password.</summary>
        Public Function SzyfrySaRowne(Szyfr1 As String, Szyfr2 As String) As Boolean
            Return String.Equals(If(Szyfr1, ""), If(Szyfr2, ""), StringComparison.Ordinal)
        End Function
    End Class
End Namespace
