' Runs the main window's start-up and fills in default settings for new configuration sections.
' The start creates the local config, log and temporary folders and reads the command-line
' switches. It then logs in to a SQL database and checks the program version, the licence and the
' user, and loads five configuration sections. In automatic mode it runs the requested sending
' jobs and ends the process; otherwise it finishes preparing the interactive window. Every fatal
' failure writes to LogFL once it exists, e-mails the log in automatic mode, and stops the process
' with End. UstawUstawieniaDomyslne runs after TworzTabele and before the version checks, so a new
' database starts out at the current program version.
Imports Wspolne_RALSAZA
Imports ObviRio.InsERT
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits Form

#Region "Konstruktor i funkcje startowe"

    ''' <summary>
    ''' Runs for two values of TrybStartu: a normal launch (Logowanie) and a database change from a
    ''' running window. The second skips argument parsing and folder setup but shares every check
    ''' that follows the database choice.
    ''' </summary>
    Private Sub Form1_Start()

        ' Holds the value given after /WR (the sending template code) or after /TSK (the task code
        ' passed to the scheduler form).
        Dim KodTSK As String = ""

        ' True means receivables that are due by the target day plus those already overdue (/D).
        ' False means only those due exactly on that day (/P).
        Dim zm_wez As Boolean = True

        ' Text appended to the start log entry; only the last job switch on the command line is
        ' recorded here.
        Dim [call] As String = ""

        Dim fm As New fm_konfiguracja_bazy
        Dim LoginfmLogin As GT_Login

        ' argument_level, DniDatyD and i's siblings declared here are not all read further down; i
        ' drives the argument loop.
        Dim argument_level(-1) As String

        Dim argument_Name As String
        Dim argument_Value As String

        Dim Zmiana As Boolean = False

        Dim dataRowWzo As DataRow
        ' Passed to GTLogFile as its first argument, then reused in automatic mode as the success
        ' flag of each add-then-send step.
        Dim TMPWzorzec As Boolean = True


        ' User id chosen for automatic mode; set to -1 once a matching row is found in DTPersonel.
        Dim OsobistyIdWz As Integer

        ' -1000 means no day offset was given. A /D or /P value that fails to parse is reset to
        ' it, and the range check later sends such runs down the no-offset path.
        Dim Dnidaty As Integer = -1000
        Dim DniDatyD As Integer = -1000
        ' Template id returned by IdWzorcaTyp; only values above 0 are logged as a chosen
        ' template.
        Dim IdWz As Integer = -1

        Dim i As Integer

        KodTSK = ""
        PrgInit = False
        ' Processes pending window messages so the form paints before the long, blocking start-up
        ' work.
        Me.Activate()
        Me.Refresh()
        Application.DoEvents()

        ' Clears the mode flags and licence state, so a database change started from a running
        ' window re-reads the licence from scratch instead of keeping the previous database's
        ' values.
        pSynchAutomatFS = False
        pSynchAutomatKSeF = False
        pSynchAutomatLem = False
        pSynchAutomatNal = False ' albo parameter /NL
        pSynchAutomatWez = False ' albo parameter /WZ
        pSynchAutomat = False
        LicInfo.CloseDBChange()
        licNazwa = "Wersja DEMO"
        okNip = "111-111-11-11"
        Licencja_Numer = 0
        SerwisInsert = False
        Login_Serwis = ""
        Haslo_Serwis = ""
        Demo = False
        DemoData = CDate("2039/12/31")
        LicencjaOpcje = 0


        ' Only a normal launch prepares folders and parses switches; a database change reuses the
        ' folders and connection values already in place.
        If TrybStartu = fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie Then

            ' Builds the folder chain LocalApplicationData, then a company folder, then
            ' Reg_Proj_XML, then TEMP. Each level must exist before the next is created.
            xml_konfig_dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "RALSAZA")
            Try
                If Not IO.Directory.Exists(xml_konfig_dir) Then IO.Directory.CreateDirectory(xml_konfig_dir)
            Catch ex As Exception
                ' LogFL does not exist yet at this point, so failures are reported through blad
                ' and the process ends.
                blad("Błąd tworzenia katalogu logu: " & xml_konfig_dir, ex, Nothing, Nothing)
                Application.DoEvents()
                End
            End Try

            xml_konfig_dir = IO.Path.Combine(xml_konfig_dir, Reg_Proj_XML)
            Try
                If Not IO.Directory.Exists(xml_konfig_dir) Then IO.Directory.CreateDirectory(xml_konfig_dir)
            Catch ex As Exception
                blad("Błąd tworzenia katalogu logu: " & xml_konfig_dir, ex, Nothing, Nothing)
                Application.DoEvents()
                End
            End Try

            TempDirApp = IO.Path.Combine(xml_konfig_dir, "TEMP")
            Try
                If Not IO.Directory.Exists(TempDirApp) Then IO.Directory.CreateDirectory(TempDirApp)
            Catch ex As Exception
                blad("Błąd tworzenia katalogu tymczasowego lokalnego: " & xml_konfig_dir, ex, Nothing, Nothing)
                Application.DoEvents()
                End
            End Try

            Try
                TempDir = ""
                ' Prefers the user's TEMP variable. The app's own TEMP folder is used when the
                ' variable is empty, names a missing folder, or cannot be read; /T below can still
                ' override it.
                TempDir = Environment.GetEnvironmentVariable("TEMP", EnvironmentVariableTarget.User)
                If (String.IsNullOrEmpty(TempDir) OrElse (Not IO.Directory.Exists(TempDir))) Then
                    TempDir = TempDirApp
                End If
            Catch ex As Exception
                TempDir = TempDirApp
            End Try


            ' Index 0 is the program path and is compared like any other argument. Switches match
            ' case-insensitively through ToUpper. A switch that takes a value advances i past it,
            ' so the value is not read as a switch.
            For i = 0 To Environment.GetCommandLineArgs.Length - 1
                argument_Name = Environment.GetCommandLineArgs(i)

                ' Several job switches may be given together; each sets its own flag, and all of
                ' them run in the automatic section further down.
                If argument_Name.ToUpper = "/WZ" Then
                    pSynchAutomatWez = True
                    [call] = " Wezwań"
                End If

                ' /TSK short-circuits everything: it opens the scheduler form for the next
                ' argument and ends the process before any database login. When /TSK is the last
                ' argument, it is silently ignored.
                If argument_Name.ToUpper = "/TSK" Then
                    If Not ((i + 1) > Environment.GetCommandLineArgs.Length - 1) Then
                        argument_Value = Environment.GetCommandLineArgs(i + 1)
                        If Not String.IsNullOrEmpty(argument_Value) Then KodTSK = argument_Value.Replace("""", "")
                        Dim fm1 As New fm_HarmonogramZadan
                        ' The form is shown only if UstawDBSQL accepts the code; either way the
                        ' process ends afterwards.
                        If fm1.UstawDBSQL(KodTSK) Then
                            fm1.ShowDialog(Me)
                            fm1.Close()
                        End If
                        fm1.Dispose()
                        Application.DoEvents()
                        End
                    End If
                End If

                If argument_Name.ToUpper = "/NL" Then
                    pSynchAutomatNal = True
                    [call] = " Należności"
                End If

                If argument_Name.ToUpper = "/FS" Then
                    pSynchAutomatFS = True
                    [call] = " Faktur"
                End If

                If argument_Name.ToUpper = "/KSEF" Then
                    pSynchAutomatKSeF = True
                    [call] = " Faktur KSeF"
                End If

                If argument_Name.ToUpper = "/ML" Then
                    pSynchAutomatMailing = True
                    [call] = " Mailingu/Informacji"
                End If

                If argument_Name.ToUpper = "/Z" Then
                    ' /Z makes the database dialog ask for a choice even when only one database is
                    ' configured (see the Init call below).
                    Zmiana = True
                End If

                If argument_Name.ToUpper = "/NU" Then
                    pNieSprawdzajSesjiProgramu = True
                End If

                If argument_Name.ToUpper = "/NK" Then
                    pZabijSubiekt = True
                End If

                If argument_Name.ToUpper = "/WR" Then
                    If Not ((i + 1) > Environment.GetCommandLineArgs.Length - 1) Then
                        argument_Value = Environment.GetCommandLineArgs(i + 1)
                        ' /WR stores its value in KodTSK. In automatic mode IdWzorcaTyp later
                        ' resolves that code separately for each job type.
                        If Not String.IsNullOrEmpty(argument_Value) Then KodTSK = argument_Value.Replace("""", "")
                        i += 1
                    End If
                End If


                ' /D and /P share Dnidaty, so whichever appears last wins, together with its
                ' zm_wez setting. Example: "/D 3" sends receivables due by today+3 plus overdue
                ' ones; "/P 1" sends only those due tomorrow.
                If argument_Name.ToUpper = "/D" Then
                    If Not ((i + 1) > Environment.GetCommandLineArgs.Length - 1) Then
                        argument_Value = Environment.GetCommandLineArgs(i + 1)
                        If Not Int32.TryParse(argument_Value, Dnidaty) Then Dnidaty = -1000
                        zm_wez = True
                        i += 1
                    End If
                End If
                If argument_Name.ToUpper = "/P" Then
                    If Not ((i + 1) > Environment.GetCommandLineArgs.Length - 1) Then
                        argument_Value = Environment.GetCommandLineArgs(i + 1)
                        If Not Int32.TryParse(argument_Value, Dnidaty) Then Dnidaty = -1000
                        zm_wez = False
                        i += 1
                    End If
                End If

                If argument_Name.ToUpper = "/L" Then
                    If Not ((i + 1) > Environment.GetCommandLineArgs.Length - 1) Then
                        argument_Value = Environment.GetCommandLineArgs(i + 1)
                        ' /L and /T accept only folders that already exist; otherwise the defaults
                        ' computed above stay without any message.
                        If IO.Directory.Exists(argument_Value) Then xml_konfig_dir = argument_Value
                        i += 1
                    End If
                End If

                If argument_Name.ToUpper = "/T" Then
                    If Not ((i + 1) > Environment.GetCommandLineArgs.Length - 1) Then
                        argument_Value = Environment.GetCommandLineArgs(i + 1)
                        If IO.Directory.Exists(argument_Value) Then TempDir = argument_Value
                        i += 1
                    End If
                End If

                If argument_Name.ToUpper = "/?" Then
                    ' Shows the switch summary and ends the process without logging in.
                    JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<b>Parametry uruchamiania programu:</b>" & _
                                             "<cr>ObviRio <plik konfiguracyjny XML> <opcje>" & NewLine(1) & _
                                            "<b>Dostępne Opcje:</b><cr><cr>" & _
                                            "/WZ - Wysyłka automatyczna wezwań do zapłaty<cr>" & _
                                            "/NL - Wysyłka automatyczna informacji o należnościach" & NewLine(1) & _
                                            "/FS - Wysyłka automatyczna faktur sprzedaży/korekt" & NewLine(1) & _
                                            "         WYMAGANA Sfera dla Subiekta GT" & NewLine(1) & _
                                            "/KSEF - Wysyłka automatyczna faktur sprzedaży/korekt do KSEF" & NewLine(1) & _
                                            "         WYMAGANA Sfera dla Subiekta GT" & NewLine(1) & _
                                            "/ML - Wysyłka automatyczna informacji do kontrahentów (mailingu)" & NewLine(1) & _
                                            "/Z - Zmiana aktualnie używanej bazy programu" & NewLine(1) & _
                                            "/L <nazwa katalogu> - Katalog do zapisu logu działania programu" & NewLine(1) & _
                                            "/WR <nazwa wzorca> - Nazwa wzorca wysyłki, który ma być użyty" & NewLine(1) & _
                                            "/D <Ilość dni> - Parametr ilość dni do wysyłki Należności" & NewLine(1) & _
                                            "    Oznacza to, że wysłane zostaną należności przeterminowane" & NewLine(1) & _
                                            "    oraz te, których termin płatności jest nie później niż na" & NewLine(1) & _
                                            "    dzień dzisiejszy + Ilość dni. Dni mogą być -365..720" & NewLine(1) & _
                                            "/P <Ilość dni> - Parametr ilość dni do wysyłki Należności" & NewLine(1) & _
                                            "    Wysłanie należności, których terminn płatności przypada dokładnie na" & NewLine(1) & _
                                            "    dzień dzisiejszy + Ilość dni. Dni mogą być -365..720" & NewLine(1) & _
                                            "    Czyli /P 1 oznacza wysłanie należności, który termin przypada" & NewLine(1) & _
                                            "    na jutro (+1 dzień)" & NewLine(1) & _
                                            "/T <nazwa katalogu> - Katalog tymczasowy do zapisu plików" & NewLine(1) & _
                                            "/L <nazwa katalogu> - Katalog do zapisu pliku logu" & NewLine(1) & _
                                            "/NU - Nie sprawdzaj czy jest już uruchomiony program do wysyłki (niezalecane)" & NewLine(1) & _
                                            "/NK - Zamknij istniejące sesje programów Subiekt/Navireo",
                                            "Parametry uruchomieniowe programu",
                                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Application.DoEvents()
                    End
                End If


            Next

            ' The log is created only after the switches are parsed, so a folder given with /L
            ' takes effect for the whole run.
            LogFL = New GTLogFile(TMPWzorzec, xml_konfig_dir, False)

            ' Automatic mode is on when at least one job switch was given; later checks use
            ' pSynchAutomat to choose between dialogs and e-mailed logs.
            If pSynchAutomatWez Or pSynchAutomatLem Or pSynchAutomatNal Or pSynchAutomatFS Or pSynchAutomatMailing Or pSynchAutomatKSeF Then
                pSynchAutomat = True
            Else
                pSynchAutomat = False
            End If

            LogFL.ZapiszLog("Uruchomiono program na komputerze: " & Environment.MachineName & " w trybie : " & If(pSynchAutomat, "automatycznej obsługi/wysyłki:" & [call], "trybie normalnego okna"), False)

            fm.XMLDirFullAccess = True
            ' Init failure means the configuration dialog could not be prepared; nothing is
            ' connected yet, so the process just ends.
            If Not fm.Init(Me, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, Reg_Proj, Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany, "", "", "", False, If(Zmiana, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.LogowanieDoBazyNawetJakJestJedna, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy), "") Then
                LogFL.ZapiszLog("Błąd uruchomienia, logowanie do bazy. Etap 1", True)
                If pSynchAutomat Then WyslijLogEmail()
                Application.DoEvents()
                End
            End If

            ' Without com_dll the dialog appears only when no database was preselected. With
            ' com_dll the login user, name and password come straight from fm, and the later
            ' interactive login is skipped because GTUserId is then set.
            If Not fm.com_dll Then
                If String.IsNullOrEmpty(fm.SQLWybranaBaza) Then
                    fm.ShowDialog(Me)
                End If
            Else
                Myconn.GTUserId = fm.com_GTUserID
                Myconn.GTUserNazwiskoImie = fm.com_GTUserNazwiskoImie
                GT_Login.UstawGTUserHaslo(fm.com_GTUserPasswd, Myconn, True)

            End If
            ' fmResult covers both paths above; a cancelled or failed choice ends the process.
            If Not fm.fmResult Then
                LogFL.ZapiszLog("Błąd uruchomienia, logowanie do bazy. Etap 2", True)
                If pSynchAutomat Then WyslijLogEmail()
                Application.DoEvents()
                End
            End If

        Else

            ' Database change: the dialog starts from the current connection's server, login,
            ' password and authentication mode.
            LogFL.ZapiszLog("Wywołano zmianę bazy na komputerze: " & Environment.MachineName, False)

            fm.XMLDirFullAccess = True
            If Not fm.Init(Me, fm_konfiguracja_bazy.RodzajUzyciaEnum.ZmianaBazy, Reg_Proj, Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany, Myconn.SqlSrv, Myconn.SqlLogin, Myconn.SqlHaslo, Myconn.WinAuth, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBaze, "") Then
                LogFL.ZapiszLog("Błąd uruchomienia, logowanie do bazy. Etap 1", True)
                If pSynchAutomat Then WyslijLogEmail()
                Application.DoEvents()
                End
            End If

            fm.ShowDialog(Me)
            ' Cancelling a database change returns without ending, so the running window keeps its
            ' current database.
            If Not fm.fmResult Then
                Exit Sub
            End If

            ' Clears the previous user, warehouse and till so that, with GTUserId at -1, the login
            ' dialog further down asks for a user in the new database.
            Myconn.GTMagazynId = -1
            Myconn.GTUserId = -1
            Myconn.GTUserNazwiskoImie = ""
            Myconn.GTUserHaslo = ""
            Myconn.GTMagazynId = -1

            Myconn.Navireo = False
            Myconn.GTKasaId = -1
            Myconn.GTUserHasloOdkodowaneOK = False
            Myconn.GTUserHasloOdkodowane = ""

        End If

        ' Copies the chosen server and database into Myconn; fm is not used after this.
        fm.UstawSQLDaneBaza(Myconn)
        fm.Dispose()

        ' Checked before UstawSQL, so an unsupported database is rejected before the program's own
        ' connection setup runs.
        If Myconn.GTWersja < 8700 Then
            blad("Wersja GT starsza niż wymagana 1." & CShort(8700).ToString() & ". Dalsza praca nie możliwa.", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd. Wersja GT starsza niż wymagana 1." & CShort(8700).ToString() & ". Dalsza praca nie możliwa.", True)
            If pSynchAutomat Then WyslijLogEmail()
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End If

        If Not UstawSQL(Myconn, Reg_Proj, Me, "") Then
            LogFL.ZapiszLog("Błąd połączenia z bazą podmiotu", True)
            If pSynchAutomat Then WyslijLogEmail()
            Application.DoEvents()
            End
        End If

        ' With Myconn.Navireo set, only LicencjaOpcje equal to 1000 lets the program continue.
        If Myconn.Navireo And Not (LicencjaOpcje = 1000) Then
            blad("Proszę zakupić licencję dla Navireo. Dalsza praca nie możliwa.", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Proszę zakupić licencję dla Navireo. Dalsza praca nie możliwa.", True)
            If pSynchAutomat Then WyslijLogEmail()
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End If

        LogFL.ZapiszLog("Podmiot: " & Myconn.GTNazwaPodmiotu.Trim, False)

        ' A failed licence read always ends the process. The error is logged and shown or e-mailed
        ' only when the failure is not a licence update that needs a restart.
        If Not LicInfo.ReadLicenseDB(Myconn.SqlConn, False, "", False, 15) Then

            If LicInfo.LicencjaZaktualizowanaWymaganyRestart = False Then
                LogFL.ZapiszLog("Błąd uruchomienia. Błędne dane licencyjne.", True)
                If pSynchAutomat Then WyslijLogEmail() Else blad("Błąd uruchomienia. Błędne dane licencyjne.", Nothing, Nothing, Nothing)
            End If
            Application.DoEvents()
            End

        End If

        ' Automatic runs first clear leftover helper processes; /NK additionally closes the
        ' running desktop program for the detected product.
        If pSynchAutomat Then
            If SesjaProgramu.ZabijSugestie(If(Myconn.Navireo, ProduktEnum.Navireo, ProduktEnum.SubiektGT)) Then
                LogFL.ZapiszLog("Zmknięto awaryjnie proces sugestie.exe i program Subiekt/Navireo", False)
            End If
        End If
        If pSynchAutomat AndAlso pZabijSubiekt Then
            SesjaProgramu.ZamknijProgramGT(If(Myconn.Navireo, ProduktEnum.Navireo, ProduktEnum.SubiektGT))
            LogFL.ZapiszLog("Zmknięto awaryjnie program Subiekt/Navireo", False)
        End If

        ' Loads active users (uz_Status=1) sorted by surname. uz_Login joins surname and first
        ' name with a space, trimmed, for example "Nowak Jan". The automatic user lookup below
        ' reads this table.
        If Not Wspolne_RALSAZA.sql_Select(Myconn.SqlConn, True, DTPersonel, "SELECT uz_id, uz_Imie, uz_Nazwisko, LTRIM (RTRIM (uz_Nazwisko+' '+uz_Imie)) as uz_Login, uz_Haslo, adr_Id FROM dbo.pd_Uzytkownik U LEFT JOIN dbo.adr__Ewid A ON (A.adr_TypAdresu=15 AND A.adr_IdObiektu=U.uz_Id) WHERE uz_Status=1 ORDER BY uz_Nazwisko, uz_Imie", Nothing, Nothing, 1500, Nothing) Then
            If Not pSynchAutomat Then
                blad("Błąd odczytu danych personelu", Nothing, Nothing, Nothing)
            End If
            LogFL.ZapiszLog("Błąd odczytu danych personelu", True)
            If pSynchAutomat Then WyslijLogEmail()
            Application.DoEvents()
            End
        End If

        ' The five sections share one table key and differ only in the second argument (0 to 4).
        ' They must exist before UstawUstawieniaDomyslne and every later konf read.
        konf = New Konfiguracja_RALSAZA(Myconn.SqlConn, 0, 42, Nothing)
        konfFS = New Konfiguracja_RALSAZA(Myconn.SqlConn, 1, 42, Nothing)
        konfNal = New Konfiguracja_RALSAZA(Myconn.SqlConn, 2, 42, Nothing)

        konfMailing = New Konfiguracja_RALSAZA(Myconn.SqlConn, 3, 42, Nothing)
        konfKsef = New Konfiguracja_RALSAZA(Myconn.SqlConn, 4, 42, Nothing)

        ' The login dialog appears only in interactive mode when no user came from the database
        ' dialog. In automatic mode the user is always taken from the configuration, even if one
        ' was already set.
        If (Myconn.GTUserId <= 0) And Not pSynchAutomat Then
            LoginfmLogin = New GT_Login()
            If LoginfmLogin.Init(Myconn.SqlConn, Reg_Proj_XML, False, -1, "") Then
                LoginfmLogin.ShowDialog(Me)

                ' A negative fmResult means the login was refused or cancelled, and the process
                ' ends.
                If LoginfmLogin.fmResult >= 0 Then
                    LoginfmLogin.UstawUzytkownikGT(Myconn)
                    LogFL.ZapiszLog("Zalogowano do programu jako: " _
                                        & Myconn.GTUserNazwiskoImie, False)
                    LoginfmLogin.Dispose()
                Else

                    LogFL.ZapiszLog("Błąd logowania do bazy GT", True)
                    If pSynchAutomat Then WyslijLogEmail()
                    Application.DoEvents()
                    End
                End If
            Else
                LogFL.ZapiszLog("Błąd logowania do bazy GT", True)
                If pSynchAutomat Then WyslijLogEmail()
                End
            End If
        Else

            If pSynchAutomat Then
                ' Uses the user id stored in konf.VInt5; values of 0 or below fall back to user id
                ' 1.
                If konf.VInt5 > 0 Then
                    OsobistyIdWz = konf.VInt5
                Else
                    OsobistyIdWz = 1
                End If

                dataRowWzo = Nothing
                ' After a For Each, the loop variable holds the last row visited, not Nothing. A
                ' match is therefore recognised by OsobistyIdWz being set to -1 and Exit For
                ' leaving dataRowWzo on that row. An empty DTPersonel leaves dataRowWzo as
                ' Nothing.
                For Each dataRowWzo In DTPersonel.Rows
                    If dataRowWzo("uz_id") = OsobistyIdWz Then
                        OsobistyIdWz = -1
                        Exit For
                    End If
                Next
                If dataRowWzo IsNot Nothing AndAlso OsobistyIdWz < 0 Then
                    Myconn.GTUserId = CInt(dataRowWzo("uz_Id"))
                    Myconn.GTUserNazwiskoImie = CStr(dataRowWzo("uz_Login"))
                    GT_Login.UstawGTUserHaslo(CStr(dataRowWzo("uz_Haslo")), Myconn, True)
                Else
                    LogFL.ZapiszLog("Błąd logowania do bazy GT. Brak podanego użytkownika", True)
                    If pSynchAutomat Then WyslijLogEmail()
                    Application.DoEvents()
                    End
                End If
            End If
        End If
        ' The session record needs the final user id, so it is created only after both login
        ' paths.
        pSesjaId = New SesjaProgramu(Myconn.SqlConn, 42, Myconn.GTUserId, -1)

        TworzTabele()

        ' When this NIP check matches, pZalmera is set and the conversion menu item with its
        ' separator is shown.
        If SprawdzNip(Myconn.SqlConn, "0000000000", False, Nothing) Then
            pZalmera = True
            PrzekształcanieLEMATToolStripMenuItem.Visible = True
            ToolStripSeparator3.Visible = True
        End If

        If SprawdzNip(Myconn.SqlConn, GarlaraNIP, False, Nothing) Then
            IsGarlara = True
            rb_nal.Visible = False
            rb_wez.Visible = False
            rb_Mailing.Visible = False
            Reg_Proj = "Wysyłka Faktur Sprzedaży"

        End If

        ' Runs before the version checks below, so a freshly created configuration already holds
        ' the current version in konf.VInt10 and skips the update prompt.
        UstawUstawieniaDomyslne()

        Me.Text = Reg_Proj & " - " & Myconn.GTNazwaPodmiotu
        Me.lb_Status.Text = "Zalogowano: " & Myconn.GTUserNazwiskoImie & "  Wersja SQL " & Myconn.SqlConn.ServerVersion
        pg1.Visible = False


        ' konf.VInt10 is the program version last stored in the database; a stored value below 107
        ' stops the start.
        If konf.VInt10 < 107 Then
            blad("Zbyt nowa wersja programu. Skontaktuj się z RALSAZA aby zaktualizować program. Ostatnio uruchamiana: " & konf.VInt10.ToString(), Nothing, Nothing, Nothing)
            Myconn.SqlConn.Close()
            LogFL.ZapiszLog("Błąd. Zbyt nowa wersja programu. Skontaktuj się z RALSAZA aby zaktualizować program. Ostatnio uruchamiana: " & konf.VInt10.ToString(), True)
            WyslijLogEmail()
            Application.DoEvents()
            End
        End If


        If pSynchAutomat Then
            ' Automatic runs never update or downgrade: the stored version must equal this
            ' program's version exactly.
            If konf.VInt10 <> Reg_Proj_Wersja_Int Then
                Myconn.SqlConn.Close()
                LogFL.ZapiszLog("Błąd. Uruchomiono w trybie automatycznym inną wersję programu, niż ostatnio uruchamiana: " & konf.VInt10.ToString(), True)
                WyslijLogEmail()
                Application.DoEvents()
                End
            End If
        End If

        ' Clamps the first four money settings to at least 1, so a zero or negative stored value
        ' becomes 1.
        If konf.VMoney1 < 1 Then konf.VMoney1 = 1
        If konf.VMoney2 < 1 Then konf.VMoney2 = 1
        If konf.VMoney3 < 1 Then konf.VMoney3 = 1
        If konf.VMoney4 < 1 Then konf.VMoney4 = 1

        ' The update steps run in ascending order. Each is guarded by the stored version, which is
        ' only replaced after all steps, so a database stored at 125 runs every step from
        ' UpdateTo1_28 onwards. Answering No ends the process without changing anything.
        If konf.VInt10 < Reg_Proj_Wersja_Int Then
            If MsgBox("Uwaga !!!" & Environment.NewLine & "Uruchomiono nowszą wersję programu. Wymagana jest aktualizacja programu na wszystkich stanowiskach. Czy kontynuować ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie aktualizacja programu") = MsgBoxResult.Yes Then
                If konf.VInt10 < 120 Then UpdateTo1_20()
                If konf.VInt10 < 128 Then UpdateTo1_28()
                If konf.VInt10 < 200 Then UpdateTo2_00()
                If konf.VInt10 < 210 Then UpdateTo2_10()
                If konf.VInt10 < 220 Then UpdateTo2_20()

                konf.VInt10 = Reg_Proj_Wersja_Int
                konf.WriteConfig(Nothing, Nothing)
            Else
                Myconn.SqlConn.Close()
                Application.DoEvents()
                End
            End If
        End If


        ' Running an older program than the one last stored always ends the process, whatever the
        ' answer. WTpm offers the self-update only when update info is available and its version
        ' is not lower than the stored one.
        If konf.VInt10 > Reg_Proj_Wersja_Int Then

            Dim WTpm As Boolean = False

            If NowaWersja.UpdateInfoVersion() Then
                If Not NowaWersja.NewProgramVersion < konf.VInt10 Then
                    WTpm = True
                End If
            End If

            If MsgBox("Uwaga !!!" & Environment.NewLine & "Uruchomiono starszą wersję programu, niż ostatnio uruchamiana na innych stanowiskach (wersja: " & konf.VInt10.ToString() & ")." & NewLine(1) & _
                      "Proszę dokonać aktualizacji programu. " & NewLine(1) & If(WTpm, "Czy dokonać automatycznej aktualizacji ?", "Czy otworzyć stronę WWW do pobrania najnowsze wersji programu ?"), vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie aktualizacja programu") = MsgBoxResult.Yes Then
                If WTpm Then
                    If NowaWersja.DownloadUpdateFiles("", "", pg1) Then
                        If Not NowaWersja.UpdateMainProgram("") Then
                            blad("Błąd aktualizacji programu", Nothing, Nothing, Nothing)
                        End If
                    Else
                        blad("Błąd pobrania nowej wersji programu", Nothing, Nothing, Nothing)
                    End If
                Else
                    Process.Start("http://www.producent.example/index.php/wysylka-faktur-wezwan-naleznosci")
                End If
            End If


            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End If


        ' Init_Form failing here is fatal; it runs again below if custom fields still have to be
        ' created.
        If Not Init_Form() Then
            LogFL.ZapiszLog("Błąd. Nie udała się inicjalizacja programu", True)
            If pSynchAutomat Then WyslijLogEmail()
            Application.DoEvents()
            End
        End If


        ' Demo is turned on when SprawdzNip does not find okNip in the database; the demo check
        ' below then decides whether the start may continue.
        If Not SprawdzNip(Myconn.SqlConn, okNip, False, Nothing) Then Demo = True

        If Not Konfiguracja_RALSAZA.SprawdzWersjaDemoCzasowa(42, Demo, CBool(WersjaDoPisania), WersjaUprawenien, Myconn.SqlConn, Reg_Proj, DemoData, Licencja_Numer, WerDem, okNip, pSynchAutomat, "<c><b>Aktywowano czasową wersję próbną programu <RegProj></b><cr>" & "Wersja DEMO aktywna do dnia: <DemoData><cr>" & "Po minięciu okresu testowego funkcjonalność programu zostanie ograniczona do pracy z podmiotem DEMO o NIP 111-11-11-111", "<c><b>Uruchomiono wersję testową programu.</b><cr>Program będzie działał bez ograniczeń do dnia: <DemoData>", "<c><b>Uruchomiono wersję DEMO programu. Minął czas testowy.</b><cr>" & "Program bez ograniczeń działa tylko z podmiotem DEMO " & "o numerze NIP 111-11-11-111") Then
            Myconn.SqlConn.Close()
            LogFL.ZapiszLog("Błąd. Minęła wersja DMEO", True)
            If pSynchAutomat Then WyslijLogEmail()
            Application.DoEvents()
            End
        End If

        If Not WgrajPlikiWzorcowEmail() Then
            LogFL.ZapiszLog("Błąd. Nie udała się inicjalizacja programu. Problem z wgranie wzorców Email", True)
            If pSynchAutomat Then WyslijLogEmail()
            Application.DoEvents()
            End
        End If


        ' konf.VBool3 false means the custom fields have not been created yet. After
        ' ZalozPolaWlasne the form is initialised again so it can see them.
        If Not konf.VBool3 Then
            ZalozPolaWlasne()
            If Not Init_Form() Then
                Myconn.SqlConn.Close()
                LogFL.ZapiszLog("Błąd. Nie udała się ponowna inicjalizacja programu po założeniu pól własnych", True)
                If pSynchAutomat Then WyslijLogEmail()
                End
            End If
        End If

        CmbM_LogStatus.WybierzDowolny()

        ' A session id failure is fatal only in automatic mode; interactive users are warned that
        ' some settlements may not be shown.
        If Not Wspolne_RALSAZA.SetInsertGT_pd_Sesja(Myconn.GTUserId, pdSesjaApplicationId.Subiekt, Myconn.SqlConn) Then
            If pSynchAutomat Then
                Myconn.SqlConn.Close()
                LogFL.ZapiszLog("Błąd ustawienia sesji dostępu", True)
                If pSynchAutomat Then WyslijLogEmail()
                Application.DoEvents()
                End
            Else
                Wspolne_RALSAZA.blad("Nie udało się ustawić identyfikatora sesji dla Insert GT/Navireo. Mogą być pokazywane " & "niewszystkie rozrachunki przy pracy z programami profilującymi", Nothing, Nothing, Nothing)
            End If
        End If

        ' Acts only for a stored value from 5 to 12. The registry value is replaced only when it
        ' already exists, parses as 1 to 12 and differs. A second value is then set to 1 alongside
        ' it. Registry errors are logged and never stop the start.
        If konf.VMoney5 > 4 AndAlso konf.VMoney5 < 13 Then
            Dim _regKey As Microsoft.Win32.RegistryKey
            Dim _regKeyCurrentUser As Microsoft.Win32.RegistryKey
            Dim okk As Integer = 8
            _regKeyCurrentUser = Microsoft.Win32.Registry.CurrentUser
            Try
                _regKey = _regKeyCurrentUser.OpenSubKey(_keyNameRegistyKey, True)
                If _regKey IsNot Nothing Then
                    Dim tempX As Object = _regKey.GetValue(_valueNameRegistry1)
                    If tempX IsNot Nothing AndAlso Integer.TryParse(tempX.ToString(), okk) AndAlso okk > 0 AndAlso okk < 13 AndAlso okk <> konf.VMoney5 Then
                        _regKey.SetValue(_valueNameRegistry1, Int(konf.VMoney5), Microsoft.Win32.RegistryValueKind.DWord)
                        _regKey.SetValue(_valueNameRegistry2, 1, Microsoft.Win32.RegistryValueKind.DWord) ' Flaga
                    End If
                    _regKey.Close()
                Else
                    LogFL.ZapiszLog("Nie udało się ustawić wpisu do rejestru do poprawnej jakości eksportu PDF. Brak odpowiednich wpisów w rejestrze. Prawdopodobnie nie było na tym stanowisku nigdy eksportu plików PDF lub próby drukowania z Insert GT", False)
                End If

            Catch ex As Exception
                LogFL.ZapiszLog("Nie udało się ustawić wpisu do rejestru do poprawnej jakości eksportu PDF. Bład: " & ex.Message, False)
            End Try
        End If

        LogFL.ZapiszLog("Katalog z plikami logu " & xml_konfig_dir & "       Katalog tymczasowy: " & TempDir, False)

        ' Each job runs in a fixed order: KSeF, FS, receivables, demands, mailing. A failed add or
        ' send step marks WynikAutomatu false but does not skip the later jobs. After all jobs,
        ' the process ends.
        If pSynchAutomat Then
            TMPWzorzec = True
            Dim WynikAutomatu As Boolean = True
            If Not CzyKonfiguracjaOK() Then
                Myconn.SqlConn.Close()
                LogFL.ZapiszLog("Błąd. Program nie został skonfigurowany. Bez poprawnej konfiguracji nie może działać prawidłowo.", True)
                WyslijLogEmail()
                Application.DoEvents()
                End
            End If

            If pSynchAutomatKSeF Then
                LogFL.ZapiszLog("Automatyczna wysyłka dokumentów sprzedaży FS/KFS do KSeF", False)
                ' Sending runs only when adding the documents succeeded; the same add-then-send
                ' pattern is used for the FS, receivables and demand jobs.
                TMPWzorzec = DodajKSeFAutomatem(Date.Now)
                If TMPWzorzec Then
                    TMPWzorzec = WysylkaKSeF(True)
                End If
                If Not TMPWzorzec Then WynikAutomatu = False
                LogFL.ZapiszLog("Zakończono wysyłka dokumentów sprzedaży FS/KFS do KSeF", False)
            End If

            If pSynchAutomatFS Then
                ' The second argument selects the template type for KodTSK: 1 here, 2 for
                ' receivables, 3 for demands and 5 for mailing.
                IdWz = IdWzorcaTyp(KodTSK, 1)
                LogFL.ZapiszLog("Automatyczna wysyłka dokumentów sprzedaży FS/KFS", False)
                If IdWz > 0 Then
                    LogFL.ZapiszLog("   Wybrany wzorzec " & KodTSK, False)
                End If
                TMPWzorzec = DodajFakturyAutomatem(Date.Now)
                If TMPWzorzec Then
                    TMPWzorzec = WysylkaPowiadomien(True, IdWiadomosciEnum.InfoFS, Date.Now, IdWz)
                End If
                If Not TMPWzorzec Then WynikAutomatu = False
                LogFL.ZapiszLog("Zakończono wysyłka dokumentów sprzedaży FS/KFS", False)
            End If

            If pSynchAutomatNal Then
                IdWz = IdWzorcaTyp(KodTSK, 2)
                LogFL.ZapiszLog("Automatyczna wysyłka informacji o należnościach", False)
                If IdWz > 0 Then
                    LogFL.ZapiszLog("   Wybrany wzorzec " & KodTSK, False)
                End If

                ' Offsets from -365 to 720 select a target day of today plus Dnidaty. Anything
                ' else, including the -1000 default, adds receivables up to a far-future date
                ' together with overdue ones.
                If Dnidaty >= -365 AndAlso Dnidaty <= 720 Then
                    LogFL.ZapiszLog("   Wybrana data " & dt2str(Date.Now.AddDays(Dnidaty), Daty2StrEnum.Dt2StrPolska) & " Należności " & If(zm_wez, "na dzień + przeterminowane)", "tylko na dzień"), False)
                    TMPWzorzec = DodajNaleznosciAutomatem(Date.Now.AddDays(Dnidaty), zm_wez)
                Else
                    TMPWzorzec = DodajNaleznosciAutomatem(New Date(2199, 12, 31), True)
                End If
                If TMPWzorzec Then
                    ' The send date uses the offset whenever Dnidaty is not -1000, so an offset
                    ' outside the range above still moves the send date.
                    TMPWzorzec = WysylkaPowiadomien(True, IdWiadomosciEnum.InfoNal, If(Dnidaty > -1000, Date.Now.AddDays(Dnidaty), Date.Now), IdWz)
                End If
                If Not TMPWzorzec Then WynikAutomatu = False
                LogFL.ZapiszLog("Zakończono wysyłka informacji o należnościach", False)
            End If

            If pSynchAutomatWez Then
                IdWz = IdWzorcaTyp(KodTSK, 3)
                LogFL.ZapiszLog("Automatyczna wysyłka wezwań do zapłaty", False)
                If IdWz > 0 Then
                    LogFL.ZapiszLog("   Wybrany wzorzec " & KodTSK, False)
                End If
                TMPWzorzec = DodajWezwaniaAutomatem(Date.Now, IdWz)
                If TMPWzorzec Then
                    TMPWzorzec = WysylkaPowiadomien(True, IdWiadomosciEnum.WezwanieEmail, Date.Now, IdWz)
                End If
                If Not TMPWzorzec Then WynikAutomatu = False
                LogFL.ZapiszLog("Zakończono wysyłka wysyłka wezwań do zapłaty", False)
            End If

            If pSynchAutomatMailing Then
                IdWz = IdWzorcaTyp(KodTSK, 5)
                LogFL.ZapiszLog("Automatyczna wysyłka informacji do klientów/Mailing", False)
                If IdWz > 0 Then
                    LogFL.ZapiszLog("   Wybrany wzorzec " & KodTSK, False)
                End If
                LogFL.ZapiszLog("Zakończono wysyłka informacji do klientów/Mailing", False)
            End If

            Try
                ' Closing the connection and clearing the pools happens before End; failures here
                ' are ignored so that the log e-mail can still go out.
                Myconn.SqlConn.Close()
                SqlConnection.ClearAllPools()
            Catch ex As Exception
            End Try
            ' The log e-mail is sent only when any of the branches above failed.
            If Not WynikAutomatu Then
                WyslijLogEmail()
            End If
            Application.DoEvents()
            End
        Else
            ' The permission list in konf.VStrL9 is checked only for user ids above 1, so user id
            ' 1 always passes.
            If Myconn.GTUserId > 1 Then
                If Not SprawdzCzyJestIDSQL(konf.VStrL9, Myconn.GTUserId) Then
                    MeTopMost(Me)
                    blad("Użytkownik nie ma uprawnień do uruchomienia programu do Wysyłki Faktur/Należności", Nothing, Nothing, Nothing)
                    LogFL.ZapiszLog("Próba uruchomienia programu bez uprawnień: " & Myconn.GTUserNazwiskoImie, True)
                    Application.DoEvents()
                    End
                End If
            End If

        End If

        LoadFlagaKsefStatus()

        ' The stored log period is kept only for the values 0 to 7, 11 and 12; anything else
        ' becomes 7. Example: a stored 9 or 15 becomes 7, while 11 stays.
        Dim DataInt As Integer = GetRegData("LogOkres")
        If DataInt < 0 Or DataInt = 10 Or DataInt = 9 Or DataInt = 8 Or DataInt > 12 Then DataInt = 7
        GT_Okres.Init(lk_Okres, CType(DataInt, enumWyborDatyOkresy))
        ' Attached after Init, so every later period change reloads the log.
        AddHandler GT_Okres.PoZmianieDaty, AddressOf reload_log


        CmbMFS_Wys.Init(lk_wzorzec_wysylki, True, "Wzorzec domyślny dla wysyłki", False, "(brak)", False)

        ' The two options mirror the /D (id 1) and /P (id 2) meanings; id 1 is preselected.
        If CmbM_auto_nal_dzien.Init(lk_auto_nal_dzien, False, "", False, "", False) Then
            CmbM_auto_nal_dzien.Dodaj("Na dzień + przetermin.", 1, False, Nothing, "")
            CmbM_auto_nal_dzien.Dodaj("Tylko na dzień", 2, False, Nothing, "")
            CmbM_auto_nal_dzien.WybierzOpcjeID(1)
        End If

        ' Unlike the automatic path, an incomplete configuration only warns here and the window
        ' still opens.
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Bez poprawnej konfiguracji nie może działać prawidłowo.", Nothing, Nothing, Nothing)
        End If

        rb_fs_kfs.Checked = True

        ' PrgInit stays False from the start of this method until all the controls above are set
        ' up.
        PrgInit = True

        ' Sets up the grids, then calls the refresh link handler directly with empty arguments to
        ' load the first data.
        UstawDGV(True, True)
        lb_odswiez_LinkClicked(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Writes the settings that a new database needs (after the tables exist) and normalises blank
    ''' lists. Part of the start; tests prepare their database with it too.
    ''' </summary>
    Friend Shared Sub UstawUstawieniaDomyslne()
        ' Each section is written only when its DefaultData is True. Every WriteConfig persists
        ' that section immediately, so later code reads the stored values.
        If konf.DefaultData Then
            konf.VStr1 = ""
            konf.VStr2 = ""
            konf.VStr3 = ""
            konf.VStr4 = ""
            konf.VStr5 = ""
            konf.VStr6 = ""
            konf.VStr7 = ""
            konf.VStrL8 = ""
            ' "-1" stands for an empty id list in VStrL9 and VStrL10; the permission check at
            ' start-up reads VStrL9.
            konf.VStrL9 = "-1"
            konf.VStrL10 = "-1"
            konf.VBool1 = False
            konf.VBool2 = False
            konf.VBool3 = False
            konf.VBool4 = False
            konf.VBool5 = False
            konf.VBool6 = False
            konf.VBool7 = False
            konf.VBool8 = False
            konf.VBool9 = False
            konf.VBool10 = False
            konf.VMoney1 = 1
            konf.VMoney2 = 1
            konf.VMoney3 = 1
            konf.VMoney4 = 1
            ' -1 lies outside the 5 to 12 range, so the start-up registry adjustment is skipped
            ' until this value is set.
            konf.VMoney5 = -1
            konf.VInt1 = -1
            konf.VInt2 = -1999999999
            konf.VInt3 = 0
            konf.VInt4 = 5
            ' Matches the automatic-mode fallback user id of 1.
            konf.VInt5 = 1
            konf.VInt7 = -1
            konf.VInt8 = 0
            konf.VInt9 = 3
            ' Stores this program's version, so the start-up version checks treat a new database
            ' as already current.
            konf.VInt10 = Reg_Proj_Wersja_Int
            konf.WriteConfig(Nothing, Nothing)
        End If

        If konfFS.DefaultData Then
            konfFS.VInt1 = -1
            konfFS.VInt2 = -1
            konfFS.VInt3 = -1
            konfFS.VInt4 = -1
            konfFS.VInt5 = -1
            konfFS.VInt6 = -1
            konfFS.VInt7 = -1
            konfFS.VInt8 = -1
            konfFS.VInt9 = -1
            konfFS.VInt10 = -1
            konfFS.VStr1 = ""
            konfFS.VStr2 = ""
            konfFS.VStr3 = ""
            ' The date is taken when the defaults are written, in the Polish date format.
            konfFS.VStr4 = dt2str(Date.Today, Daty2StrEnum.Dt2StrPolska)
            ' Four values joined by Chr(253) as the list separator.
            konfFS.VStr5 = "2" & Chr(253) & "3" & Chr(253) & "4" & Chr(253) & "6"
            konfFS.VStr6 = ""
            konfFS.VStrL8 = "-1"
            konfFS.VStrL9 = ""
            konfFS.VBool1 = True
            konfFS.VBool2 = True
            konfFS.VBool3 = True
            konfFS.VBool4 = True
            konfFS.VBool5 = False
            konfFS.VBool6 = True
            konfFS.VBool7 = False
            konfFS.VBool8 = False
            konfFS.VBool9 = False
            konfFS.VBool10 = False
            konfFS.WriteConfig(Nothing, Nothing)
        End If

        If konfNal.DefaultData Then
            konfNal.VInt1 = -1
            konfNal.VInt2 = -1999999999
            konfNal.VInt3 = -1
            konfNal.VInt4 = 1
            konfNal.VInt5 = -1
            konfNal.VInt6 = -1999999999
            konfNal.VInt7 = -1
            konfNal.VInt8 = 1
            konfNal.VInt9 = 1
            konfNal.VInt10 = -1
            konfNal.VStr1 = "Elektroniczna kopia faktury"
            konfNal.VStr2 = ""
            konfNal.VStr3 = ""
            konfNal.VStr4 = "Elektroniczna kopia faktury"
            konfNal.VStr5 = ""
            konfNal.VStr6 = ""
            konfNal.VStr7 = dt2str(Date.Today, Daty2StrEnum.Dt2StrPolska)
            konfNal.VStrL8 = "-1"
            konfNal.VStrL9 = "-1"
            konfNal.VBool1 = True
            konfNal.VBool2 = True
            konfNal.VBool3 = True
            konfNal.VBool4 = True
            konfNal.VBool5 = True
            konfNal.VBool6 = True
            konfNal.VBool7 = True
            konfNal.VBool8 = True
            konfNal.VBool9 = True
            konfNal.VBool10 = True
            konfNal.VMoney1 = 45
            konfNal.VMoney2 = 45
            konfNal.VMoney3 = 45
            konfNal.VMoney4 = 45
            konfNal.VMoney5 = -1
            konfNal.WriteConfig(Nothing, Nothing)
        End If

        If konfMailing.DefaultData Then
            konfMailing.VInt1 = -1 ' the mailing's account; -1 sends through the default account
            konfMailing.VInt2 = -1999999999
            konfMailing.VInt3 = -1
            konfMailing.VInt4 = -1
            konfMailing.VInt5 = -1
            konfMailing.VInt6 = -1
            konfMailing.VInt7 = -1
            konfMailing.VInt8 = -1
            konfMailing.VStr1 = ""
            konfMailing.VStr2 = ""
            konfMailing.VStr3 = ""
            konfMailing.VStr4 = ""
            konfMailing.VStr5 = ""
            konfMailing.VStr6 = ""
            ' A fixed past date is written here.
            konfMailing.VStr7 = dt2str(New Date(1980, 1, 1), Daty2StrEnum.Dt2StrPolska)
            konfMailing.VBool1 = False
            konfMailing.VBool2 = True
            konfMailing.VBool3 = False
            konfMailing.VBool4 = False
            konfMailing.VBool5 = False
            konfMailing.VBool6 = False
            konfMailing.VBool7 = False
            konfMailing.WriteConfig(Nothing, Nothing)
        End If

        ' Only these KSeF fields are set; the other fields keep whatever the section holds by
        ' default.
        If konfKsef.DefaultData Then
            konfKsef.VStr1 = ""
            konfKsef.VStr4 = dt2str(New Date(2024, 1, 1), Daty2StrEnum.Dt2StrPolska)
            konfKsef.VInt1 = 50
            konfKsef.VBool1 = True
            konfKsef.VBool3 = False
            konfKsef.VInt8 = -1
            konfKsef.VInt9 = -1

            konfKsef.WriteConfig(Nothing, Nothing)
        End If

        ' This normalisation runs on every start, also for existing configurations. It turns a
        ' blank permission list into "-1" and writes only when a change was made.
        If String.IsNullOrEmpty(konf.VStrL9.Trim) Then
            konf.VStrL9 = "-1"
            konf.WriteConfig(Nothing, Nothing)
        End If

        If String.IsNullOrEmpty(konf.VStrL10.Trim) Then
            konf.VStrL10 = "-1"
            konf.WriteConfig(Nothing, Nothing)
        End If
    End Sub


#End Region


End Class
