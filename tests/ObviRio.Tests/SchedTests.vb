Imports ObviRio

''' <summary>The scheduling window opened by /TSK (fm_HarmonogramZadan).</summary>
Public Class SchedTests
    <Fact>
    Public Sub UstawDBSQL_DecodesTskTextOfTheMenu()
        ' Built as the menu handler of Form1.17 builds it.
        Dim Kod As String = Wspolne_RALSAZA.Str2Hex("TRP" + Chr(254) + "127.0.0.1,14330" + Chr(254) + "sa" +
                                                    Chr(254) + Wspolne_RALSAZA.PassCode("Tajne;1") + Chr(254) + "0" +
                                                    Chr(254) + "subiekt_test", 2)
        Using fm As New fm_HarmonogramZadan
            Assert.True(fm.UstawDBSQL(Kod))
            Assert.Equal("127.0.0.1,14330", fm.Baza.SqlSrv)
            Assert.Equal("sa", fm.Baza.SqlLogin)
            Assert.Equal("Tajne;1", fm.Baza.SqlHaslo)
            Assert.False(fm.Baza.WinAuth)
            Assert.Equal("subiekt_test", fm.Baza.SqlBaza)
        End Using
    End Sub

    <Fact>
    Public Sub ArgumentyZadania_GivesSwitchesOfForm1Start()
        Assert.Equal("/FS /NL /P 3 /WZ /WR ""Wzorzec A""",
                     fm_HarmonogramZadan.ArgumentyZadania(True, False, True, "/P", 3, True, False, " Wzorzec ""A"" "))
        ' /D and /P belong to /NL only.
        Assert.Equal("/KSEF /ML", fm_HarmonogramZadan.ArgumentyZadania(False, True, False, "/D", 5, False, True, ""))
    End Sub

    <Fact>
    Public Sub WczytajZadania_ReportsUnreachableTaskScheduler()
        ' This machine has no Windows Task Scheduler service: the error comes back as text.
        Using fm As New fm_HarmonogramZadan
            Assert.StartsWith("Błąd odczytu zadań", fm.WczytajZadania())
        End Using
    End Sub
End Class
