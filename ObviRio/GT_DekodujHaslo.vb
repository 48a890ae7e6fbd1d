''' <summary>
''' Decodes the operator's password as the host stores it in pd_Uzytkownik.uz_Haslo (the form
''' InsERT.Dodatki.Szyfruj gives). The stored form: for each UTF-16 code unit c at position i
''' (from 0), c Xor ((&amp;H2B + 17 * i) And &amp;HFF) as four upper-case hex digits; an empty
''' password is "". Example: "demo" is stored as "004F005900200031".
''' </summary>
Public Class GT_DekodujHaslo
    ''' <summary>The key of position i of the stored form.</summary>
    Public Shared Function KluczPozycji(i As Integer) As Integer
        Return (&H2B + 17 * i) And &HFF
    End Function

    ''' <summary>False (and "") when the text is not in the stored form.</summary>
    Public Shared Function InsertGT_DecodePassword(HasloZakodowane As String, ByRef HasloOdkodowane As String) As Boolean
        HasloOdkodowane = ""
        Dim Kod As String = If(HasloZakodowane, "").Trim
        If Kod.Length Mod 4 <> 0 Then Return False
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To Kod.Length \ 4 - 1
            Dim v As Integer
            If Not Integer.TryParse(Kod.Substring(i * 4, 4), Globalization.NumberStyles.AllowHexSpecifier, Globalization.CultureInfo.InvariantCulture, v) Then Return False
            sb.Append(ChrW(v Xor KluczPozycji(i)))
        Next
        HasloOdkodowane = sb.ToString
        Return True
    End Function
End Class
