Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Database choice and SQL login. Keeps the user's servers and databases in an XML file in the
''' program's configuration folder, offers the databases of a server, reads the company name and
''' the GT version of the chosen database, and takes the connection handed over by the Subiekt
''' add-in (a hex parameter ending in TzG3, on standard input) without showing the window.
''' </summary>
Partial Public Class fm_konfiguracja_bazy

    Inherits Form
    Public Enum RodzajUzyciaEnum
        Logowanie
        ZmianaBazy
    End Enum
    Public Enum RodzajBazLoginEnum
        SqlServerLoginWpisywany
    End Enum
    Public Enum ZapiszWybranaBazeEnum
        ZapiszWybranaBaze
        LogowanieDoBazyNawetJakJestJedna
        ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy
    End Enum

    ''' <summary>Suffix the add-in puts after its hex-encoded parameter.</summary>
    Private Const KoniecParametruCOM As String = "TzG3"
    Private Const NazwaPlikuXML As String = "BazyDanych.xml"
    Private Shared ReadOnly BazySystemowe As String() = {"master", "tempdb", "model", "msdb"}

    ''' <summary>Grants the users group full access to the configuration folder when Init creates it.</summary>
    Public Property XMLDirFullAccess As Boolean
    ''' <summary>
    ''' The XML list of databases. Init sets it to BazyDanych.xml in
    ''' %LOCALAPPDATA%\RALSAZA\&lt;RegProjXml&gt; (the folder of the log) unless it was set before or
    ''' an .xml file is given on the command line ("ObviRio &lt;plik konfiguracyjny XML&gt;").
    ''' </summary>
    Public Property PlikXML As String = ""
    Public ReadOnly Property com_dll As Boolean
    Public ReadOnly Property SQLWybranaBaza As String = ""
    Public ReadOnly Property com_GTUserID As Integer = -1
    Public ReadOnly Property com_GTUserNazwiskoImie As String = ""
    ''' <summary>The operator password in the stored form of pd_Uzytkownik.uz_Haslo.</summary>
    Public ReadOnly Property com_GTUserPasswd As String = ""
    Public ReadOnly Property fmResult As Boolean

    Private pDoc As XDocument
    Private pSrv As String = ""
    Private pBaza As String = ""
    Private pLogin As String = ""
    Private pHaslo As String = ""
    Private pWinAuth As Boolean
    Private pMagazynId As Integer = -1
    Private pNazwaPodmiotu As String = ""
    Private pWersja As Integer
    Private pDaneOdczytane As Boolean

    ''' <summary>
    ''' Prepares the choice. With the add-in's parameter (ParametrCOM; when it is empty, a
    ''' command-line argument ending in TzG3, or the line on standard input when that argument is
    ''' TzG3 alone, as the add-in starts the program) the connection is taken from it and fmResult is
    ''' True at once. At login without /Z (Zapisz other than LogowanieDoBazyNawetJakJestJedna) the
    ''' database chosen last, or the only one on the list, is used without the window when it
    ''' answers; SQLWybranaBaza then names it. Otherwise SQLWybranaBaza stays empty and the caller
    ''' shows the window. False when the list cannot be read or the parameter is not valid.
    ''' </summary>
    Public Function Init(Wlasciciel As Form, Rodzaj As RodzajUzyciaEnum, RegProj As String, RegProjXml As String, RodzajLogin As RodzajBazLoginEnum,
                         Serwer As String, Login As String, Haslo As String, WinAuth As Boolean, Zapisz As ZapiszWybranaBazeEnum, ParametrCOM As String) As Boolean
        _fmResult = False
        _com_dll = False
        _SQLWybranaBaza = ""
        Me.Text = "Wybór bazy danych - " & RegProj
        If Wlasciciel IsNot Nothing Then Me.Icon = Wlasciciel.Icon

        If String.IsNullOrEmpty(ParametrCOM) Then
            For Each a As String In Environment.GetCommandLineArgs().Skip(1)
                a = a.Replace("""", "").Trim
                If a.EndsWith(KoniecParametruCOM, StringComparison.Ordinal) Then ParametrCOM = a
                If PlikXML = "" AndAlso a.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(a) Then PlikXML = Path.GetFullPath(a)
            Next
            If ParametrCOM = KoniecParametruCOM AndAlso Rodzaj = RodzajUzyciaEnum.Logowanie Then ParametrCOM = Console.In.ReadLine()
        End If
        If Rodzaj = RodzajUzyciaEnum.Logowanie AndAlso Not String.IsNullOrEmpty(ParametrCOM) Then
            If Not DekodujParametrCOM(ParametrCOM) Then
                blad("~Błędny parametr uruchomienia programu z Subiekta GT", Nothing, Nothing, Nothing)
                Return False
            End If
            _com_dll = True
            _SQLWybranaBaza = pBaza
            Dim opis As String = ""
            If Not CzytajDanePodmiotu(opis) Then
                blad("~Błąd połączenia z bazą danych " & pBaza & ": " & opis, Nothing, Nothing, Nothing)
                Return False
            End If
            _fmResult = True
            Return True
        End If

        Try
            If PlikXML = "" Then
                Dim katalog As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "RALSAZA", RegProjXml)
                If Not Directory.Exists(katalog) Then
                    Directory.CreateDirectory(katalog)
                    If XMLDirFullAccess Then DajPelnyDostep(katalog)
                End If
                PlikXML = Path.Combine(katalog, NazwaPlikuXML)
            End If
            pDoc = If(File.Exists(PlikXML), XDocument.Load(PlikXML), New XDocument(New XElement("BazyDanych")))
        Catch ex As Exception
            blad("~Błąd odczytu listy baz danych: " & PlikXML, ex, Nothing, Nothing)
            Return False
        End Try
        PokazListe()

        tx_Serwer.Text = Serwer
        tx_Login.Text = Login
        tx_Haslo.Text = Haslo
        ch_WinAuth.Checked = WinAuth
        Dim bazy As List(Of XElement) = pDoc.Root.Elements("Baza").ToList()
        Dim wybrana As XElement = bazy.FirstOrDefault(Function(x) CStr(x.@Wybrana) = "1")
        If wybrana Is Nothing AndAlso bazy.Count = 1 Then wybrana = bazy(0)
        If wybrana IsNot Nothing Then
            lv_Bazy.Items(bazy.IndexOf(wybrana)).Selected = True
            UstawPola(wybrana)
            If Rodzaj = RodzajUzyciaEnum.Logowanie AndAlso Zapisz <> ZapiszWybranaBazeEnum.LogowanieDoBazyNawetJakJestJedna Then
                ' A database that does not answer is not taken: the window opens with the reason.
                WybierzBaze(tx_Serwer.Text, tx_Login.Text, tx_Haslo.Text, ch_WinAuth.Checked, cmb_Baza.Text)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks the database, reads its company name and GT version, saves it on the list as the
    ''' chosen one and sets SQLWybranaBaza and fmResult. On failure the reason is shown in the
    ''' window and False is returned.
    ''' </summary>
    Public Function WybierzBaze(Serwer As String, Login As String, Haslo As String, WinAuth As Boolean, Baza As String) As Boolean
        Serwer = If(Serwer, "").Trim
        Baza = If(Baza, "").Trim
        If Serwer = "" OrElse Baza = "" Then
            PokazInfo("Podaj serwer SQL i bazę danych", True)
            Return False
        End If
        pSrv = Serwer : pBaza = Baza : pWinAuth = WinAuth
        pLogin = If(WinAuth, "", Login)
        pHaslo = If(WinAuth, "", Haslo)
        Dim opis As String = ""
        If Not CzytajDanePodmiotu(opis) Then
            PokazInfo("Brak połączenia z bazą " & Baza & ": " & opis, True)
            Return False
        End If

        Dim el As XElement = pDoc.Root.Elements("Baza").FirstOrDefault(Function(x) String.Equals(CStr(x.@Serwer), Serwer, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(CStr(x.@Baza), Baza, StringComparison.OrdinalIgnoreCase))
        If el Is Nothing Then
            el = New XElement("Baza")
            pDoc.Root.Add(el)
        End If
        For Each x As XElement In pDoc.Root.Elements("Baza")
            x.SetAttributeValue("Wybrana", Nothing)
        Next
        el.SetAttributeValue("Serwer", Serwer)
        el.SetAttributeValue("Baza", Baza)
        el.SetAttributeValue("WinAuth", If(WinAuth, "1", "0"))
        el.SetAttributeValue("Login", pLogin)
        el.SetAttributeValue("Haslo", PassCode(pHaslo))
        el.SetAttributeValue("Podmiot", pNazwaPodmiotu)
        el.SetAttributeValue("Wybrana", "1")
        Try
            pDoc.Save(PlikXML)
        Catch ex As Exception
            PokazInfo("Nie zapisano listy baz danych: " & ex.Message, True)
        End Try
        PokazListe()
        PokazInfo("Podmiot: " & pNazwaPodmiotu, False)
        _SQLWybranaBaza = Baza
        _fmResult = True
        Return True
    End Function

    ''' <summary>
    ''' Copies the chosen connection into Baza, with the company name, the GT version, Navireo
    ''' and (from the add-in) the warehouse. SqlConn becomes a closed connection to the chosen
    ''' database: the caller may close it before UstawSQL opens its own.
    ''' </summary>
    Public Sub UstawSQLDaneBaza(ByRef Baza As Wspolne_RALSAZA.StructBazaSQL_NonCOM)
        Dim opis As String = ""
        If Not pDaneOdczytane AndAlso Not CzytajDanePodmiotu(opis) Then
            blad("~Błąd połączenia z bazą danych " & pBaza & ": " & opis, Nothing, Nothing, Nothing)
        End If
        Try
            If Baza.SqlConn IsNot Nothing AndAlso Baza.SqlConn.State <> ConnectionState.Closed Then Baza.SqlConn.Close()
        Catch ex As Exception
        End Try
        Baza.SqlSrv = pSrv
        Baza.SqlBaza = pBaza
        Baza.SqlLogin = pLogin
        Baza.SqlHaslo = pHaslo
        Baza.WinAuth = pWinAuth
        Baza.GTNazwaPodmiotu = pNazwaPodmiotu
        Baza.GTWersja = pWersja
        ' Nothing the program reads tells a Navireo database from a Subiekt GT one (both carry the
        ' same extended properties), so the database is taken as Subiekt GT.
        Baza.Navireo = False
        If com_dll Then Baza.GTMagazynId = pMagazynId
        Baza.SqlConn = New SqlConnection(ParametryPolaczenia(pBaza))
    End Sub

    ''' <summary>
    ''' Reads the add-in's parameter: hex text (Str2Hex) of nine fields each followed by Chr(254):
    ''' MagazynId, GTUserId, GTUserNazwiskoImie, GTUserHaslo, WinAuth 1/0, SqlBaza, SqlSrv,
    ''' SqlLogin, PassCode(SqlHaslo); then TzG3.
    ''' </summary>
    Private Function DekodujParametrCOM(Parametr As String) As Boolean
        Try
            Parametr = Parametr.Replace("""", "").Trim
            Dim pola() As String = Hex2Str(Parametr.Substring(0, Parametr.Length - KoniecParametruCOM.Length)).Split(Chr(254))
            If pola.Length < 9 Then Return False
            Dim magazyn, uzytkownik As Integer
            If Not Integer.TryParse(pola(0), magazyn) OrElse Not Integer.TryParse(pola(1), uzytkownik) Then Return False
            If pola(5).Trim = "" OrElse pola(6).Trim = "" Then Return False
            pMagazynId = magazyn
            _com_GTUserID = uzytkownik
            _com_GTUserNazwiskoImie = pola(2)
            _com_GTUserPasswd = pola(3)
            pWinAuth = pola(4) = "1"
            pBaza = pola(5).Trim
            pSrv = pola(6).Trim
            pLogin = pola(7)
            pHaslo = PassDeCode(pola(8))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function ParametryPolaczenia(Baza As String) As String
        Dim b As New SqlConnectionStringBuilder With {.DataSource = pSrv, .ConnectTimeout = 15}
        If Not String.IsNullOrEmpty(Baza) Then b.InitialCatalog = Baza
        If pWinAuth Then
            b.IntegratedSecurity = True
        Else
            b.UserID = pLogin
            b.Password = pHaslo
        End If
        Return b.ConnectionString
    End Function

    ''' <summary>
    ''' Reads the database's extended properties "nazwa" (company name) and "wer" (GT version).
    ''' </summary>
    Private Function CzytajDanePodmiotu(ByRef Opis As String) As Boolean
        Try
            Using c As New SqlConnection(ParametryPolaczenia(pBaza))
                c.Open()
                pNazwaPodmiotu = CStr(WlasciwoscBazy(c, "nazwa"))
                pWersja = WersjaGT(CStr(WlasciwoscBazy(c, "wer")))
            End Using
            pDaneOdczytane = True
            Return True
        Catch ex As Exception
            Opis = ex.Message
            Return False
        End Try
    End Function

    Private Shared Function WlasciwoscBazy(c As SqlConnection, Nazwa As String) As String
        Using cmd As New SqlCommand("SELECT CONVERT(sysname, value) as wynik FROM ::fn_listextendedproperty( default, default, default, default, default, default, default ) WHERE name = @Nazwa", c)
            cmd.Parameters.AddWithValue("@Nazwa", Nazwa)
            Dim w As Object = cmd.ExecuteScalar()
            Return If(w Is Nothing OrElse IsDBNull(w), "", CStr(w).Trim)
        End Using
    End Function

    Private Sub DajPelnyDostep(Katalog As String)
        Try
            Dim ds As DirectorySecurity = Directory.GetAccessControl(Katalog)
            ds.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.FullControl,
                                                      InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            Directory.SetAccessControl(Katalog, ds)
        Catch ex As Exception
            ' Where access rules are not supported the folder keeps the user's own rights.
        End Try
    End Sub

    Private Sub PokazListe()
        lv_Bazy.Items.Clear()
        For Each x As XElement In pDoc.Root.Elements("Baza")
            lv_Bazy.Items.Add(New ListViewItem({CStr(x.@Serwer), CStr(x.@Baza), CStr(x.@Podmiot)}) With {.Tag = x, .Selected = CStr(x.@Wybrana) = "1"})
        Next
    End Sub

    Private Sub UstawPola(x As XElement)
        tx_Serwer.Text = CStr(x.@Serwer)
        ch_WinAuth.Checked = CStr(x.@WinAuth) = "1"
        tx_Login.Text = CStr(x.@Login)
        tx_Haslo.Text = PassDeCode(If(CStr(x.@Haslo), ""))
        cmb_Baza.Text = CStr(x.@Baza)
    End Sub

    Private Sub PokazInfo(Tekst As String, Blad As Boolean)
        lb_Info.ForeColor = If(Blad, Color.Firebrick, Color.DarkGreen)
        lb_Info.Text = Tekst
    End Sub

    Private Sub lv_Bazy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv_Bazy.SelectedIndexChanged
        If lv_Bazy.SelectedItems.Count > 0 Then UstawPola(CType(lv_Bazy.SelectedItems(0).Tag, XElement))
    End Sub

    Private Sub lv_Bazy_DoubleClick(sender As Object, e As EventArgs) Handles lv_Bazy.DoubleClick
        bt_OK_Click(sender, e)
    End Sub

    Private Sub ch_WinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles ch_WinAuth.CheckedChanged
        tx_Login.Enabled = Not ch_WinAuth.Checked
        tx_Haslo.Enabled = Not ch_WinAuth.Checked
    End Sub

    Private Sub bt_PobierzBazy_Click(sender As Object, e As EventArgs) Handles bt_PobierzBazy.Click
        pSrv = tx_Serwer.Text.Trim : pWinAuth = ch_WinAuth.Checked : pLogin = tx_Login.Text : pHaslo = tx_Haslo.Text
        Dim wybrana As String = cmb_Baza.Text
        Me.Cursor = Cursors.WaitCursor
        Try
            cmb_Baza.Items.Clear()
            Using c As New SqlConnection(ParametryPolaczenia(""))
                c.Open()
                Using cmd As New SqlCommand("SELECT name FROM sys.databases", c), r As SqlDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim n As String = CStr(r(0))
                        If Not BazySystemowe.Contains(n.ToLowerInvariant) Then cmb_Baza.Items.Add(n)
                    End While
                End Using
            End Using
            cmb_Baza.Sorted = True
            cmb_Baza.Text = wybrana
            PokazInfo("Baz danych na serwerze: " & cmb_Baza.Items.Count.ToString(), False)
            If wybrana = "" Then cmb_Baza.DroppedDown = cmb_Baza.Items.Count > 0
        Catch ex As Exception
            PokazInfo("Brak połączenia z serwerem " & pSrv & ": " & ex.Message, True)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub bt_Usun_Click(sender As Object, e As EventArgs) Handles bt_Usun.Click
        If lv_Bazy.SelectedItems.Count = 0 Then Exit Sub
        CType(lv_Bazy.SelectedItems(0).Tag, XElement).Remove()
        Try
            pDoc.Save(PlikXML)
        Catch ex As Exception
            PokazInfo("Nie zapisano listy baz danych: " & ex.Message, True)
        End Try
        PokazListe()
    End Sub

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        Me.Cursor = Cursors.WaitCursor
        Dim ok As Boolean = WybierzBaze(tx_Serwer.Text, tx_Login.Text, tx_Haslo.Text, ch_WinAuth.Checked, cmb_Baza.Text)
        Me.Cursor = Cursors.Default
        If ok Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        _fmResult = False
        _SQLWybranaBaza = ""
        Me.Close()
    End Sub

#Region "Main Functions"

    ''' <summary>
    ''' Explicit constructor; it only builds the window's controls, creating an instance has no
    ''' other side effects.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

End Class
