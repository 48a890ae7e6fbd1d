Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' KSeF sending (WysylkaKSeF) through the Sfera stand-in against the database stand-in, in the
''' unattended mode of /KSEF (no dialog). Invoices are inserted into dok__Dokument per test.
''' </summary>
Public Class KSeFTests
    Private Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
    Private Shared ReadOnly f1 As Type = GetType(Form1)

    ''' <summary>A main window as the start leaves it for an unattended run: session, log, settings.</summary>
    Private Shared Function Okno() As Form1
        TestDb.Przygotuj()
        Form1.Myconn.GTUserId = 1
        Dim fm As Form1 = Runtime.Serialization.FormatterServices.GetUninitializedObject(f1)
        f1.GetField("pSesjaId", F).SetValue(fm, New SesjaProgramu(Form1.Myconn.SqlConn, 42, 1, -1))
        f1.GetField("LogFL", F).SetValue(Nothing, New GTLogFile(False, Path.GetTempPath, False))
        f1.GetField("pSynchAutomat", F).SetValue(Nothing, True)
        f1.GetField("DTDok", F).SetValue(Nothing, New DataTable)
        ' Invoices of earlier tests leave KSeF mode: each test sends only its own.
        Sql("UPDATE dbo.dok__Dokument SET dok_FormaDokumentowania=0")
        Return fm
    End Function

    ''' <summary>The send list of the main window (DTDok).</summary>
    Private Shared Function Lista() As DataTable
        Return f1.GetField("DTDok", F).GetValue(Nothing)
    End Function

    Private Shared Function Wywolaj(fm As Form1, Nazwa As String, ParamArray Arg() As Object) As Object
        Return f1.GetMethod(Nazwa, F).Invoke(fm, Arg)
    End Function

    Private Shared Function Sql(Polecenie As String, ParamArray Wartosci() As Object) As Object
        Using Cmd As New SqlCommand(Polecenie, Form1.Myconn.SqlConn)
            For i As Integer = 0 To Wartosci.Length - 1
                Cmd.Parameters.AddWithValue("@P" & (i + 1).ToString, If(Wartosci(i), DBNull.Value))
            Next
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>An FS invoice of a new buyer, to be sent to KSeF with the given KSeF status; returns dok_Id.</summary>
    Private Shared Function Faktura(StatusKSeF As Integer, NipNabywcy As String, Pozycje As Integer) As Integer
        Dim Id As Integer = CInt(Sql("SELECT ISNULL(MAX(dok_Id),0)+1 FROM dbo.dok__Dokument"))
        Dim Kh As Integer = CInt(Sql("SELECT ISNULL(MAX(kh_Id),0)+1 FROM dbo.kh__Kontrahent"))
        Sql("INSERT INTO dbo.kh__Kontrahent (kh_Id, kh_Symbol) VALUES (@P1, @P2)", Kh, "KH" & Kh.ToString)
        Sql("INSERT INTO dbo.adr__Ewid (adr_Id, adr_IdObiektu, adr_TypAdresu, adr_Symbol, adr_Nazwa, adr_NazwaPelna, adr_NIP) SELECT ISNULL(MAX(adr_Id),0)+1, @P1, 1, @P2, @P3, @P3, @P4 FROM dbo.adr__Ewid",
            Kh, "KH" & Kh.ToString, "Odbiorca " & Kh.ToString, NipNabywcy)
        Sql("INSERT INTO dbo.dok__Dokument (dok_Id, dok_Typ, dok_Podtyp, dok_Status, dok_Nr, dok_NrPelny, dok_DataWyst, dok_MagId, dok_PlatnikId, dok_WartNetto, dok_WartBrutto, dok_Waluta, dok_StatusKSeF, dok_FormaDokumentowania) " &
            "VALUES (@P1, 2, 0, 1, @P1, @P2, @P3, 1, @P4, 100, 123, 'PLN', @P5, 1)", Id, "FS " & Id.ToString & "/2026", Date.Today, Kh, StatusKSeF)
        For p As Integer = 1 To Pozycje
            Sql("INSERT INTO dbo.dok_Pozycja (ob_Id, ob_DokHanId, ob_WartNetto, ob_WartBrutto) SELECT ISNULL(MAX(ob_Id),0)+1, @P1, 100, 123 FROM dbo.dok_Pozycja", Id)
        Next
        Return Id
    End Function

    Private Shared Function Wiersz(DokId As Integer) As DataRow
        Dim DT As New DataTable
        Assert.True(Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, DT, "SELECT D.dok_StatusKSeF, D.dok_BladKSeF, K.ksefnr_NumerKSeF, L.eml_Status, L.eml_Info, L.eml_Email FROM dbo.dok__Dokument D " &
                                               "LEFT JOIN dbo.ksef_NumerKSeF K ON K.ksefnr_Id=D.dok_NumerKSeFId LEFT JOIN dbo.ralsaza_LogWysylkiEmailNal L ON L.eml_DokId=D.dok_Id AND L.eml_Rodzaj=6 WHERE D.dok_Id=" & DokId.ToString))
        Return DT.Rows(0)
    End Function

    ''' <summary>KSeF mode: invoices added automatically, one still without its e-invoice, are sent and get KSeF numbers.</summary>
    <Fact, Trait("Baza", "Tak")>
    Public Sub TrybKSeF_DodaneFakturySaWysylaneINumerowane()
        Dim fm = Okno()
        Dim DoGeneracji As Integer = Faktura(7, "123-456-32-18", 2)
        Dim ZEFaktura As Integer = Faktura(1, "7740001454", 1)
        Assert.True(CBool(Wywolaj(fm, "DodajKSeFAutomatem", Date.Now)))
        Assert.Equal(2, Lista().Select("dok_id IN (" & DoGeneracji & "," & ZEFaktura & ")").Length)

        Assert.True(CBool(Wywolaj(fm, "WysylkaKSeF", True)))

        For Each Id In {DoGeneracji, ZEFaktura}
            Dim R = Wiersz(Id)
            Assert.Equal(5, CInt(R("dok_StatusKSeF")))
            Assert.Matches("^5260250274-" & Date.Today.ToString("yyyyMMdd") & "-[0-9A-F]{12}-[0-9A-F]{2}$", R("ksefnr_NumerKSeF").ToString)
            Assert.Equal(1, CInt(R("eml_Status")))
            Assert.Equal(R("ksefnr_NumerKSeF").ToString, R("eml_Email").ToString)
            Assert.Empty(Lista().Select("dok_id=" & Id))
        Next
        Assert.False(Form1.bWysylkaWystapilyBledy)
    End Sub

    ''' <summary>/KSEF: an invoice without the buyer's NIP stops at the check; its error is logged and e-mailed, the rest is sent.</summary>
    <Fact, Trait("Baza", "Tak")>
    Public Sub AutomatKSeF_BrakNIPNabywcyRaportowanyReszaWyslana()
        Dim fm = Okno()
        Dim Konto As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42)
        Assert.True(Konto.DodajPowrawKonfiguracjeEmail(-1, True, "biuro@example.com", "127.0.0.1", "", "", CInt(If(Environment.GetEnvironmentVariable("OBVIRIO_SMTP_PORT"), "2525")), KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, False, "potw@example.com"))
        CType(f1.GetField("konf", F).GetValue(Nothing), Konfiguracja_RALSAZA).VStr1 = "admin@example.com"
        Dim Maildir As String = Path.Combine(If(Environment.GetEnvironmentVariable("OBVIRIO_MAILDIR"), "/tmp/obvirio_maildir"), "new")
        Dim Przed As Integer = If(Directory.Exists(Maildir), Directory.GetFiles(Maildir).Length, 0)
        Dim BezNip As Integer = Faktura(7, Nothing, 1)
        ' an invoice without a payer fails in the send loop itself: its error reaches the report too
        Dim BezPlatnika As Integer = Faktura(1, "5213017228", 1)
        Sql("UPDATE dbo.dok__Dokument SET dok_PlatnikId=NULL WHERE dok_Id=@P1", BezPlatnika)
        Dim Dobra As Integer = Faktura(7, "5213017228", 1)
        Assert.True(CBool(Wywolaj(fm, "DodajKSeFAutomatem", Date.Now)))

        Assert.True(CBool(Wywolaj(fm, "WysylkaKSeF", True)))
        ' The document lists of the other jobs expect a payer on every invoice.
        Sql("DELETE FROM dbo.dok__Dokument WHERE dok_Id=@P1", BezPlatnika)

        Assert.True(Form1.bWysylkaWystapilyBledy)
        Dim R = Wiersz(BezNip)
        Assert.Equal(7, CInt(R("dok_StatusKSeF")))
        Assert.Equal(0, CInt(R("eml_Status")))
        Assert.Contains("Nie udało się wygenerować faktury KSeF", R("eml_Info").ToString)
        Assert.Contains("NIP nabywcy", R("eml_Info").ToString)
        Assert.Equal(6, CInt(Lista().Select("dok_id=" & BezNip)(0)("KSeFStatus")))
        Assert.Equal(5, CInt(Wiersz(Dobra)("dok_StatusKSeF")))
        Dim Nowe = Directory.GetFiles(Maildir).OrderBy(Function(p) File.GetLastWriteTime(p)).ToArray
        Assert.Equal(Przed + 1, Nowe.Length)
        Dim Mail As String = File.ReadAllText(Nowe.Last)
        Assert.Contains("To: admin@example.com", Mail)
        Assert.Contains("problem z dokumentem: FS " & BezPlatnika.ToString & "/2026", Mail)
    End Sub

    ''' <summary>A re-sent rejected invoice still lacking positions is rejected by KSeF again: the send error comes from dok_BladKSeF.</summary>
    <Fact, Trait("Baza", "Tak")>
    Public Sub WysylkaKSeF_OdrzuconaPrzezKSeFZBledemZBazy()
        Dim fm = Okno()
        Dim Odrzucona As Integer = Faktura(4, "5213017228", 0)
        Assert.True(CBool(Wywolaj(fm, "DodajKSeFAutomatem", Date.Now)))

        Assert.True(CBool(Wywolaj(fm, "WysylkaKSeF", True)))

        Dim R = Wiersz(Odrzucona)
        Assert.Equal(4, CInt(R("dok_StatusKSeF")))
        Assert.Contains("pozycje faktury", R("dok_BladKSeF").ToString)
        Assert.Equal(0, CInt(R("eml_Status")))
        Assert.StartsWith("Bład wysyłki: : Faktura odrzucona przez KSeF", R("eml_Info").ToString)
        Assert.Equal(4, CInt(Lista().Select("dok_id=" & Odrzucona)(0)("KSeFStatus")))
    End Sub
End Class
