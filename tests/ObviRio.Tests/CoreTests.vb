Imports System.IO
Imports System.Windows.Forms
Imports ObviRio.JR.Utils.GUI.Forms

''' <summary>Rules of the shared helpers that the program's jobs rely on.</summary>
Public Class CoreTests
    <Fact>
    Public Sub PassCode_RoundTripAndRejectsTamperedText()
        Dim Haslo As String = "Zażółć gęślą jaźń 'x' " & Chr(253)
        Dim Kod As String = PassCode(Haslo)
        Assert.Matches("^[0-9A-F]+$", Kod)
        Assert.Equal(Haslo, PassDeCode(Kod))
        ' Trial records are PassCode(date) parts; a changed or plain part must not decode.
        Dim Data As String = PassCode(dt2str(New Date(2026, 3, 31)))
        Assert.Equal("", PassDeCode(Data.Substring(0, Data.Length - 2) & If(Data.EndsWith("00"), "01", "00")))
        Assert.Equal("", PassDeCode("2099-12-31"))
        Assert.Equal("", PassDeCode(""))
    End Sub

    <Fact>
    Public Sub Str2Hex_RoundTripsCommandLineRecord()
        Dim Rekord As String = "TRP" & Chr(254) & "serwer\SQL" & Chr(254) & "Łódź ąę" & Chr(254) & PassCode("hasło") & Chr(254) & "1"
        Dim Hex As String = Str2Hex(Rekord, 2)
        Assert.Matches("^[0-9A-F]+$", Hex)
        Assert.Equal(Rekord, Hex2Str(Hex))
        Assert.Equal(5, Hex2Str(Hex).Split(Chr(254)).Length)
        Assert.Equal("", Hex2Str("ABC"))
        Assert.Equal("", Hex2Str("ZZ"))
    End Sub

    <Fact>
    Public Sub Dt2str_PolishFormReadsBackAndSqlFormsAreLiterals()
        Dim d As New Date(2026, 12, 5, 14, 7, 9)
        Dim Polska As String = dt2str(d, Daty2StrEnum.Dt2StrPolska)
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
    Public Sub Str2sql_DoublesQuotes()
        Assert.Equal("O''Brien ''a''", str2sql("O'Brien 'a'"))
        Assert.Equal("N'O''Brien'", str2sqlQuot("O'Brien"))
        Assert.Equal("'x'", str2sqlQuot("x", False))
        Assert.Equal("", str2sql(Nothing))
    End Sub

    <Fact>
    Public Sub PodzielStringSlowazTrim_SplitsAtWordWithinLimit()
        Dim a As String = "", b As String = ""
        Assert.Equal(2, PodzielStringSlowazTrim("  Ala ma kota i psa  ", a, b, 10))
        Assert.Equal("Ala ma", a)
        Assert.Equal("kota i psa", b)
        Assert.Equal(2, PodzielStringSlowazTrim("Ala ma kota", a, b, 6))
        Assert.Equal("Ala ma", a)
        Assert.Equal(1, PodzielStringSlowazTrim("krótki", a, b, 130))
        Assert.Equal("krótki", a)
        Assert.Equal("", b)
        Assert.True(PodzielStringSlowazTrim("Bardzodługiesłowo reszta", a, b, 5) <= 0)
        Assert.True(PodzielStringSlowazTrim("x", a, b, 0) <= 0)
    End Sub

    <Fact>
    Public Sub LiczbaSlownie_PolishWordsWithGrammaticalForms()
        Assert.Equal("jeden tysiąc dwieście trzydzieści cztery", Formatowanie.LiczbaSlownie(1234))
        Assert.Equal("zero", Formatowanie.LiczbaSlownie(0))
        Assert.Equal("dwa tysiące", Formatowanie.LiczbaSlownie(2000))
        Assert.Equal("dwanaście tysięcy", Formatowanie.LiczbaSlownie(12000))
        Assert.Equal("dwadzieścia dwa tysiące piętnaście", Formatowanie.LiczbaSlownie(22015))
        Assert.Equal("pięć milionów sto jeden", Formatowanie.LiczbaSlownie(5000101))
        Assert.Equal("minus jedenaście", Formatowanie.LiczbaSlownie(-11))
    End Sub

    <Fact>
    Public Sub UnikalnaNazwaPliku_TakesFirstFreeName()
        Dim Kat As String = Path.Combine(Path.GetTempPath(), "obvirio_core_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Kat)
        Try
            Dim Plik As String = Path.Combine(Kat, ReplaceCharFileName("FS 1/2026:a") & ".pdf")
            Assert.Equal(Path.Combine(Kat, "FS 1_2026_a.pdf"), Plik)
            Assert.Equal(Plik, UnikalnaNazwaPliku(Plik))
            File.WriteAllText(Plik, "")
            File.WriteAllText(Path.Combine(Kat, "FS 1_2026_a_1.pdf"), "")
            Assert.Equal(Path.Combine(Kat, "FS 1_2026_a_2.pdf"), UnikalnaNazwaPliku(Plik))
        Finally
            Directory.Delete(Kat, True)
        End Try
    End Sub

    <Fact>
    Public Sub AES_RoundTripNeedsTheKey()
        Dim Token As String = "eyJ0eXAiOiJKV1Qi.ąę.token"
        Dim Szyfr As String = EncryptAES(Token, "klucz")
        Assert.NotEqual(Token, Szyfr)
        Assert.Equal(Token, DecryptAES(Szyfr, "klucz"))
        Assert.Equal("", DecryptAES(Szyfr, "inny"))
        Assert.Equal("", DecryptAES("", "klucz"))
    End Sub

    <Fact>
    Public Sub FlexibleMessageBox_ParsesMarkupAndKeepsOtherBrackets()
        Dim f = FlexibleMessageBox.PodzielZnaczniki("<c><b>Tytuł</b><cr></c>Użyj <plik konfiguracyjny XML> <opcje><cr>jest <red><B>DOMYŚLNY</b></red>")
        Assert.Equal(4, f.Count)
        Assert.True(f(0).Pogrubiony AndAlso f(0).Wysrodkowany)
        Assert.Equal("Tytuł", f(0).Tekst)
        Assert.Equal(vbLf, f(1).Tekst)
        Assert.True(f(1).Wysrodkowany AndAlso Not f(1).Pogrubiony)
        Assert.Equal("Użyj <plik konfiguracyjny XML> <opcje>" & vbLf & "jest ", f(2).Tekst)
        Assert.False(f(2).Wysrodkowany)
        Assert.True(f(3).Czerwony AndAlso f(3).Pogrubiony)
        Assert.Equal("DOMYŚLNY", f(3).Tekst)
    End Sub

    <Fact>
    Public Sub GTLogFile_KeepsEveryEntryFromManyThreads()
        Dim Kat As String = Path.Combine(Path.GetTempPath(), "obvirio_log_" & Guid.NewGuid.ToString("N"))
        Try
            Dim Log As New GTLogFile(True, Kat, False)
            Dim Watki As New List(Of Threading.Thread)
            For w As Integer = 0 To 7
                Dim Nr As Integer = w
                Dim t As New Threading.Thread(Sub()
                                                  For i As Integer = 1 To 200
                                                      Log.ZapiszLog("wątek " & Nr & " wpis " & i, i Mod 50 = 0)
                                                  Next
                                              End Sub)
                Watki.Add(t)
                t.Start()
            Next
            For Each t In Watki : t.Join() : Next
            Assert.Equal(1600, Log.LLogInfo.Count)
            Assert.Equal(32, Log.LLogInfo.Where(Function(z) z.IsError).Count)
            Assert.Equal(1600, File.ReadAllLines(Log.PlikLogu).Length)
        Finally
            If Directory.Exists(Kat) Then Directory.Delete(Kat, True)
        End Try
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
            Dim Okres As New GT_WyborDaty
            Using Link As New LinkLabel
                Assert.True(Okres.Init(Link, CType(Zapisany, enumWyborDatyOkresy)), "okres " & Zapisany)
            End Using
        Next
        Assert.Equal(-1, CInt(enumWyborDatyOkresy.BrakWyboru))
    End Sub

    <Fact>
    Public Sub ComboBoxData_MapsIdsToItems()
        Using Cmb As New ComboBox
            Dim d As New ComboBoxData(Cmb)
            Dim dt As New DataTable
            dt.Columns.Add("id", GetType(Integer)) : dt.Columns.Add("nazwa", GetType(String))
            dt.Rows.Add(7, "siedem") : dt.Rows.Add(DBNull.Value, "brak") : dt.Rows.Add(42, "czterdzieści dwa")
            d.Add(dt, "id", "nazwa", "")
            d.SetSelectedID(42)
            Assert.Equal(1, d.SelectedIndex)
            Assert.Equal(42, d.SelectedId)
            d.SetSelectedID(5)
            Assert.Equal(-1, d.SelectedId)
        End Using
    End Sub
End Class
