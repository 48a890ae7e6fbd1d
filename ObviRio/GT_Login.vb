Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

''' <summary>
''' Login dialog that picks a user from the database, checks the password and hands the result to
''' the caller through the public fields. fmResult ends as 0 on success, -1 on cancel, too many
''' attempts or an error, -2 when a silent check fails, and -3 when a requested user id is not in
''' the list.
''' </summary>
Public Class GT_Login
    ''' <summary>
    ''' Attempt counter. chkpsw increments it before each check, so the fourth wrong password (iln =
    ''' 4 &gt; 3) closes the form.
    ''' </summary>
    Private iln As Byte = 0 'licznik prób logowań
    ''' <summary>
    ''' Filled by Init2. Combo item k is added from row k, so cmb_gtlogin.SelectedIndex is used
    ''' directly as a row index here.
    ''' </summary>
    Private DTPracownicy As New DataTable
    ''' <summary>
    ''' Holds Init2's result. The Load handler closes the form when it is False, so Init or InitNX
    ''' must run before the form is shown.
    ''' </summary>
    Private InitOK As Boolean = False
    ''' <summary>
    ''' Taken from the first row's NEXO column. It selects the id column (nx_id or uz_id), the
    ''' password check path, and whether the stored password is treated as already decoded.
    ''' </summary>
    Private bNexo As Boolean = False ' czy login ma pochodzić z NEXO
    Private sNexoDeploymentName As String = "" ' deployment NEXO i nazwa nexo podmiotu
    ''' <summary>
    ''' Kept so NxSprawdzHaslo can copy server, database and credentials from its connection string
    ''' into the token.
    ''' </summary>
    Private mcSqlConn As SqlClient.SqlConnection 'referencja polaczenia do serwera SQL


    ' === komunikacja z programem wywołującym ===
    Public fmResult As Short = -1
    Public NXUserId As Guid = Guid.Empty
    Public GTIdentyfikator As String = ""
    Public NXHasloSzyfrowane As String = ""
    Public GTUserId As Integer = -1
    Public GTSzef As Boolean = False
    Public GTNazwiskoImie As String = ""
    Public GTHaslo As String = ""
    Public GTMagazynId As Integer = -1
    Public GTKasaId As Integer = -1
    Public Projekt As String = ""

    Private Sub bt_ok_Click(sender As System.Object, e As System.EventArgs) Handles bt_ok.Click
        chkpsw()
    End Sub
    ''' <summary>
    ''' With Zakodowane, the decoded form and its success flag come from GT_DekodujHaslo. Otherwise
    ''' the text is taken as plain, stored in both fields, and the flag is forced to True.
    ''' </summary>
    Public Shared Sub UstawGTUserHaslo(Haslo As String, ByRef StructBazaSQL As Wspolne_RALSAZA.StructBazaSQL_NonCOM, Optional Zakodowane As Boolean = True)
        If Zakodowane Then
            StructBazaSQL.GTUserHaslo = Haslo
            StructBazaSQL.GTUserHasloOdkodowaneOK = GT_DekodujHaslo.InsertGT_DecodePassword(Haslo, StructBazaSQL.GTUserHasloOdkodowane)
        Else
            StructBazaSQL.GTUserHaslo = Haslo
            StructBazaSQL.GTUserHasloOdkodowane = Haslo
            StructBazaSQL.GTUserHasloOdkodowaneOK = True
        End If
    End Sub
    ''' <summary>
    ''' Copies a finished login into the caller's struct, so it is only meaningful after
    ''' ZapiszUstawieniaGTUzytkownia has filled the fields. In the bNexo case the password is passed
    ''' as not encoded and stored unchanged.
    ''' </summary>
    Public Sub UstawUzytkownikGT(ByRef StructBazaSQL As Wspolne_RALSAZA.StructBazaSQL_NonCOM)
        StructBazaSQL.GTUserNazwiskoImie = Me.GTNazwiskoImie
        StructBazaSQL.GTUserId = Me.GTUserId
        If bNexo Then
            UstawGTUserHaslo(Me.GTHaslo, StructBazaSQL, False)
        Else
            UstawGTUserHaslo(Me.GTHaslo, StructBazaSQL, True)
        End If
        StructBazaSQL.GTMagazynId = Me.GTMagazynId
        StructBazaSQL.GTKasaId = Me.GTKasaId
    End Sub
    ''' <summary>
    ''' Inicjalizacja wyboru uzytkownika
    ''' </summary>
    ''' <param name="SqlConn">połączenie do bazy danych SQL</param>
    ''' <param name="TylkoSprawdzicUzytkownika">zwraca informację o użytkowniku zalogowanym bez pytania o hasło</param>
    Public Function Init(SqlConn As SqlClient.SqlConnection, NazwaProjektuKrotka As String, Optional TylkoSprawdzicUzytkownika As Boolean = False, Optional GTUzytkownikId As Integer = -1, Optional GTHasloZakodowane As String = "") As Boolean
        ' Entry for the first user schema. The Guid argument is left at its default, so Init2
        ' matches rows only by uz_id.
        Return Init2(SqlConn, NazwaProjektuKrotka, TylkoSprawdzicUzytkownika, GTUzytkownikId, GTHasloZakodowane)
    End Function

    ''' <summary>
    ''' A Guid parameter defaulting to Nothing equals Guid.Empty. The integer id is fixed at -1, so
    ''' matching uses only NXUzytkownikId, and NXHaslo travels through the GTHasloZakodowane slot.
    ''' </summary>
    Public Function InitNX(SqlConn As SqlClient.SqlConnection, NazwaProjektuKrotka As String, Optional TylkoSprawdzicUzytkownika As Boolean = False, Optional NXUzytkownikId As Guid = Nothing, Optional NXHaslo As String = "") As Boolean
        Return Init2(SqlConn, NazwaProjektuKrotka, TylkoSprawdzicUzytkownika, -1, NXHaslo, NXUzytkownikId)
    End Function

    ''' <summary>
    ''' Loads the user list, fills the combo and preselects a user, then either verifies silently or
    ''' prepares the dialog. Returns False when the select fails, or when an explicit user is
    ''' requested interactively and is not found.
    ''' </summary>
    Private Function Init2(SqlConn As SqlClient.SqlConnection, NazwaProjektuKrotka As String, Optional TylkoSprawdzicUzytkownika As Boolean = False, Optional GTUzytkownikId As Integer = -1, Optional GTHasloZakodowane As String = "", Optional NXUzytkownikId As Guid = Nothing) As Boolean
        Dim ret As Boolean
        Dim k As Integer
        Dim sql_uzytk As String
        Dim dr As DataRow
        Dim poz As Integer
        Dim sn As String
        Dim sNazwa As String
        Dim NazwaPodmiotu As String = ""
        Dim RegConfig As New RegistryConfiguration("", False)

        Projekt = NazwaProjektuKrotka

        ' sn is the last display name, stored in coded form by ZapiszUstawieniaGTUzytkownia. It is
        ' decoded here to compare against the names built below.
        RegConfig.Init(Projekt, False)
        sn = Wspolne_RALSAZA.PassDeCode(RegConfig.ReadRegConfigKey("LastLoginName", ""))
        mcSqlConn = SqlConn
        ' Oby nie trzymać dwóch tabel pracowników - jedna do logowania NEXO, druga do raportów
        ' oparłem ją na nowej tabeli a pole uz_Haslo trzyma hasło użytkownika NEXO
        sql_uzytk = "IF OBJECT_ID('dbo.pd_Uzytkownik','U') IS NOT NULL " & Environment.NewLine &
                    "   SELECT uz_id, uz_Nazwisko, uz_Imie, uz_Haslo, uz_Identyfikator, uz_IdKasy, uz_IdMagazynu, uz_Status, CAST (0 as bit) as NEXO FROM dbo.pd_Uzytkownik WHERE uz_Status=1 ORDER BY uz_Nazwisko, uz_Imie" & Environment.NewLine &
                    "ELSE IF OBJECT_ID('InsLauncher.InstalledProducts','U') IS NOT NULL AND OBJECT_ID('ModelDanychContainer.Uzytkownicy','U') IS NOT NULL " & Environment.NewLine &
                    "   SELECT Id as nx_id, Nazwa uz_Nazwisko, '' uz_Imie, Haslo uz_Haslo, Login uz_Identyfikator, DomyslneStanowiskoKasowe_Id uz_IdKasy, DomyslnyMagazyn_Id uz_IdMagazynu," & Environment.NewLine &
                    "     CAST (1 as bit) as uz_Status, DeploymentName, REPLACE (DB_NAME(),'Nexo_','') as Nazwa_Podmiotu, CAST (1 as bit) as NEXO " & Environment.NewLine &
                    "   FROM ModelDanychContainer.Uzytkownicy INNER JOIN InsLauncher.InstalledProducts ISL ON ISL.Name=N'Nexo' WHERE Ukryty=0 ORDER BY Nazwa"
        ' The batch returns the first schema when pd_Uzytkownik exists, and the second only when
        ' both other tables exist. Columns are aliased to the uz_* names so later code reads both
        ' alike, and the NEXO bit tells which schema was returned.
        ret = Wspolne_RALSAZA.sql_Select(SqlConn, True, DTPracownicy, sql_uzytk, "Błąd wczytania danych pracowników", Nothing, 1500, Nothing)
        If ret AndAlso DTPracownicy.Rows.Count > 0 Then
            InitializeComponent()

            ' One batch returns rows of a single schema, so the first row decides the mode for all
            ' rows.
            If CBool(DTPracownicy.Rows(0).Item("NEXO")) Then bNexo = True
            If bNexo Then
                sNexoDeploymentName = CStr(DTPracownicy.Rows(0).Item("DeploymentName"))
                NazwaPodmiotu = CStr(DTPracownicy.Rows(0).Item("Nazwa_Podmiotu"))
            Else
                ' In the first schema, the entity name comes from the database extended property
                ' named 'nazwa'. If the read fails, the title simply ends after the dash.
                If Not Wspolne_RALSAZA.sql_Select_Value(SqlConn, True, NazwaPodmiotu, "SELECT CONVERT(sysname, value) as wynik FROM ::fn_listextendedproperty( default, default, default, default, default, default, default ) WHERE name = 'nazwa'", "Wynik", Nothing, Nothing, 1500, Nothing) Then
                    NazwaPodmiotu = ""
                End If
            End If
            Me.Text = "Logowanie do podmiotu - " & NazwaPodmiotu

            poz = -1
            cmb_gtlogin.Items.Clear()
            ' The display name is "surname first-name", trimmed. In the second schema uz_Imie is
            ' '', so surname " Abc " and first name "" give "Abc".
            For k = 0 To DTPracownicy.Rows.Count - 1
                dr = DTPracownicy.Rows(k)
                sNazwa = (dr("uz_nazwisko").ToString.Trim & " " & dr("uz_imie").ToString.Trim).Trim
                ' An explicit id switches matching from the remembered name to the id. Each match
                ' overwrites poz, so among duplicates the last matching row wins.
                If GTUzytkownikId >= 0 OrElse NXUzytkownikId <> Guid.Empty Then
                    'szukanie wskazanego uzytkownika
                    If bNexo Then
                        If (CType(dr("nx_id"), Guid) = NXUzytkownikId) Then
                            poz = k
                        End If
                    Else
                        If (dr("uz_id") = GTUzytkownikId) Then
                            poz = k
                        End If
                    End If
                Else
                    'szukanie ostatniego zalogowanego
                    If sNazwa = sn Then
                        poz = k
                    End If
                End If
                cmb_gtlogin.Items.Add(sNazwa)
            Next k
            ' Silent mode treats the given password as already in stored form (zakodowane True).
            ' The user is recorded only when the check passes.
            If TylkoSprawdzicUzytkownika Then
                If poz <> -1 Then
                    If SprawdzHasloGTNX(poz, GTHasloZakodowane, True) Then
                        Me.fmResult = 0
                        ZapiszUstawieniaGTUzytkownia(poz)
                    Else
                        Me.fmResult = -2
                    End If
                Else
                    Me.fmResult = -2
                End If
            Else
                ' When a specific user was requested, the combo is locked to that user. Otherwise
                ' the remembered user is preselected and the password box focused, or the first
                ' entry is selected.
                If GTUzytkownikId <> -1 OrElse NXUzytkownikId <> Guid.Empty Then
                    If poz <> -1 Then
                        Me.cmb_gtlogin.SelectedIndex = poz
                        Me.cmb_gtlogin.Enabled = False
                    Else
                        Me.fmResult = -3
                        ret = False
                    End If
                Else
                    If poz <> -1 Then
                        Me.cmb_gtlogin.SelectedIndex = poz
                        Me.cmb_gtlogin.Enabled = True
                        gt_pass.Focus()
                    Else
                        Me.cmb_gtlogin.Enabled = True
                        Me.cmb_gtlogin.Focus()
                        If cmb_gtlogin.Items.Count > 0 Then
                            Me.cmb_gtlogin.SelectedIndex = 0
                        End If
                    End If
                End If
            End If
        End If
        Init2 = ret
        Me.InitOK = ret
    End Function
    ''' <summary>
    ''' Copies row poz into the public result fields, remembers the name in the registry for the
    ''' next Init2, and marks success.
    ''' </summary>
    Private Sub ZapiszUstawieniaGTUzytkownia(ByVal poz As Integer)
        Dim RegConfig As New RegistryConfiguration("", False)
        RegConfig.Init(Projekt, False)

        'Etap 4: Przypisanie konta uzytkownika do zmiennych
        If bNexo Then
            Me.GTUserId = -1
            Me.GTSzef = True
            ' In this mode GTUserId stays -1 and the user is identified by the Guid, while GTSzef
            ' is always True.
            Me.NXUserId = CType(DTPracownicy.Rows(poz).Item("nx_Id"), Guid)
        Else
            Me.GTUserId = CInt(DTPracownicy.Rows(poz).Item("uz_Id"))
            ' Assigns the result of the comparison, so only uz_Id 1 is flagged.
            Me.GTSzef = Me.GTUserId = 1
        End If
        Me.GTNazwiskoImie = (DTPracownicy.Rows(poz).Item("uz_Nazwisko").ToString.Trim & " " & DTPracownicy.Rows(poz).Item("uz_Imie").ToString).Trim
        RegConfig.WriteRegConfigKey("LastLoginName", Wspolne_RALSAZA.PassCode(Me.GTNazwiskoImie))

        Me.GTHaslo = DTPracownicy.Rows(poz).Item("uz_Haslo").ToString.Trim
        Me.GTIdentyfikator = DTPracownicy.Rows(poz).Item("uz_Identyfikator").ToString.Trim
        ' A DBNull warehouse or till id is reported as -1, the same value used before any login.
        If IsDBNull(DTPracownicy.Rows(poz).Item("uz_IdMagazynu")) Then
            GTMagazynId = -1
        Else
            GTMagazynId = CInt(DTPracownicy.Rows(poz).Item("uz_IdMagazynu"))
        End If
        If IsDBNull(DTPracownicy.Rows(poz).Item("uz_IdKasy")) Then
            GTKasaId = -1
        Else
            GTKasaId = CInt(DTPracownicy.Rows(poz).Item("uz_IdKasy"))
        End If
        fmResult = 0
    End Sub
    ''' <summary>
    ''' Returns whether the password matches row idx. On an exception it shows the error, sets
    ''' fmResult to -1 and closes the form, then returns False.
    ''' </summary>
    Private Function SprawdzHasloGTNX(idx As Integer, HasloSprawdz As String, zakodowane As Boolean) As Boolean
        Dim Logged As Boolean = False
        Dim HasloGTSprawdz As String
        Dim HasloGTBaza As String
        Dim GTSpr As InsERT.Dodatki
        If bNexo Then
            Try
                Dim NxId As Guid = CType(DTPracownicy.Rows(idx).Item("nx_id"), Guid)
                ' The status label is shown before the blocking helper call, and the Finally block
                ' hides it even if the call throws.
                Me.ShowNxStatus(True)
                Try
                    Logged = Me.NxSprawdzHaslo(mcSqlConn, sNexoDeploymentName, NxId, HasloSprawdz)
                Finally
                    Me.ShowNxStatus(False)
                End Try
            Catch ex As Exception
                Wspolne_RALSAZA.blad("Błąd Sfera NX sprawdzania hasła", ex, Nothing, Nothing)
                Me.fmResult = -1
                Me.Close()
            End Try
        Else
            Try
                GTSpr = New InsERT.Dodatki
                HasloGTSprawdz = CStr(DTPracownicy.Rows(idx).Item("uz_Haslo"))
                ' Both the entered and the stored password being empty counts as a match without
                ' any comparison.
                If HasloSprawdz.Length = 0 And HasloGTSprawdz.Length = 0 Then
                    Logged = True
                Else
                    ' An encoded input is already in the stored format. Plain input is first
                    ' encrypted with Szyfruj, then compared by SzyfrySaRowne.
                    If zakodowane Then
                        HasloGTBaza = HasloSprawdz
                    Else
                        HasloGTBaza = GTSpr.Szyfruj(HasloSprawdz)
                    End If
                    If GTSpr.SzyfrySaRowne(HasloGTBaza, HasloGTSprawdz) Then
                        Logged = True
                    End If
                End If
            Catch ex As Exception
                Wspolne_RALSAZA.blad("Błąd Sfera GT sprawdzania hasła", ex, Nothing, Nothing)
                Me.fmResult = -1
                Me.Close()
            End Try
        End If
        Return Logged
    End Function
    ''' <summary>
    ''' Runs from the OK button and from Enter. The typed password is trimmed and checked as plain
    ''' text.
    ''' </summary>
    Private Sub chkpsw()
        If cmb_gtlogin.SelectedIndex = -1 Then
            Call Wspolne_RALSAZA.TipShowUni(cmb_gtlogin, Me.ToolTip1, "Nie wybrano użytkownika", True, 1.5D)
            Exit Sub
        End If
        ' Counting happens before the check, so a successful attempt also raises iln, though it
        ' then closes the form.
        iln += CByte(1)
        If SprawdzHasloGTNX(cmb_gtlogin.SelectedIndex, gt_pass.Text.Trim, False) Then
            ZapiszUstawieniaGTUzytkownia(cmb_gtlogin.SelectedIndex)
            Me.Close()
        Else
            ' The first three failures show a tip and clear the box, and the fourth closes with
            ' -1.
            If iln > 3 Then
                Me.fmResult = -1
                Me.Close()
            Else
                Call Wspolne_RALSAZA.TipShowUni(bt_ok, Me.ToolTip1, "Błędne hasło logowania", True, 1.5D)
                gt_pass.Text = ""
                gt_pass.Focus()
            End If
        End If
    End Sub

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        Me.fmResult = -1
        Me.Close()
    End Sub

    Private Sub gt_pass_TextChanged(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles gt_pass.KeyDown
        ' Wired to KeyDown despite the name. Enter in the password box submits.
        If e.KeyCode = Keys.Enter Then chkpsw()
    End Sub

    Private Sub cmb_gtlogin_TextChanged(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmb_gtlogin.KeyDown
        ' The open-list test lets Enter pick an item in the dropped-down list without submitting.
        If e.KeyCode = Keys.Enter And Not cmb_gtlogin.DroppedDown Then chkpsw()
    End Sub

    Private Sub fm_GTLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Resets the result so closing the window without logging in reports cancel.
        Me.fmResult = -1
        If Not Me.InitOK Then
            Call Wspolne_RALSAZA.blad("Nie zainicjowano formularza logowania", Nothing, Nothing, Nothing)
            Me.Close()
        End If
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' AES in CBC mode with PKCS7 padding, using key and IV from NxDeriveKey. UTF-8 text goes in
    ''' and Base64 comes out; the reverse needs the same hourKey.
    ''' </summary>
    Private Function NxEncrypt(ByVal plaintext As String, ByVal hourKey As String) As String
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing
        NxDeriveKey(hourKey, key, iv)
        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = key
            aesAlg.IV = iv
            aesAlg.Mode = CipherMode.CBC
            aesAlg.Padding = PaddingMode.PKCS7
            Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(plaintext)
            Using enc As ICryptoTransform = aesAlg.CreateEncryptor()
                Dim cipherBytes As Byte() = enc.TransformFinalBlock(plainBytes, 0, plainBytes.Length)
                Return Convert.ToBase64String(cipherBytes)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Deszyfrator odpowiedzi
    ''' </summary>
    ''' <param name="base64">szyfrogram w Base64</param>
    Private Function NxDecrypt(ByVal base64 As String, ByVal hourKey As String) As String
        ' Inverse of NxEncrypt. A wrong hourKey or damaged data makes TransformFinalBlock or the
        ' Base64 decode throw, and NxSprawdzHaslo catches that.
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing
        NxDeriveKey(hourKey, key, iv)
        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = key
            aesAlg.IV = iv
            aesAlg.Mode = CipherMode.CBC
            aesAlg.Padding = PaddingMode.PKCS7
            Dim CipherBytes As Byte() = Convert.FromBase64String(base64)
            Using dec As ICryptoTransform = aesAlg.CreateDecryptor()
                Dim plainBytes As Byte() = dec.TransformFinalBlock(CipherBytes, 0, CipherBytes.Length)
                Return Encoding.UTF8.GetString(plainBytes)
            End Using
        End Using
    End Function
    ''' <summary>
    ''' The two prefixes make the key and IV hashes of the same hourKey differ.
    ''' </summary>
    Private Const KeySalt As String = "nxl-k-v1:"
    Private Const IvSalt As String = "nxl-i-v1:"

    ''' <summary>
    ''' The key is the full 32-byte SHA-256 of KeySalt plus hourKey, which selects AES-256. The IV
    ''' is the first 16 bytes of the SHA-256 of IvSalt plus hourKey, matching the AES block size.
    ''' </summary>
    Private Sub NxDeriveKey(ByVal hourKey As String, ByRef key As Byte(), ByRef iv As Byte())
        Using sha As SHA256 = SHA256.Create()
            key = sha.ComputeHash(Encoding.UTF8.GetBytes(KeySalt & hourKey))
            Dim ivHash As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(IvSalt & hourKey))
            iv = New Byte(15) {}
            Array.Copy(ivHash, 0, iv, 0, 16)
        End Using
    End Sub
    ''' <summary>
    ''' Largest allowed gap in seconds between the request time and the response's ts attribute,
    ''' checked in ParseResponse.
    ''' </summary>
    Private Const ResponseClockSkewSeconds As Integer = 60
    ''' <summary>
    ''' Refresh and DoEvents let the label and wait cursor paint before the UI thread blocks in
    ''' WaitForExit.
    ''' </summary>
    Private Sub ShowNxStatus(bVisible As Boolean)
        If bVisible Then
            Me.lbl_NxStatus.Text = "Logowanie NEXO czekaj...."
            Me.lbl_NxStatus.Visible = True
            Me.Cursor = Cursors.WaitCursor
            Me.lbl_NxStatus.Refresh()
            Me.Refresh()
            Application.DoEvents()
        Else
            Me.lbl_NxStatus.Visible = False
            Me.lbl_NxStatus.Text = ""
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Starts the helper exe from the application folder with the encrypted token as its only
    ''' argument. It reads the encrypted answer from stdout and returns False, after showing a
    ''' message, on every failure path.
    ''' </summary>
    Private Function NxSprawdzHaslo(SqlConn As SqlClient.SqlConnection, DeploymentName As String, UserId As Guid, Haslo As String) As Boolean
        Try
            Dim PathToServiceExe As String = System.IO.Path.Combine(Application.StartupPath, ExeFileName)
            If Not File.Exists(PathToServiceExe) Then
                Call Wspolne_RALSAZA.blad("Nie znaleziono NXLogin.exe w " & Application.StartupPath, Nothing, Nothing, Nothing)
                Return False
            End If

            Dim ConnectionBuilder As SqlClient.SqlConnectionStringBuilder = New SqlClient.SqlConnectionStringBuilder(SqlConn.ConnectionString)
            Dim WrapperNowTime As DateTime = DateTime.Now
            ' The request and the response are both keyed with this local hour string in
            ' yyyyMMddHH form, taken once from WrapperNowTime.
            Dim hourKey As String = WrapperNowTime.ToString("yyyyMMddHH")
            Dim tokenXml As String = BuildToken(ConnectionBuilder, DeploymentName, UserId, Haslo, WrapperNowTime)
            Dim cipherToken As String = NxEncrypt(tokenXml, hourKey)
            Dim psi As New ProcessStartInfo(PathToServiceExe, cipherToken) With {
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .CreateNoWindow = True,
                .WindowStyle = ProcessWindowStyle.Hidden
            }
            Using proc As Process = Process.Start(psi)
                ' Both pipes start reading before the wait, so the child cannot stall on a full
                ' output buffer while this thread waits for it to exit.
                Dim outTask As System.Threading.Tasks.Task(Of String) = proc.StandardOutput.ReadToEndAsync()
                Dim errTask As System.Threading.Tasks.Task(Of String) = proc.StandardError.ReadToEndAsync()
                ' Waits up to WrapperTimeoutMs (30000 ms). Kill errors are ignored because the
                ' process may exit in between.
                If Not proc.WaitForExit(WrapperTimeoutMs) Then
                    Try
                        proc.Kill()
                    Catch
                    End Try
                    Call Wspolne_RALSAZA.blad("NXLogin nie zakończył się w 30 s", Nothing, Nothing, Nothing)
                    Return False
                End If
                ' Result blocks until stdout reaches end-of-stream, which has happened once the
                ' process has exited.
                Dim cipherResp As String = outTask.Result
                If String.IsNullOrWhiteSpace(cipherResp) Then
                    Call Wspolne_RALSAZA.blad("NXLogin zwrócił pustą odpowiedź — sprawdź deployment / SQL / wersję NEXO", Nothing, Nothing, Nothing)
                    Return False
                End If
                Dim plaintext As String
                Try
                    ' Trim drops surrounding whitespace, such as a trailing newline, before the
                    ' Base64 decode.
                    plaintext = NxDecrypt(cipherResp.Trim(), hourKey)
                Catch dx As Exception
                    Call Wspolne_RALSAZA.blad("NXLogin: nieczytelna odpowiedź", dx, Nothing, Nothing)
                    Return False
                End Try
                ' The request time is passed, not the current time, so the freshness window is
                ' measured from when the token was stamped.
                Return ParseResponse(plaintext, WrapperNowTime)
            End Using
        Catch ex As Exception
            Call Wspolne_RALSAZA.blad("Błąd uruchomienia NXLogin", ex, Nothing, Nothing)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Produces one-line XML: root NXLG1 with a ts attribute in invariant yyyyMMddHHmmss local
    ''' time, then Server, Auth, Database, Deployment, UserKind, UserId and the plain UserPass.
    ''' SrvLogin and SrvPass are left empty under Windows authentication.
    ''' </summary>
    Private Function BuildToken(ConnectionBuilder As SqlClient.SqlConnectionStringBuilder, deploymentName As String, userId As Guid, haslo As String, now As DateTime) As String
        Dim integratedSecurity As Boolean = ConnectionBuilder.IntegratedSecurity
        Dim XmlDoc As XmlDocument = New XmlDocument()
        Dim root As XmlElement = XmlDoc.CreateElement("NXLG1")
        root.SetAttribute("ts", now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture))
        ' Wybrana baza danych
        AddEl(XmlDoc, root, "Server", ConnectionBuilder.DataSource)
        AddEl(XmlDoc, root, "Auth", If(integratedSecurity, "Windows", "SQL"))
        AddEl(XmlDoc, root, "SrvLogin", If(integratedSecurity, "", ConnectionBuilder.UserID))
        AddEl(XmlDoc, root, "SrvPass", If(integratedSecurity, "", ConnectionBuilder.Password))
        AddEl(XmlDoc, root, "Database", ConnectionBuilder.InitialCatalog)
        ' NEXO: użytkownik podmiotu
        AddEl(XmlDoc, root, "Deployment", deploymentName)
        AddEl(XmlDoc, root, "UserKind", "Guid")
        AddEl(XmlDoc, root, "UserId", userId.ToString())
        AddEl(XmlDoc, root, "UserPass", haslo)

        XmlDoc.AppendChild(root)
        Using sw As StringWriter = New StringWriter()
            ' Dropping the declaration and indentation keeps the token a single compact string
            ' before encryption.
            Using xw As XmlWriter = XmlWriter.Create(sw, New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = False})
                XmlDoc.WriteTo(xw)
            End Using
            Return sw.ToString()
        End Using
    End Function
    Private Sub AddEl(XmlDoc As XmlDocument, XmlParent As XmlElement, XmlName As String, XmlValue As String)
        Dim el As XmlElement = XmlDoc.CreateElement(XmlName)
        ' Null becomes an empty element. InnerText escapes XML special characters, so passwords
        ' containing < or & survive.
        el.InnerText = If(XmlValue, "")
        XmlParent.AppendChild(el)
    End Sub
    Private Const ExeFileName As String = "NXLogin.exe"
    Private Const WrapperTimeoutMs As Integer = 30000

    ''' <summary>
    ''' Accepts only root NXLG1R with an exact-format ts within 60 s of callerNow and an R element.
    ''' Example: callerNow 12:00:00 and ts 12:01:30 differ by 90 s, which is over 60, so the
    ''' response is rejected.
    ''' </summary>
    Private Function ParseResponse(plaintext As String, callerNow As DateTime) As Boolean
        Try
            Dim XmlDoc As XmlDocument = New XmlDocument()
            XmlDoc.LoadXml(plaintext)
            Dim root As XmlElement = XmlDoc.DocumentElement
            If root Is Nothing OrElse root.Name <> "NXLG1R" Then
                Call Wspolne_RALSAZA.blad("NXLogin: nieczytelna odpowiedź (root)", Nothing, Nothing, Nothing)
                Return False
            End If
            Dim sTs As String = root.GetAttribute("ts")
            Dim wrapperTs As DateTime
            ' The exact format and invariant culture must match how BuildToken writes ts. Any
            ' other text, including an empty attribute, fails parsing.
            If Not DateTime.TryParseExact(sTs, "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, wrapperTs) Then
                Call Wspolne_RALSAZA.blad("NXLogin: nieczytelna odpowiedź (ts)", Nothing, Nothing, Nothing)
                Return False
            End If
            If Math.Abs((callerNow - wrapperTs).TotalSeconds) > ResponseClockSkewSeconds Then
                Call Wspolne_RALSAZA.blad("NXLogin: odpowiedź spoza okna czasowego", Nothing, Nothing, Nothing)
                Return False
            End If
            Dim resultNode As XmlNode = root.SelectSingleNode("R")
            If resultNode Is Nothing Then
                Call Wspolne_RALSAZA.blad("NXLogin: brak elementu <R> w odpowiedzi", Nothing, Nothing, Nothing)
                Return False
            End If
            ' Only "OK" returns True. "BAD" is a plain wrong password and returns False without a
            ' message, while "ERR" and unknown values show a message.
            Select Case resultNode.InnerText
                Case "OK"
                    Return True
                Case "BAD"
                    Return False
                Case "ERR"
                    ' The E element is optional, and a placeholder text is shown when it is
                    ' absent.
                    Dim errNode As XmlNode = root.SelectSingleNode("E")
                    Dim errText As String = If(errNode IsNot Nothing, errNode.InnerText, "(brak szczegółów)")
                    Call Wspolne_RALSAZA.blad("NXLogin — błąd weryfikacji hasła w podmiocie NEXO:" & vbCrLf & vbCrLf & errText, Nothing, Nothing, Nothing)
                    Return False
                Case Else
                    Call Wspolne_RALSAZA.blad("NXLogin: nieoczekiwana wartość R='" & resultNode.InnerText & "'", Nothing, Nothing, Nothing)
                    Return False
            End Select
        Catch ex As Exception
            ' Malformed XML from LoadXml or any XPath error ends here as a failed login.
            Call Wspolne_RALSAZA.blad("NXLogin: błąd parsowania odpowiedzi", ex, Nothing, Nothing)
            Return False
        End Try
    End Function
End Class
