Imports System.Windows.Forms

''' <summary>Rules of the shared helpers that the program's jobs rely on.</summary>
Public Class CoreTests
    <Fact>
    Public Sub PassCode_RoundTripAndRejectsTamperedText()
        ' The password mixes Polish letters, a quote and Chr(253), so the round trip covers
        ' characters outside plain ASCII.
        Dim Haslo As String = "Zażółć gęślą jaźń 'x' " & Chr(253)
        Dim Kod As String = PassCode(Haslo)
        Assert.Matches("^[0-9A-F]+$", Kod)
        Assert.Equal(Haslo, PassDeCode(Kod))
        ' Trial records are PassCode(date) parts; a changed or plain part must not decode.
        Dim Data As String = PassCode(dt2str(New Date(2026, 3, 31)))
        ' The last two hex digits become 01 if they were 00 and 00 otherwise, so the text always
        ' differs from Data, and the altered code must decode to the empty string rather than to a
        ' wrong date.
        Assert.Equal("", PassDeCode(Data.Substring(0, Data.Length - 2) & If(Data.EndsWith("00"), "01", "00")))
        ' Plain date text is not PassCode output and yields the empty string, as does empty input.
        Assert.Equal("", PassDeCode("2099-12-31"))
        Assert.Equal("", PassDeCode(""))
    End Sub

    <Fact>
    Public Sub Str2Hex_RoundTripsCommandLineRecord()
        ' Five fields joined by Chr(254), the separator counted by the Split below, with Polish
        ' letters and a nested PassCode value.
        Dim Rekord As String = "TRP" & Chr(254) & "serwer\SQL" & Chr(254) & "Łódź ąę" & Chr(254) & PassCode("hasło") & Chr(254) & "1"
        Dim Hex As String = Str2Hex(Rekord, 2)
        Assert.Matches("^[0-9A-F]+$", Hex)
        Assert.Equal(Rekord, Hex2Str(Hex))
        Assert.Equal(5, Hex2Str(Hex).Split(Chr(254)).Length)
        ' Odd-length text (ABC) and non-hex digits (ZZ) both give the empty string instead of
        ' partial text.
        Assert.Equal("", Hex2Str("ABC"))
        Assert.Equal("", Hex2Str("ZZ"))
    End Sub

    <Fact>
    Public Sub Dt2str_PolishFormReadsBackAndSqlFormsAreLiterals()
        Dim d As New Date(2026, 12, 5, 14, 7, 9)
        Dim Polska As String = dt2str(d, Daty2StrEnum.Dt2StrPolska)
        ' The Polish form holds only the date in ten characters, and both Str2Date and
        ' Date.TryParse under the current culture read it back to the same day.
        Assert.Equal(10, Polska.Length)
        Assert.Equal(d.Date, Str2Date(Polska))
        Dim Odczyt As Date
        Assert.True(Date.TryParse(Polska, Odczyt))
        Assert.Equal(d.Date, Odczyt)
        Assert.Equal(d.Date, Str2Date(dt2str(d, Daty2StrEnum.Dt2StrPolskaCzas)))
        Assert.Equal("'2026-12-05'", dt2str(d, Daty2StrEnum.Dt2StrSQL))
        Assert.Equal("CAST('2026-12-05 14:07:09' AS datetime)", dt2str(d, Daty2StrEnum.Dt2StrSQLCzasCast))
    End Sub

    <Fact>
    Public Sub LiczbaSlownie_PolishWordsWithGrammaticalForms()
        ' The thousands word follows Polish number agreement: 1 gives tysiąc, 2 and 22 give
        ' tysiące, 12 gives tysięcy because teens take the genitive plural, and 5 million gives
        ' milionów.
        Assert.Equal("jeden tysiąc dwieście trzydzieści cztery", Formatowanie.LiczbaSlownie(1234))
        Assert.Equal("zero", Formatowanie.LiczbaSlownie(0))
        Assert.Equal("dwa tysiące", Formatowanie.LiczbaSlownie(2000))
        Assert.Equal("dwanaście tysięcy", Formatowanie.LiczbaSlownie(12000))
        Assert.Equal("dwadzieścia dwa tysiące piętnaście", Formatowanie.LiczbaSlownie(22015))
        Assert.Equal("pięć milionów sto jeden", Formatowanie.LiczbaSlownie(5000101))
        Assert.Equal("minus jedenaście", Formatowanie.LiczbaSlownie(-11))
    End Sub

    <Fact>
    Public Sub GTPassword_DecodesStoredOperatorPassword()
        Dim Haslo As String = Nothing
        Assert.True(GT_DekodujHaslo.InsertGT_DecodePassword("004F005900200031", Haslo))
        Assert.Equal("demo", Haslo)
        Assert.True(GT_DekodujHaslo.InsertGT_DecodePassword("", Haslo))
        Assert.Equal("", Haslo)
        Assert.False(GT_DekodujHaslo.InsertGT_DecodePassword("demo", Haslo))
    End Sub

    <Fact>
    Public Sub WyborDaty_EveryPeriodRestoredFromRegistryIsAcceptedAtStart()
        ' Form1_Load keeps 0-7, 11 and 12 from "LogOkres" and turns the rest into 7.
        Dim Gotowe = {enumWyborDatyOkresy.Nieokreslony, enumWyborDatyOkresy.BiezacyDzien, enumWyborDatyOkresy.BiezacyTydzien, enumWyborDatyOkresy.BiezacyMiesiac,
                      enumWyborDatyOkresy.PoprzedniMiesiac, enumWyborDatyOkresy.BiezacyKwartal, enumWyborDatyOkresy.BiezacyRok,
                      enumWyborDatyOkresy.Ostatnie7Dni, enumWyborDatyOkresy.Ostatnie30Dni, enumWyborDatyOkresy.Ostatnie60Dni}
        For Each Zapisany In {0, 1, 2, 3, 4, 5, 6, 7, 11, 12}
            ' Checked first: Init shows an error box for any other kind.
            Assert.Contains(CType(Zapisany, enumWyborDatyOkresy), Gotowe)
            ' Each pass uses a fresh selector and LinkLabel, and the label is disposed at the end
            ' of the pass, so no state carries over from the previous period.
            Dim Okres As New GT_WyborDaty
            Using Link As New LinkLabel
                Assert.True(Okres.Init(Link, CType(Zapisany, enumWyborDatyOkresy)), "okres " & Zapisany)
            End Using
        Next
        ' BrakWyboru is -1, which is outside the kept values, so Form1_Load turns a saved -1 into
        ' 7.
        Assert.Equal(-1, CInt(enumWyborDatyOkresy.BrakWyboru))
    End Sub
End Class
