Imports System.IO
Imports System.Net

''' <summary>
''' New program versions. Reads the version XML at the update address:
''' &lt;AktualneWersje&gt;&lt;Program Nazwa="WysylkaFSWezNal" Wersja="242"&gt;&lt;Plik Url="…/ObviRio.exe" /&gt;…&lt;/Program&gt;&lt;/AktualneWersje&gt;
''' shows the "new version" picture and a Pomoc menu item when it names a newer version than the
''' running one, downloads the files it lists and puts them in place of the program's files.
''' Without a connection the status bar says so and the program works on.
''' </summary>
Public Class UpdateProgramVersion
    Private pUrlXml As String
    Private pRegProjXml As String
    Private pWersjaProgramu As Integer = -1
    Private pPliki As New List(Of String)
    Private pKatalogPobrania As String = ""
    Private WithEvents pMenu As ToolStripMenuItem
    Private WithEvents pObrazek As PictureBox
    Private pStatus As ToolStripStatusLabel
    Private pPasek As ToolStripProgressBar
    Private pBlad As String = ""
    Private Const UwagaBrakPolaczenia As String = "   (Aktualizacja: brak połączenia z serwerem aktualizacji)"

    Public ReadOnly Property NewProgramVersion As Integer = -1

    Public Sub New(UrlXml As String, RegProjXml As String, WersjaProgramuInt As Integer)
        pUrlXml = UrlXml
        pRegProjXml = RegProjXml
        pWersjaProgramu = WersjaProgramuInt
    End Sub

    ''' <summary>
    ''' Adds the (hidden) update item to MenuPomoc and, with SprawdzPrzyStarcie, reads the version
    ''' XML in the background; the result is shown on the UI thread when it arrives.
    ''' </summary>
    Public Sub Init(UrlXml As String, RegProjXml As String, ProgramId As Integer, SprawdzPrzyStarcie As Boolean, MenuPomoc As ToolStripMenuItem, Pasek As ToolStripProgressBar,
                    ObrazekNowaWersja As PictureBox, LabelStatus As ToolStripStatusLabel, WersjaUprawnien As Integer, WersjaProgramuInt As Integer,
                    NazwaProgramuGT As String, Licencja As RALSAZALicense)
        pUrlXml = UrlXml
        pRegProjXml = RegProjXml
        pWersjaProgramu = WersjaProgramuInt
        pPasek = Pasek
        pObrazek = ObrazekNowaWersja
        pStatus = LabelStatus
        If MenuPomoc IsNot Nothing AndAlso pMenu Is Nothing Then
            pMenu = New ToolStripMenuItem("Pobierz nową wersję programu") With {.Visible = False}
            MenuPomoc.DropDownItems.Add(pMenu)
        End If
        If SprawdzPrzyStarcie Then
            Dim ui As TaskScheduler = If(Threading.SynchronizationContext.Current Is Nothing, TaskScheduler.Default, TaskScheduler.FromCurrentSynchronizationContext())
            Task.Run(Function() PobierzInfo()).ContinueWith(Sub(t) PokazInfo(t.Result), ui)
        End If
    End Sub

    Public Sub HideUpdateMenu()
        If pMenu IsNot Nothing Then pMenu.Available = False
        If pObrazek IsNot Nothing Then pObrazek.Visible = False
        pMenu = Nothing
        pObrazek = Nothing
    End Sub

    ''' <summary>Sets the picture's image (Nothing keeps the designer's one) and shows it when a newer version is known.</summary>
    Public Sub SetUpPictureNewVersion(Obrazek As Object)
        ' the start rewrites the status bar after a check that ended early: the note comes back
        If pBlad <> "" Then PokazInfo(pBlad)
        If pObrazek Is Nothing Then Exit Sub
        If TypeOf Obrazek Is Image Then pObrazek.Image = CType(Obrazek, Image)
        pObrazek.Cursor = Cursors.Hand
        pObrazek.Visible = JestNowsza()
    End Sub

    ''' <summary>Reads the version XML now; False (and a note in the status bar) when it cannot be read.</summary>
    Public Function UpdateInfoVersion() As Boolean
        Dim b As String = PobierzInfo()
        PokazInfo(b)
        Return b = ""
    End Function

    ''' <summary>
    ''' Downloads the files listed in the version XML into KatalogDocelowy ("" = a fresh folder in
    ''' TEMP). UrlXml ("" = the update address) is read first when no list is known yet.
    ''' </summary>
    Public Function DownloadUpdateFiles(KatalogDocelowy As String, UrlXml As String, Pasek As ToolStripProgressBar) As Boolean
        If Not String.IsNullOrEmpty(UrlXml) Then pUrlXml = UrlXml : pPliki.Clear()
        If pPliki.Count = 0 AndAlso Not UpdateInfoVersion() Then Return False
        If pPliki.Count = 0 Then Return False
        Try
            pKatalogPobrania = If(String.IsNullOrEmpty(KatalogDocelowy), Path.Combine(Path.GetTempPath(), pRegProjXml & "_" & NewProgramVersion.ToString()), KatalogDocelowy)
            Directory.CreateDirectory(pKatalogPobrania)
            If Pasek IsNot Nothing Then Pasek.Maximum = pPliki.Count : Pasek.Value = 0 : Pasek.Visible = True
            Using wc As New WebClient()
                For Each u As String In pPliki
                    wc.DownloadFile(u, Path.Combine(pKatalogPobrania, Path.GetFileName(New Uri(u).LocalPath)))
                    If Pasek IsNot Nothing Then Pasek.Value += 1 : Application.DoEvents()
                Next
            End Using
            Return True
        Catch ex As Exception
            Wspolne_RALSAZA.blad("~Błąd pobrania nowej wersji programu", ex, Nothing, Nothing)
            Return False
        Finally
            If Pasek IsNot Nothing Then Pasek.Visible = False
        End Try
    End Function

    ''' <summary>
    ''' Puts the downloaded files (from KatalogPlikow, "" = the last download) in the program's
    ''' folder and starts the new program; the caller ends this one. A file in use is renamed to
    ''' *.old first, which a running program allows.
    ''' </summary>
    Public Function UpdateMainProgram(KatalogPlikow As String) As Boolean
        If String.IsNullOrEmpty(KatalogPlikow) Then KatalogPlikow = pKatalogPobrania
        If String.IsNullOrEmpty(KatalogPlikow) OrElse Not Directory.Exists(KatalogPlikow) Then Return False
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim katalog As String = Path.GetDirectoryName(exe)
        Try
            For Each plik As String In Directory.GetFiles(KatalogPlikow)
                Dim cel As String = Path.Combine(katalog, Path.GetFileName(plik))
                If File.Exists(cel) Then
                    If File.Exists(cel & ".old") Then File.Delete(cel & ".old")
                    File.Move(cel, cel & ".old")
                End If
                File.Copy(plik, cel)
            Next
            Process.Start(exe)
            Return True
        Catch ex As Exception
            Wspolne_RALSAZA.blad("~Błąd aktualizacji programu", ex, Nothing, Nothing)
            Return False
        End Try
    End Function

    Private Function JestNowsza() As Boolean
        Return NewProgramVersion > pWersjaProgramu AndAlso pWersjaProgramu > 0
    End Function

    ''' <summary>Reads the version XML; "" or the reason it could not be read. No UI.</summary>
    Private Function PobierzInfo() As String
        Try
            Dim req As HttpWebRequest = CType(WebRequest.Create(pUrlXml), HttpWebRequest)
            req.Timeout = 15000
            Using resp As WebResponse = req.GetResponse(), s As Stream = resp.GetResponseStream()
                Dim prg As XElement = XDocument.Load(s).Root.Elements("Program").FirstOrDefault(Function(x) String.Equals(CStr(x.@Nazwa), pRegProjXml, StringComparison.OrdinalIgnoreCase))
                If prg Is Nothing Then Return "brak programu w informacji o wersjach"
                _NewProgramVersion = CInt(prg.@Wersja)
                pPliki = prg.Elements("Plik").Select(Function(x) CStr(x.@Url)).ToList()
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Sub PokazInfo(Blad As String)
        pBlad = Blad
        If Blad <> "" Then
            If pStatus IsNot Nothing AndAlso Not pStatus.Text.Contains(UwagaBrakPolaczenia) Then pStatus.Text &= UwagaBrakPolaczenia
            Exit Sub
        End If
        If pMenu IsNot Nothing Then pMenu.Visible = JestNowsza()
        If pObrazek IsNot Nothing Then pObrazek.Visible = JestNowsza()
    End Sub

    Private Sub NowaWersja_Click(sender As Object, e As EventArgs) Handles pMenu.Click, pObrazek.Click
        If MsgBox("Dostępna jest nowa wersja programu. Czy pobrać ją i zaktualizować program ?", vbQuestion + vbYesNo, "Aktualizacja programu") <> MsgBoxResult.Yes Then Exit Sub
        If DownloadUpdateFiles("", "", pPasek) AndAlso UpdateMainProgram("") Then End
    End Sub
End Class
