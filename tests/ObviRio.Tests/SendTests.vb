Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Sending (WysylkaPotwierdzenia): one group of rows becomes one message. The SMTP server is
''' Debian's aiosmtpd, started per test on a free port of 127.0.0.1, writing to a maildir.
''' </summary>
Public Class SendTests
    Implements IDisposable

    Private ReadOnly Skrzynka As String = Path.Combine(Path.GetTempPath, "obvirio_send_" & Guid.NewGuid.ToString("N"))
    Private Serwer As Process
    Private Port As Integer

    ''' <summary>The test mail reads no configuration set, but the tag filling reads konfNal (its
    ''' bank account option), which the program loads at start; an empty set stands in.</summary>
    Public Sub New()
        Dim Pole = GetType(Form1).GetField("konfNal", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        If Pole.GetValue(Nothing) Is Nothing Then Pole.SetValue(Nothing, Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Konfiguracja_RALSAZA)))
    End Sub

    Private Shared Function WolnyPort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Private Sub UruchomSmtp()
        Port = WolnyPort()
        Serwer = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & Port.ToString & " -c aiosmtpd.handlers.Mailbox " & Skrzynka) With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                    Exit Sub
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Private Function Wiadomosci() As String()
        Dim Nowe As String = Path.Combine(Skrzynka, "new")
        Return If(Directory.Exists(Nowe), Directory.GetFiles(Nowe).Select(Function(f) File.ReadAllText(f)).ToArray, New String() {})
    End Function

    ''' <summary>Rows of one payer as the send list holds them.</summary>
    Private Shared Function Wiersze(Email As String, ParamArray Numery As String()) As DataRow()
        Dim DT As New DataTable
        For Each k As String In {"dok_id", "PlatnikId", "Dokum", "Symbol", "Nazwa", "Email", "eml_Pliki", "eml_Opis"}
            DT.Columns.Add(k, If(k = "dok_id" OrElse k = "PlatnikId", GetType(Integer), GetType(String)))
        Next
        For i As Integer = 0 To Numery.Length - 1
            DT.Rows.Add(i + 1, 7, Numery(i), "KH7", "Firma Testowa", Email, "", "")
        Next
        Return DT.Select()
    End Function

    Private Function WyslijTest(Rows As DataRow(), Temat As String, Tresc As String, Adres As String, SmtpPort As Integer) As String
        Return Form1.WysylkaPotwierdzenia(True, "", Rows, Form1.IdWiadomosciEnum.Mailing, Date.Now, Tresc, Temat, "biuro@firma.test", "127.0.0.1", "", "", SmtpPort,
                                          Adres, True, "", KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, -1, False, -2, Nothing, Nothing)
    End Function

    <Fact>
    Public Sub TestMail_OneMessagePerGroupWithNumbersAndFiles()
        UruchomSmtp()
        Dim Plik As String = Path.Combine(Path.GetTempPath, "zal_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Plik, "regulamin")
        Dim Rows = Wiersze("", "FS 1/2026", "FS 2/2026")
        Rows(0)("eml_Pliki") = Plik : Rows(1)("eml_Pliki") = Plik
        Assert.Equal("", WyslijTest(Rows, "Dokumenty {DokNr}", "<p>Data {AktualnaData}</p>", "alert@firma.test", Port))
        Dim M = Wiadomosci()
        Assert.Single(M)
        Assert.Contains("Subject: Dokumenty FS 1/2026, FS 2/2026", M(0))
        Assert.Contains("To: alert@firma.test", M(0))
        Assert.Equal(1, M(0).Split(New String() {"filename=" & Path.GetFileName(Plik)}, StringSplitOptions.None).Length - 1)
        File.Delete(Plik)
    End Sub

    <Fact>
    Public Sub Send_NoAddress_GivesErrorText()
        Dim Wynik As String = Form1.WysylkaPotwierdzenia(True, "", Wiersze(" ; ", "FS 3/2026"), Form1.IdWiadomosciEnum.InfoFS, Date.Now, "", "", "", "", "", "", -1, "", False, "",
                                                         KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, 5, False, 100, Nothing, Nothing)
        Assert.StartsWith("Brak adresu E-mail odbiorcy", Wynik)
    End Sub

    <Fact>
    Public Sub TestMail_SmtpRefused_GivesErrorText()
        Assert.StartsWith("Błąd wysłania Emaila", WyslijTest(Wiersze("", "FS 4/2026"), "T", "B", "alert@firma.test", WolnyPort()))
    End Sub

    <Fact>
    Public Sub TestMail_MissingExtraFile_GivesErrorText()
        Dim Rows = Wiersze("", "FS 5/2026")
        Rows(0)("eml_Pliki") = "/nie/ma/takiego.pdf"
        Assert.StartsWith("Brak pliku do wysyłki", WyslijTest(Rows, "T", "B", "alert@firma.test", WolnyPort()))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Serwer IsNot Nothing AndAlso Not Serwer.HasExited Then Serwer.Kill()
        Try
            Directory.Delete(Skrzynka, True)
        Catch
        End Try
    End Sub
End Class
