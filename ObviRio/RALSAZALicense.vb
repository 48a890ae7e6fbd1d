Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' Holds the licence state of one program, identified by ProgramNumer, and the logic that fills it.
''' It decodes a licence text file, copies it into a shared database configuration record and back,
''' downloads it from a web service, times a trial period, keeps all workstations on one minimum
''' program version, and shows a subscription badge in the host form's menu. ReadLicenseDB is the
''' main entry point, and callers read the results through the read-only properties. Their defaults
''' describe an unlicensed demo.
''' </summary>
Public Class RALSAZALicense
    ''' <summary>
    ''' The values match the single type digit stored in a licence. The newer licence layout casts
    ''' that digit straight into this enum, so digits above 3 give values with no named member.
    ''' </summary>
    Public Enum eRodzajLiecncji As Integer
        Bezterminowa = 0
        Bezterminowa_AboUpd = 1
        Abonamentowa = 2
        DEMO = 3
    End Enum
    ''' <summary>
    ''' Stays True while no licence has been accepted. Because of this, ReadLicenseDB returns True
    ''' even when no source decodes, and the trial rules are applied separately by
    ''' SprawdzLicencjeDemo.
    ''' </summary>
    Public ReadOnly Property WersjaDemo As Boolean = True
    'Przechowywanie danych licencji
    Public ReadOnly Property DataWaznosci As Date = New Date(1980, 1, 1)
    ''' <summary>
    ''' Second date, read from the sixth line of the newer licence layout only. The older layout
    ''' leaves whatever value it had before.
    ''' </summary>
    Public ReadOnly Property DataWaznosci2 As Date = New Date(1980, 1, 1)
    ''' <summary>
    ''' Licence number 99999 gets special handling in SprawdzLicencjeDemo: the trial end date passed
    ''' in by the caller is used when the database confirms the licence NIP.
    ''' </summary>
    Public ReadOnly Property LicencjaNumer As Integer = 0
    ''' <summary>
    ''' Rights version from the licence. For non-subscription builds, ReadLicense and ReadLicenseDB
    ''' reject the licence when this is lower than WersjaUprawnienMin.
    ''' </summary>
    Public ReadOnly Property WersjaUprawnien As Integer = 0
    Public ReadOnly Property WersjaUprawnienMin As Integer = 0
    ''' <summary>
    ''' Filled by SprawdzCzyUruchomionoAktualnaWersjeProgramu from the shared database counter. It
    ''' stays -1 when that check never runs.
    ''' </summary>
    Public ReadOnly Property WersjaProgramuUruchomiona As Integer = -1
    ''' <summary>
    ''' Keeps the stored counter as it was before the user accepted a higher version, while
    ''' WersjaProgramuUruchomiona is then raised to the running version.
    ''' </summary>
    Public ReadOnly Property WersjaProgramuUruchomionaPrzedUpgrade As Integer = -1
    ''' <summary>
    ''' Taken from the second type digit of the licence. It is passed to SprawdzNip and chooses
    ''' which table WczytajInternetLicenseDB reads the company NIP from.
    ''' </summary>
    Public ReadOnly Property SerwisInsert As Boolean = False
    Public ReadOnly Property SerwisLogin As String = ""
    Public ReadOnly Property SerwisHaslo As String = ""
    Public ReadOnly Property ProgramNumer As Byte = 0
    Public ReadOnly Property LicencjaNazwa As String = "Wersja DEMO"
    Public ReadOnly Property LicencjaNIP As String = "111-111-11-11"
    Public ReadOnly Property LicencjaOpcje As Integer = 0
    Public ReadOnly Property LicencjaRodzaj As eRodzajLiecncji = eRodzajLiecncji.DEMO
    ''' <summary>
    ''' Timestamp of the licence source: the file's last write time, the database save time or the
    ''' download time. ReadLicenseDB compares it with the saved VDate1 to decide whether to save
    ''' again.
    ''' </summary>
    Public ReadOnly Property LicencjaWersjaData As Date = New Date(1950, 1, 1)
    ''' <summary>
    ''' Set when the user presses a button in one of the "buy an update" dialogs (result greater
    ''' than 0). The caller decides what to do about a restart.
    ''' </summary>
    Public ReadOnly Property LicencjaZaktualizowanaWymaganyRestart As Boolean = False
    ''' <summary>
    ''' One provider per instance. Its CurrentDate is the reference time for the trial and for
    ''' subscription expiry, instead of the local clock.
    ''' </summary>
    Public ReadOnly Property LicencjaDataProvider As New cDateTimeProvider("")
    ''' <summary>
    ''' Set only by the constructor. It switches the validity check from comparing rights versions
    ''' to checking the subscription type and date.
    ''' </summary>
    Public ReadOnly Property LicencjaAbonamentowa As Boolean = False
    ''' <summary>
    ''' When True, the version check ends the whole process with End if the user refuses an upgrade
    ''' or an older build is started.
    ''' </summary>
    Public Property ZakonczOdRazuProgramJesliZlaWersja As Boolean = True
    Public Property NieSprawdzajNowszejWersjiProgramu As Boolean = False

    ''' <summary>
    ''' The program's own version, passed to the constructor. Any value of 0 or less disables the
    ''' shared version check, both in ReadLicenseDB and in
    ''' SprawdzCzyUruchomionoAktualnaWersjeProgramu.
    ''' </summary>
    Private LWersjaProgramuUruchomionaTeraz As Integer = -1 '- ustawiane podczas sprawdzenia licencji

    ''' <summary>
    ''' Raw, still-encoded lines of the accepted licence. ZapiszLicBazaDanych stores them as they
    ''' are, and DecodeLic decodes them again each time they are read.
    ''' </summary>
    Dim LicenseData() As String = New String() {}
    ''' <summary>
    ''' Becomes True only after DecodeLic accepts a source. ReadLicenseDB uses it to re-save a
    ''' licence that was loaded earlier in this instance.
    ''' </summary>
    Dim LicenseStatusOK As Boolean = False
    ''' <summary>
    ''' The separator also marks the menu as already set up. SetUpMenu checks for it before adding
    ''' anything.
    ''' </summary>
    Dim LicenseStripSeparator1 As ToolStripSeparator = Nothing
    ''' <summary>
    ''' Declared WithEvents, so assigning a new item to this field connects the Click handler to
    ''' that item.
    ''' </summary>
    Private WithEvents LicenseFileToolStripMenuItem As ToolStripMenuItem = Nothing
    ''' <summary>
    ''' Connection used by every database call in the class. Methods that take an optional
    ''' connection replace it when one is given.
    ''' </summary>
    Dim LSqlConn As SqlConnection = Nothing
    Dim ProcToRunAfterOldVersion As EventHandler = Nothing
    ''' <summary>
    ''' Owner form for the waiting spinner and the subscription badge. Without it, both are skipped.
    ''' </summary>
    Dim WinFormMe As Form = Nothing

    ''' <summary>
    ''' Nothing is read here; ReadLicenseDB or ReadLicense must be called afterwards. The connection
    ''' is stored before SetUpMenu runs, and leaving AktualnaWersjaProgramu at -1 disables the
    ''' shared version check.
    ''' </summary>
    Public Sub New(ProgramId As Integer, MinWersjaUprawnien As Integer, Optional LicenseMenuItem As ToolStripMenuItem = Nothing, Optional SqlConn As SqlConnection = Nothing, Optional AktualnaWersjaProgramu As Integer = -1, Optional WersjaAbonamentowa As Boolean = False, Optional MeWinForm As Form = Nothing)
        ProgramNumer = ProgramId
        _WersjaUprawnienMin = MinWersjaUprawnien
        _LicencjaAbonamentowa = WersjaAbonamentowa
        WinFormMe = MeWinForm
        LSqlConn = SqlConn
        If LicenseMenuItem IsNot Nothing Then
            SetUpMenu(LicenseMenuItem)
        End If
        LWersjaProgramuUruchomionaTeraz = AktualnaWersjaProgramu
    End Sub

    ''' <summary>
    ''' Returns the instance to the unlicensed defaults and drops its reference to the connection
    ''' without closing it. ProgramNumer, LicencjaRodzaj, LicencjaAbonamentowa,
    ''' WersjaProgramuUruchomionaPrzedUpgrade, the owner form and the menu items keep their values.
    ''' </summary>
    Public Sub CloseDBChange()
        'Aby uwolnic polaczenie z baza mozna wywolac funkcje
        _WersjaDemo = True
        _DataWaznosci = New Date(1980, 1, 1)
        _DataWaznosci2 = New Date(1980, 1, 1)
        _LicencjaNumer = 0
        _WersjaUprawnien = 0
        _WersjaUprawnienMin = 0
        _WersjaProgramuUruchomiona = -1
        _SerwisInsert = False
        _SerwisLogin = ""
        _SerwisHaslo = ""
        _LicencjaNazwa = "Wersja DEMO"
        _LicencjaNIP = "111-111-11-11"
        _LicencjaOpcje = 0
        _LicencjaWersjaData = New Date(1950, 1, 1)
        _LicencjaZaktualizowanaWymaganyRestart = False
        _ZakonczOdRazuProgramJesliZlaWersja = True
        _NieSprawdzajNowszejWersjiProgramu = False

        ' ReDim with an upper bound of -1 leaves an empty array, so later length checks see zero
        ' lines.
        ReDim LicenseData(-1)
        LicenseStatusOK = False
        LSqlConn = Nothing
        ProcToRunAfterOldVersion = Nothing
        LWersjaProgramuUruchomionaTeraz = -1 '- ustawiane podczas sprawdzenia licencji
    End Sub

    ''' <summary>
    ''' Works on the caller's variables by reference. Demo comes in as "demo mode?" and goes out
    ''' False once use is allowed. WersjaUprawnien is raised to 9999 for privileged runs.
    ''' LicDemoData brings in the end date used for the demo company and returns the computed trial
    ''' end. The trial state is saved as two encoded dates in VStr7 of configuration record 6. The
    ''' method returns False if the time is unavailable, the first-run dialog is cancelled, or the
    ''' trial has expired, unless the final demo company check applies.
    ''' </summary>
    Public Function SprawdzLicencjeDemo(ByRef Demo As Boolean, WersjaDoPisania As Boolean, ByRef WersjaUprawnien As Integer, Reg_Proj As String, ByRef LicDemoData As Date, ControlWersjaDemo As Label, Optional NieWyswietlajInfoDemo As Boolean = False, Optional InfoDemo14Dni As String = "<c><b>Aktywowano czasową wersję próbną programu <RegProj></b><cr>Wersja DEMO aktywna do dnia: <DemoData><cr>Po minięciu okresu testowego funkcjonalność programu zostanie ograniczona do pracy z podmiotem DEMO o NIP 111-11-11-111", Optional InfoDemoTrwa As String = "<c><b>Uruchomiono wersję testową programu.</b><cr>Program będzie działał bez ograniczeń do dnia: <DemoData>", Optional InfoDemoMinelo As String = "<c><b>Uruchomiono wersję DEMO programu. Minął czas testowy.</b><cr>Program bez ograniczeń działa tylko z podmiotem DEMO o numerze NIP 111-11-11-111") As Boolean
        Dim Ok As Boolean = True
        Dim zegarStartPomiaru As Date
        Dim DTCurr As DateTime
        Dim licDtStr As String
        Dim licDates() As String
        ' The trial depends on the provider's time, so an uninitialised provider is first set up
        ' on LSqlConn. If that fails, the method returns False before any state changes.
        If LicencjaDataProvider.IsSQLInited = False Then
            If LicencjaDataProvider.InitSql(LSqlConn, "") = False Then
                Wspolne_RALSAZA.blad("Nie udało się pobrać aktualnej daty/godziny")
                Return False
            End If
        End If
        DTCurr = LicencjaDataProvider.CurrentDate
        'Sprawdzam czy jest to wersja DEMO i czy aktywowano czasowy dostęp
        If WersjaDoPisania OrElse SprawdzNip(LSqlConn, "894-101-44-70") Then
            WersjaUprawnien = 9999
        End If
        If Demo AndAlso Not WersjaDoPisania AndAlso Not SprawdzNip(LSqlConn, "894-101-44-70") Then
            ' Record kind 6 keyed by ProgramNumer is the same record that holds the stored licence
            ' (VDate1, VStrL8) and the version counter (VInt10). The trial uses only its VStr7
            ' field.
            Dim KonfDt As New Konfiguracja_RALSAZA(LSqlConn, 6, ProgramNumer)
            Dim DemoInfo As String = KonfDt.VStr7
            If ControlWersjaDemo IsNot Nothing Then ControlWersjaDemo.Visible = True
            WersjaUprawnien = 9999
            Dim licDataDo As Date
            ' First run, because nothing is stored yet. Example: Date.Today is day D, so the end
            ' becomes midnight of D+15. Since it is later compared with a full date and time, the
            ' program runs unrestricted through day D+14. The start comes from the local
            ' Date.Today, not from the provider.
            If String.IsNullOrEmpty(DemoInfo) Then
                licDataDo = New Date(Date.Today.Year, Date.Today.Month, Date.Today.Day)
                ' Licence number 99999 with a NIP that SprawdzNip confirms keeps the end date
                ' passed in, instead of the 15-day period.
                If LicencjaNumer = 99999 AndAlso SprawdzNip(LSqlConn, LicencjaNIP) Then 'Podmiot DEMO
                    licDataDo = LicDemoData
                Else
                    licDataDo = licDataDo.AddDays(15)
                End If
                zegarStartPomiaru = DTCurr
                Dim retMsgBox As Integer
                ' A dialog result of 1 returns False before anything is written, so the next start
                ' is again treated as a first run.
                retMsgBox = RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, InfoDemo14Dni.Replace("<RegProj>", Reg_Proj).Replace("<DemoData>", dt2str(licDataDo, Daty2StrEnum.Dt2StrPolska)), False, True)
                If retMsgBox = 1 Then
                    Return False
                End If
            Else
                ' The stored value holds two parts separated by Chr(253). Each part must decode to
                ' exactly 10 characters that parse as a date. Any bad part sets the end to the
                ' early sentinel, which makes the trial expire below. A bad second part also
                ' restarts the clock at DTCurr.
                licDates = DemoInfo.Split(Chr(253))
                If licDates.Length = 2 Then
                    licDtStr = PassDeCode(licDates(0))
                    If (licDtStr.Length <> 10 OrElse Not IsDate(licDtStr)) OrElse Not Date.TryParse(licDtStr, licDataDo) Then
                        licDataDo = New Date(1980, 1, 1)
                    End If
                    licDtStr = PassDeCode(licDates(1))
                    If (licDtStr.Length <> 10 OrElse Not IsDate(licDtStr)) OrElse Not Date.TryParse(licDtStr, zegarStartPomiaru) Then
                        licDataDo = New Date(1980, 1, 1)
                        zegarStartPomiaru = DTCurr
                    End If
                    ' The override applies only if the stored end is not already the sentinel, so
                    ' an expired or corrupted trial is not revived.
                    If LicencjaNumer = 99999 AndAlso licDataDo > New Date(1980, 1, 1) AndAlso SprawdzNip(LSqlConn, LicencjaNIP) Then 'Podmiot DEMO
                        licDataDo = LicDemoData
                    End If
                Else
                    licDataDo = New Date(1980, 1, 1)
                    zegarStartPomiaru = DTCurr
                End If
            End If
            ' Sprawdzam czy przypadkiem nie cofnięto daty systemowej - kasuję wtedy zegar pomiaru i data do
            If DTCurr < zegarStartPomiaru Then
                Wspolne_RALSAZA.blad("Wykryto zmianę daty systemowej na wcześniejszą." & Environment.NewLine & "Wersja DEMO czasowa została wyłączona !!!")
                licDataDo = New Date(1980, 1, 1)
            End If
            ' Zapamiętuje bieżąca datę pomiaru i datę do jaki program pracuje w wersji demo
            DemoInfo = PassCode(dt2str(licDataDo, Daty2StrEnum.Dt2StrPolska)) & Chr(253) & PassCode(dt2str(DTCurr, Daty2StrEnum.Dt2StrPolska))
            KonfDt.VStr7 = DemoInfo
            If KonfDt.WriteConfig = False Then
                licDataDo = New Date(1980, 1, 1)
            End If
            ' Sprawdzanie czy czasowa wersja demo może dalej działać
            If licDataDo >= DTCurr Then
                'jeszcze w trakcie wersji demo
                If NieWyswietlajInfoDemo = False Then
                    RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, InfoDemoTrwa.Replace("<DemoData>", dt2str(licDataDo, Daty2StrEnum.Dt2StrPolska)), True, True)
                End If

                Demo = False
            Else
                ' Demo już się skończyło
                RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, InfoDemoMinelo, True, True)
                Ok = False
            End If
            LicDemoData = licDataDo
            ' Working on the demo company always ends with Ok True and Demo False, whatever the
            ' trial outcome.
            If SprawdzNip(LSqlConn, "111-11-11-111") Then 'Podmiot DEMO
                Ok = True
                Demo = False
            End If
        Else
            ' Not in demo mode, or a privileged run: LicDemoData gets a far-future date and the
            ' demo label is hidden.
            Demo = False
            LicDemoData = New Date(2099, 12, 31)
            If ControlWersjaDemo IsNot Nothing Then ControlWersjaDemo.Visible = False
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' Adds a "Wczytaj licencję" item and a separator to the given menu. Calling it again on the
    ''' same menu adds nothing, because the class's separator is found there. The "O PROGRAMIE"
    ''' entry is matched with ampersands removed and in upper case, so "&amp;O programie" matches.
    ''' If found, the new item and then the separator are inserted at its position, pushing it down;
    ''' otherwise the separator and then the item are appended.
    ''' </summary>
    Public Sub SetUpMenu(LicenseMenuItem As ToolStripMenuItem)
        Dim deleteID As Integer = -1
        Dim MI As ToolStripItem
        If LicenseMenuItem.DropDownItems.Contains(LicenseStripSeparator1) = False Then

            For i As Integer = 0 To LicenseMenuItem.DropDownItems.Count - 1
                MI = LicenseMenuItem.DropDownItems(i)
                If MI.Text.Replace("&", "").ToUpper = "O PROGRAMIE" Then
                    deleteID = i
                    Exit For
                End If
            Next

            ' New instances are created each time the menu is set up. Assigning to the WithEvents
            ' field moves the Click handler to the new item.
            LicenseStripSeparator1 = New ToolStripSeparator
            LicenseFileToolStripMenuItem = New ToolStripMenuItem() With {
                .Name = "LicenseFileToolStripMenuItem",
                .Size = New Size(195, 22),
                .Text = "&Wczytaj licencję"
            }

            If deleteID >= 0 Then
                LicenseMenuItem.DropDownItems.Insert(deleteID, LicenseFileToolStripMenuItem)
                LicenseMenuItem.DropDownItems.Insert(deleteID + 1, LicenseStripSeparator1)
            Else
                LicenseMenuItem.DropDownItems.AddRange(New ToolStripItem() {LicenseStripSeparator1, LicenseFileToolStripMenuItem})
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs the connection because any licence loaded through the dialog is stored in the
    ''' database. Without it only an error box is shown.
    ''' </summary>
    Private Sub LicenseFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenseFileToolStripMenuItem.Click
        If LSqlConn IsNot Nothing Then
            RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, "<c><b>Wybierz jak chcesz wczytać licencję</b>", False, True, SerwisInsert, True)
        Else
            MsgBox("Brak połączenia z bazą danych", MsgBoxStyle.Exclamation, "Błąd")
        End If
    End Sub

    ''' <summary>
    ''' Decodes each line with PassDeCodeLic, then parses fixed positions in one of two layouts,
    ''' chosen by the first line. A licence is accepted only when its program number equals
    ''' ProgramNumer and, if a connection exists, SprawdzNip approves the licence NIP. On success it
    ''' overwrites the properties and copies them into Form1. On any failure it returns False.
    ''' </summary>
    Private Function DecodeLic(srcLic() As String) As Boolean
        Dim retStatus As Boolean = False
        Dim licData() As String = New String() {}
        Dim lic_NumerProgramuGT, lic_WersjaGT, lic_Numer, lic_data, lic_SerInsert, lic_Demo, lic_Opcje As String
        Dim licnumerProgramu, licWersja, licNumer, licInsert, licDemo, licOpcje As Integer
        For i As Integer = 0 To srcLic.Length - 1
            ReDim Preserve licData(i)
            licData(i) = PassDeCodeLic(srcLic(i))
        Next
        ' Both layouts need more than three lines and a first line of at least 8 characters;
        ' anything else returns False at once.
        If licData.Length > 3 Then
            If licData(0).Length >= 8 Then
                ' The newer layout is chosen only for a first line starting with "TRGTv2" and
                ' exactly 7 lines. Any other input goes through the older layout's length checks.
                If Left(licData(0), 6) = "TRGTv2" AndAlso licData.Length = 7 Then
                    ' NOWSZE SZYFROWANIE 2024
                    If licData(0).Length = 14 And licData(1).Length = 13 And licData(2).Length >= 3 And licData(3).Length >= 5 And licData(6).Length >= 4 Then
                        lic_NumerProgramuGT = licData(0).Substring(6, 4)
                        lic_WersjaGT = licData(0).Substring(10, 4)
                        lic_data = licData(1).Substring(0, 8)
                        lic_Numer = licData(1).Substring(8, 5)
                        lic_Demo = licData(2).Substring(0, 1)
                        lic_SerInsert = licData(2).Substring(1, 1)
                        lic_Opcje = licData(6).Substring(0, 4)

                        ' IsNumeric lets signed values through. CUInt then throws on a negative
                        ' number, and the Catch turns that into False.
                        If IsNumeric(lic_NumerProgramuGT) And IsNumeric(lic_WersjaGT) And IsNumeric(lic_Numer) And IsNumeric(lic_Demo) And IsNumeric(lic_SerInsert) And IsNumeric(lic_data) And IsNumeric(lic_Opcje) Then
                            Try
                                licnumerProgramu = 0
                                licWersja = 0
                                licNumer = 0
                                licDemo = 0
                                licInsert = 0
                                licOpcje = 0
                                licnumerProgramu = CUInt(lic_NumerProgramuGT)
                                licWersja = CUInt(lic_WersjaGT)
                                licNumer = CUInt(lic_Numer)
                                licDemo = CUInt(lic_Demo)
                                licInsert = CUInt(lic_SerInsert)
                                licOpcje = CUInt(lic_Opcje)

                                ' The NIP is trimmed and cut to 150 characters. A non-zero service
                                ' digit becomes SerwisInsert and is also passed to SprawdzNip.
                                Dim licAboDemoStr As String = Left(licData(2).Substring(2).Trim, 150)
                                Dim licNipDemo As Boolean = licInsert <> 0


                                ' Digits 1–2 are the day, 3–4 the month and 5–8 the year. They are
                                ' rejoined with slashes for Str2Date in ddmmyyyy order.
                                Dim licAboDemoDt As String = lic_data.Substring(0, 2) & "/" & lic_data.Substring(2, 2) & "/" & lic_data.Substring(4, 4)
                                Dim licAboDemo As Date = Str2Date(licAboDemoDt, Str2DateEnum.ddmmyyyy)
                                ' With no connection, only the program number is verified and the
                                ' NIP is accepted as it is.
                                If licnumerProgramu = _ProgramNumer AndAlso (LSqlConn Is Nothing OrElse SprawdzNip(LSqlConn, licAboDemoStr, licNipDemo)) Then
                                    _LicencjaNazwa = Left(licData(3).Trim, 100)
                                    _LicencjaNIP = licAboDemoStr
                                    _LicencjaNumer = licNumer
                                    ' The raw digit becomes LicencjaRodzaj. WersjaDemo is True
                                    ' only for digit 4, so digits 0 to 3 count as a full licence.
                                    _LicencjaRodzaj = licDemo
                                    _SerwisInsert = licNipDemo
                                    _SerwisLogin = Left(licData(5).Substring(8).Trim.ToUpper, 20)
                                    _SerwisHaslo = Left(licData(6).Substring(4).Trim.ToUpper, 50)
                                    Dim lic_data2 As String = licData(5).Substring(0, 8)
                                    _DataWaznosci2 = Str2Date(lic_data2.Substring(0, 2) & "/" & lic_data2.Substring(2, 2) & "/" & lic_data2.Substring(4, 4), Str2DateEnum.ddmmyyyy)
                                    _WersjaDemo = _LicencjaRodzaj = 4
                                    _DataWaznosci = licAboDemo
                                    _WersjaUprawnien = licWersja
                                    _LicencjaOpcje = licOpcje
                                    retStatus = True
                                End If
                            Catch ex As Exception
                                retStatus = False
                            End Try
                        End If
                    End If
                Else
                    'STARE SZYFROWANIE PRZED 2024
                    If licData(0).Length = 8 And licData(1).Length = 13 And licData(2).Length > 2 And licData(3).Length = 50 Then
                        lic_NumerProgramuGT = licData(0).Substring(0, 4)
                        lic_WersjaGT = licData(0).Substring(4, 4)
                        lic_data = licData(1).Substring(0, 8)
                        lic_Numer = licData(1).Substring(8, 5)
                        lic_Demo = licData(2).Substring(0, 1)
                        lic_SerInsert = licData(2).Substring(1, 1)
                        If IsNumeric(lic_NumerProgramuGT) And IsNumeric(lic_WersjaGT) And IsNumeric(lic_Numer) And IsNumeric(lic_Demo) And IsNumeric(lic_SerInsert) And IsNumeric(lic_data) Then
                            Try
                                licnumerProgramu = CUInt(lic_NumerProgramuGT)
                                licWersja = CUInt(lic_WersjaGT)
                                licNumer = CUInt(lic_Numer)
                                licDemo = CUInt(lic_Demo)
                                licInsert = CUInt(lic_SerInsert)

                                Dim licAboDemoStr As String = licData(2).Substring(2).Trim
                                Dim licNipDemo As Boolean = licInsert <> 0

                                Dim licAboDemoDt As String = lic_data.Substring(0, 2) & "/" & lic_data.Substring(2, 2) & "/" & lic_data.Substring(4, 4)
                                Dim licAboDemo As Date = Str2Date(licAboDemoDt, Str2DateEnum.ddmmyyyy)
                                If licnumerProgramu = _ProgramNumer AndAlso (LSqlConn Is Nothing OrElse SprawdzNip(LSqlConn, licAboDemoStr, licNipDemo)) Then
                                    _LicencjaNazwa = licData(3).Substring(0, 40).Trim
                                    _LicencjaNIP = licAboDemoStr
                                    _LicencjaNumer = licNumer
                                    _SerwisLogin = licData(3).Substring(40, 10).Trim.ToUpper
                                    _SerwisInsert = licNipDemo
                                    ' Here any non-zero type digit means demo, and LicencjaRodzaj
                                    ' is reduced to either DEMO or Bezterminowa.
                                    _WersjaDemo = licDemo <> 0
                                    _LicencjaRodzaj = If(WersjaDemo, eRodzajLiecncji.DEMO, eRodzajLiecncji.Bezterminowa)
                                    _DataWaznosci = licAboDemo
                                    _WersjaUprawnien = licWersja
                                    _LicencjaOpcje = 0
                                    retStatus = True
                                End If
                            Catch ex As Exception
                                retStatus = False
                            End Try
                        End If
                    End If
                End If
                ' Both layouts end here. The accepted values are copied into Form1's members so
                ' code elsewhere can read them.
                If retStatus Then
                    Form1.licNazwa = _LicencjaNazwa
                    Form1.okNip = _LicencjaNIP
                    Form1.Licencja_Numer = _LicencjaNumer
                    Form1.SerwisInsert = _SerwisInsert
                    Form1.Login_Serwis = _SerwisLogin
                    Form1.Haslo_Serwis = _SerwisHaslo
                    Form1.Demo = _WersjaDemo
                    Form1.DataWaznosci = DataWaznosci
                    Form1.DataWaznosci2 = _DataWaznosci2
                    Form1.LicencjaOpcje = _LicencjaOpcje
                    Form1.WersjaUprawenien = _WersjaUprawnien
                End If
            End If
        End If
        Return retStatus
    End Function

    ''' <summary>
    ''' Despite its name, pthDir is a full file path. By default the file is license.lic in the
    ''' folder of the executable, taken from command-line argument 0 with quotes removed. If that
    ''' path is over 250 characters or cannot be built, a relative path is used, which resolves
    ''' against the current directory. The file is read with code page 1250. The result is an empty
    ''' array when the file is missing or the read fails, and DataPliku is left untouched if the
    ''' file is missing.
    ''' </summary>
    Private Function ReadFileLicense(ByRef DataPliku As Date, Optional pthDir As String = "") As String()
        Dim lines As String() = New String() {}
        Try
            Dim LicenseFile As String
            If pthDir.Trim = "" Then
                Try
                    LicenseFile = Path.Combine(Path.GetDirectoryName(System.IO.Path.GetFullPath(Environment.GetCommandLineArgs()(0).Replace("""", ""))), "license.lic")
                    If LicenseFile.Length > 250 Then
                        LicenseFile = ".\license.lic"
                    End If
                Catch ex As Exception
                    LicenseFile = ".\license.lic"
                End Try
            Else
                LicenseFile = pthDir.Trim
            End If
            If File.Exists(LicenseFile) Then
                lines = File.ReadAllLines(LicenseFile, System.Text.Encoding.GetEncoding(1250))
                Dim fi As New FileInfo(LicenseFile)
                ' LastWriteTime is local time. VDate1 is saved from Date.Now, so ReadLicenseDB
                ' compares two local times.
                DataPliku = fi.LastWriteTime
            End If
        Catch ex As Exception
            lines = New String() {}
        End Try
        Return lines
    End Function
    ''' <summary>
    ''' Blocks until the provider's time fetch finishes or maxSekund passes, keeping the UI alive in
    ''' the meantime. A timeout is not reported, so callers go on to read CurrentDate either way.
    ''' </summary>
    Private Sub CzekajNaPobranieCzasuZeSpinerem(Optional maxSekund As Integer = 20)
        If LicencjaDataProvider Is Nothing Then Exit Sub
        If LicencjaDataProvider.IsTimeLoaded = True Then Exit Sub

        ' Nothing returned here means there is nothing to wait for, and the method returns.
        Dim taskTime As System.Threading.Tasks.Task = LicencjaDataProvider.EnsureFetchStarted()
        If taskTime Is Nothing Then Exit Sub
        If taskTime.IsCompleted = False Then
            'Czekam na wczytanie danych o czasie serwera, jest wyświetlany spinner - kółeczko ladowania
            Dim spinner As cWaitSpinnerForm = Nothing

            Try
                If WinFormMe IsNot Nothing Then
                    ' The spinner appears only when an owner form is known. Without one the loop
                    ' still waits, with no visible sign.
                    spinner = New cWaitSpinnerForm("Pobieranie aktualnej daty/godziny...", WinFormMe)
                    spinner.Show(WinFormMe)
                End If

                'Limit Czekania co do sekundy - gdyby cos jednak spartaczyłem i trwało by bez końca
                Dim maxCzas As Date = Date.Now.AddSeconds(maxSekund)
                While taskTime.IsCompleted = False AndAlso Date.Now < maxCzas
                    ' W czytujemy UI, inaczej nie ma spinnera
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                End While
            Catch ex As Exception
                'Może się zdarzyć, że ktos zmienił datę systemowa, czyli jest inna juz czynnośc w BIOS i nie mozna wtedy wyliczyc czekania na sek
            Finally
                ' The spinner is closed in Finally, so it disappears even if the wait throws.
                ' Errors while closing it are ignored.
                If spinner IsNot Nothing Then
                    Try
                        spinner.Close()
                        spinner.Dispose()
                    Catch ex As Exception
                        'Nie ma znaczenia jak to się nie uda
                    End Try
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' File-only variant: it does not touch the database and does not run the version check. The
    ''' return type is not declared, so the Boolean comes back as Object. An accepted licence goes
    ''' through the same validity checks as in ReadLicenseDB.
    ''' </summary>
    Public Function ReadLicense(Optional PthLicDir As String = "", Optional PominInfo As Boolean = False, Optional IleSekundCzekacNaPobranieCzasu As Integer = 0)
        Dim retStatus As Boolean = True
        Dim lData As Date
        Dim lic() As String = ReadFileLicense(lData, PthLicDir)
        If lic.Length > 3 Then
            If DecodeLic(lic) Then
                'this program license is here
                _LicencjaWersjaData = lData
                LicenseData = lic
                LicenseStatusOK = True
                If LicenseStatusOK OrElse WersjaDemo Then
                    retStatus = True
                End If
                If LicenseStatusOK AndAlso Not _WersjaDemo Then
                    ' Subscription builds require a licence of type Abonamentowa whose expiry is
                    ' not earlier than the provider's current time; anything else shows the dialog
                    ' and returns False. Example: expiry 45 days after CurrentDate gives 45 days
                    ' and a green badge.
                    If LicencjaAbonamentowa Then
                        If (IleSekundCzekacNaPobranieCzasu > 0) Then
                            CzekajNaPobranieCzasuZeSpinerem(IleSekundCzekacNaPobranieCzasu)
                        End If
                        If LicencjaRodzaj <> eRodzajLiecncji.Abonamentowa OrElse DataWaznosci < LicencjaDataProvider.CurrentDate Then
                            'Jest abonamentowa ale uprawnienia sie skoczyły
                            If Not PominInfo Then
                                Dim retClick As Integer = RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, "<c>Nie jest to wersja abonamentowa licencji lub skończył się okres ważności abonamentu." & If(LicencjaRodzaj = eRodzajLiecncji.Abonamentowa, " Abonament wygasł: " & DataWaznosci.ToString("yyyy-MM-dd"), "") & "<cr><b>Należy wykupić aktualizację programu.</b>", False, True)
                                If retClick > 0 Then
                                    _LicencjaZaktualizowanaWymaganyRestart = True
                                End If
                            End If
                            retStatus = False
                        Else
                            'Tu jest ok
                            LogoAbonamentuInfo(DataWaznosci.Subtract(LicencjaDataProvider.CurrentDate).Days, DataWaznosci)
                        End If
                    Else
                        ' Other builds compare rights versions. Example: licence 3 with minimum 4
                        ' shows the dialog and returns False; 4 or higher passes.
                        If _WersjaUprawnien < _WersjaUprawnienMin Then
                            Dim RetClick As Integer
                            If Not PominInfo Then
                                RetClick = RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, "<c>Wersja uprawnień zbyt niska aby uruchomić program.<cr><b>Należy wykupić aktualizację programu.</b>", False, True)
                                If RetClick > 0 Then
                                    _LicencjaZaktualizowanaWymaganyRestart = True
                                End If
                            End If
                            retStatus = False
                        End If
                    End If
                ElseIf (Not LicenseStatusOK) AndAlso lic.Length > 0 Then
                    blad("Błędny plik licencji: nie od tego programu lub nie dla tej firmy")
                    retStatus = False

                End If
            Else
                blad("Błędny plik licencji lub nie od tego programu!")
                retStatus = False
            End If
        End If
        Return retStatus
    End Function
    ''' <summary>
    ''' Joins the raw lines with Chr(253), hex-encodes them into VStrL8 and stamps VDate1 with the
    ''' current time before writing. ReadLicenseDB reverses this with Hex2Str and a split on
    ''' Chr(253). Because VDate1 is the save time, a file counts as newer only if it was changed
    ''' after the last save.
    ''' </summary>
    Private Function ZapiszLicBazaDanych(konfDt As Konfiguracja_RALSAZA) As Boolean
        Dim strLic = ""
        For im = 0 To LicenseData.Length - 1
            strLic &= If(String.IsNullOrEmpty(strLic), "", Chr(253)) & LicenseData(im)
        Next
        konfDt.VDate1 = Date.Now
        konfDt.VStrL8 = Str2Hex(strLic, 2)
        Return konfDt.WriteConfig()
    End Function

    ''' <summary>
    ''' VInt10 holds the highest program version started on any workstation. Example: stored 105 and
    ''' this build 106 asks the user; Yes writes 106 and returns True, and workstations still on 105
    ''' then take the older-version branch. Stored 107 with this build 106 takes that branch. Equal
    ''' versions return True. The method returns False when the user declines, or for an older
    ''' build, provided ZakonczOdRazuProgramJesliZlaWersja is False.
    ''' </summary>
    Public Function SprawdzCzyUruchomionoAktualnaWersjeProgramu() As Boolean
        Dim retBool As Boolean = False
        If LWersjaProgramuUruchomionaTeraz > 0 Then
            Dim KonfDt As New Konfiguracja_RALSAZA(LSqlConn, 6, _ProgramNumer)
            ' A negative counter means no workstation has recorded a version yet. This build
            ' writes its own version, and the equal case then returns True.
            If KonfDt.VInt10 < 0 Then
                KonfDt.VInt10 = LWersjaProgramuUruchomionaTeraz
                KonfDt.WriteConfig()
            End If
            ' Both properties take the stored value before any raise. Only
            ' WersjaProgramuUruchomiona is updated after the user accepts.
            _WersjaProgramuUruchomiona = KonfDt.VInt10
            _WersjaProgramuUruchomionaPrzedUpgrade = KonfDt.VInt10
            If KonfDt.VInt10 < LWersjaProgramuUruchomionaTeraz Then
                'Wymagana jest aktualizacja w calej bazie
                If MsgBox("Uwaga !!!" & Environment.NewLine &
                        "Uruchomiono nowszą wersję programu. Wymagana jest aktualizacja programu na wszystkich stanowiskach. Czy kontynuować ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie aktualizacja programu") = MsgBoxResult.Yes Then
                    'Zwiekszam wersje w bazie, dzieki temu kolejne programy nie wejda w uruchomienie starego programu
                    'akceptuje nowa wersje
                    KonfDt.VInt10 = LWersjaProgramuUruchomionaTeraz
                    KonfDt.WriteConfig()
                    _WersjaProgramuUruchomiona = LWersjaProgramuUruchomionaTeraz
                    retBool = True
                Else
                    'Nie chce aktualizować programu
                    If Me.ZakonczOdRazuProgramJesliZlaWersja Then
                        ' DoEvents handles pending window messages, then End stops the process at
                        ' once.
                        Application.DoEvents()
                        End
                    End If
                End If
            ElseIf KonfDt.VInt10 > LWersjaProgramuUruchomionaTeraz Then
                'Licencja jest starsza, jest juz uruchomiona nowsza wersja
                'koczymy program
                If ProcToRunAfterOldVersion IsNot Nothing Then
                    ' A registered callback replaces the built-in message and the opening of a web
                    ' page. The process can still end below.
                    ProcToRunAfterOldVersion(Me, Nothing)
                Else
                    MsgBox("Uwaga !!!" & Environment.NewLine &
                        "Uruchomiono starszą wersję programu, niż ostatnio uruchamiana na innych stanowiskach  (wersja: " & KonfDt.VInt10.ToString & ")." & Environment.NewLine &
                        "Proszę dokonać aktualizacji programu. " & Environment.NewLine, MsgBoxStyle.Critical, "Stara wersja programu")
                    Process.Start("https://www.producent.example")
                End If
                If Me.ZakonczOdRazuProgramJesliZlaWersja Then
                    Application.DoEvents()
                    End
                End If
            Else
                retBool = True
            End If
        End If
        Return retBool
    End Function

    ''' <summary>
    ''' Fetches a licence from the web service and stores it in the database. It returns False when
    ''' there is no connection, no company NIP, a bad code or no matching row. PokazInfo controls
    ''' only the final messages; the service errors show their own boxes.
    ''' </summary>
    Public Function WczytajInternetLicenseDB(Optional SqlConn As SqlConnection = Nothing, Optional PokazInfo As Boolean = True) As Boolean
        Dim retStatus As Boolean = False
        Dim strQuery As String
        Dim dt As DataTable
        Dim tb As New DataTable
        Dim KodPobrania As String = ""
        Try
            If SqlConn IsNot Nothing Then
                LSqlConn = SqlConn
            ElseIf LSqlConn Is Nothing Then
                Return False
            End If
            'PO CO ZTESTOWAĆ CZY JEST WERSJA ODPOWIEDNIA 
            Me.ReadLicenseDB(, True, , , 15)

            Dim ZakTy As String = ""
            ' With SerwisInsert the NIP comes from the first subject's licence NIP; otherwise from
            ' the first address row of type 8. It is normalised by removing spaces, dashes and
            ' "PL", e.g. "PL 12-34" becomes "1234". If it is missing or empty, the method returns
            ' False.
            If sql_Select(LSqlConn, True, tb, If(SerwisInsert, "SELECT TOP 1 ISNULL (pd_LicNIP,'') as adr_NIP FROM dbo.pd__Podmiot ORDER BY p_Id", "SELECT TOP 1 adr_NIP FROM dbo.adr__Ewid WHERE adr_typAdresu=8 ORDER BY adr_Id"), "Błąd odczytu danych NIPu") AndAlso tb.Rows.Count = 1 AndAlso Not IsDBNull(tb.Rows(0)("adr_NIP")) AndAlso Not String.IsNullOrEmpty(tb.Rows(0)("adr_NIP")) Then
                ZakTy = tb.Rows(0)("adr_NIP").ToString.Replace(" ", "").Replace("-", "").Replace("PL", "")
            Else
                Return False
            End If
            tb.Dispose()

            ' A full licence is already known, so it is fetched again by its number and no code is
            ' asked for.
            If LicencjaNumer > 0 AndAlso Not WersjaDemo Then
                'Pobieram licencję po jej numerze
                strQuery = "SELECT `lic_Id`, `lic_PrgId`, `lic_NIP`, `lic_WersjaUprawnien`, `lic_Kod`, `lic_Dane`, `lic_AboDt` FROM `Licenses`" &
                " WHERE `lic_PrgId`=" & ProgramNumer.ToString & " AND lic_id =" & LicencjaNumer.ToString
            Else
                ' Otherwise the user types a code. Line breaks, spaces, dashes and ">" are
                ' removed, and exactly 6 characters must remain, so a cancelled box (empty) fails.
                ' The query searches only by NIP; the code is compared later with each row's
                ' decoded lic_Kod.
                KodPobrania = InputBox("Podaj otrzymany kod do wczytania licencji: ", "Pobranie licencji przez Internet")
                KodPobrania = KodPobrania.Replace(Chr(10), "").Replace(Chr(13), "").Replace(" ", "").Replace("-", "").Replace(">", "").Trim
                If KodPobrania.Length = 6 Then
                    strQuery = "SELECT `lic_Id`, `lic_PrgId`, `lic_NIP`, `lic_WersjaUprawnien`, `lic_Kod`, `lic_Dane`, `lic_AboDt` FROM `Licenses`" &
                    " WHERE `lic_PrgId`=" & ProgramNumer.ToString & " AND lic_NIP =" & str2sqlQuot(ZakTy.ToString, False)
                Else
                    blad("Błędny kod pobrania licencji")
                    Return False
                End If
            End If

            'PARSER od dane pola
            dt = ReadWWWMySQLSelect(strQuery)

            Dim LicKod, LicDane, LicNipStr As String
            Dim LicProgramId, LicWersjaUprawnien, LicID As Int32
            Dim tabLic() As String
            Dim LicAboDt As Date
            Dim konfData As Konfiguracja_RALSAZA
            ' For each row, lic_Dane is turned from hex into text, while lic_Kod and lic_AboDt are
            ' turned from hex and then decoded with PassDeCodeLic. The date must be later than the
            ' sentinel for the row to be considered, but it is not stored.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                LicKod = ""
                LicDane = ""
                LicProgramId = -1
                tabLic = New String() {}
                LicNipStr = ""
                LicAboDt = New Date(1950, 1, 1)
                LicWersjaUprawnien = -1
                LicID = -1
                konfData = New Konfiguracja_RALSAZA(LSqlConn, 6, _ProgramNumer)
                For Each rDt As DataRow In dt.Rows
                    If IsDBNull(rDt("lic_Id")) OrElse Not Int32.TryParse(rDt("lic_Id"), LicID) Then LicID = -1
                    If IsDBNull(rDt("lic_PrgId")) OrElse Not Int32.TryParse(rDt("lic_PrgId"), LicProgramId) Then LicProgramId = -1
                    If Not IsDBNull(rDt("lic_NIP")) AndAlso Not String.IsNullOrEmpty(rDt("lic_NIP")) Then
                        LicNipStr = rDt("lic_NIP").ToString
                    End If
                    If Not IsDBNull(rDt("lic_Dane")) AndAlso Not String.IsNullOrEmpty(rDt("lic_Dane")) Then
                        LicDane = Hex2Str(rDt("lic_Dane").ToString)
                    End If
                    If Not IsDBNull(rDt("lic_Kod")) AndAlso Not String.IsNullOrEmpty(rDt("lic_Kod")) Then
                        LicKod = PassDeCodeLic(Hex2Str(rDt("lic_Kod").ToString))
                    End If
                    If Not IsDBNull(rDt("lic_AboDt")) AndAlso Not String.IsNullOrEmpty(rDt("lic_AboDt")) Then
                        LicAboDt = Str2Date(PassDeCodeLic(Hex2Str(rDt("lic_AboDt").ToString)), Str2DateEnum.BrakWyboru)
                    End If
                    If LicID > 0 AndAlso LicProgramId > 0 AndAlso Not String.IsNullOrEmpty(LicNipStr) AndAlso Not String.IsNullOrEmpty(LicDane) AndAlso Not String.IsNullOrEmpty(LicKod) AndAlso LicAboDt > New Date(1950, 1, 1) Then
                        ' The licence text is split into lines in the same form as a licence file,
                        ' ready for DecodeLic.
                        tabLic = LicDane.Split({NewLine(1)}, StringSplitOptions.None)
                        ' DecodeLic comes last in the AndAlso chain because it overwrites the
                        ' properties. It runs only for a row with the same program that either
                        ' matches the current licence number or matches both the normalised NIP
                        ' and the entered code.
                        If tabLic.Length > 3 AndAlso ProgramNumer = LicProgramId AndAlso _
                            ((LicencjaNumer > 0 AndAlso Not WersjaDemo AndAlso LicencjaNumer = LicID) OrElse (LicNipStr = ZakTy AndAlso KodPobrania = LicKod)) AndAlso DecodeLic(tabLic) Then
                            'this program license is here

                            _LicencjaWersjaData = Date.Now
                            LicenseData = tabLic
                            LicenseStatusOK = True
                            ' The accepted licence is saved to the database at once, so other
                            ' workstations pick it up on their next ReadLicenseDB. The user is
                            ' still asked to restart.
                            ZapiszLicBazaDanych(konfData)
                            If PokazInfo Then info("Wczytano licencję poprawnie" & NewLine(1) & "Proszę uruchomić program ponownie")
                            retStatus = True
                            Exit For
                        End If
                    End If
                Next
            End If
            ' One error covers every unmatched case: an empty result, failed field checks, or no
            ' row passing the identity test.
            If Not retStatus AndAlso PokazInfo Then blad("Błąd pobrania licencji do programu")
        Catch ex As Exception
            If PokazInfo Then blad("Błąd pobrania licencji do programu", ex)
            retStatus = False
        End Try
        Return retStatus
    End Function

    ''' <summary>
    ''' Only one callback is kept, and a later call replaces it. CloseDBChange clears it.
    ''' </summary>
    Public Sub DodajUruchomienieProceduryPoWykryciuStarejWersjiProgramu(AddressOfProcedure As EventHandler)
        ProcToRunAfterOldVersion = AddressOfProcedure
    End Sub
    ''' <summary>
    ''' Cancelling the dialog returns False with no message. The chosen file goes through
    ''' ReadLicenseDB with WczytajPlikDB set, so only a file that decodes counts and the database
    ''' copy is not used as a fallback. Its own messages are suppressed, and it waits up to 15
    ''' seconds for the time.
    ''' </summary>
    Public Function WybierzWczytajLicenseDB(Optional SqlConn As SqlConnection = Nothing) As Boolean
        Dim OFD As New OpenFileDialog()
        Dim licFilePth As String
        Dim retStatus As Boolean = False
        Try
            If SqlConn IsNot Nothing Then
                LSqlConn = SqlConn
            ElseIf LSqlConn Is Nothing Then
                Return False
            End If
            OFD.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            OFD.Filter = "Plik licencji (*.lic)|*.lic|Wszystkie pliki (*.*)|*.*"
            OFD.FilterIndex = 1
            OFD.RestoreDirectory = True
            OFD.Title = "Wybierz plik licencji programu *.lic"
            If OFD.ShowDialog = DialogResult.OK Then
                licFilePth = OFD.FileName
                If File.Exists(licFilePth) Then
                    If ReadLicenseDB(LSqlConn, True, licFilePth, True, 15) Then
                        info("Wczytano licencję poprawnie" & NewLine(1) & "Proszę uruchomić program ponownie")
                        retStatus = True
                    Else
                        blad("Błąd wczytania licencji")
                        retStatus = False
                    End If
                Else
                    blad("Brak pliku z licencją")
                    retStatus = False
                End If
            End If
        Catch ex As Exception
            blad("Błąd wczytania pliku z licencją", ex)
            retStatus = False
        End Try
        OFD.Dispose()
        Return retStatus

    End Function

    ''' <summary>
    ''' Main startup check. Order: connection, time provider for subscription builds, shared version
    ''' check (which can end the process), licence file, choice of source, then validity checks. A
    ''' licence is taken from one of three sources in priority order: re-saving one already loaded,
    ''' a newer file, or the copy in the database.
    ''' </summary>
    Public Function ReadLicenseDB(Optional SQLConn As SqlConnection = Nothing, Optional PominInfo As Boolean = False, Optional PthLicDir As String = "", Optional WczytajPlikDB As Boolean = False, Optional IleSekundCzekacNaPobranieCzasu As Integer = 15) As Boolean
        Dim retStatus As Boolean = False
        If SQLConn IsNot Nothing Then
            LSqlConn = SQLConn
        ElseIf LSqlConn Is Nothing Then
            Return False
        End If
        ' Initialised early, so the time fetch can run while the file and the database are read.
        If LicencjaAbonamentowa AndAlso LicencjaDataProvider IsNot Nothing Then LicencjaDataProvider.InitSql(LSqlConn, "")
        Dim LicData As Date
        Dim KonfDt As New Konfiguracja_RALSAZA(LSqlConn, 6, _ProgramNumer)
        If LWersjaProgramuUruchomionaTeraz > 0 AndAlso Not NieSprawdzajNowszejWersjiProgramu Then
            SprawdzCzyUruchomionoAktualnaWersjeProgramu()
        End If
        Dim lic() As String = ReadFileLicense(LicData, PthLicDir)
        Dim B_CzyjuzSaWczytaneDaneDoLicencji As Boolean = False

        ' The licence was already loaded by this instance and is newer than the database copy, so
        ' it is saved again without reading the file.
        If (Not WczytajPlikDB) AndAlso LicenseStatusOK AndAlso LicencjaWersjaData > KonfDt.VDate1 Then
            ' Zapisuję plik do bazy, jest dostepny i ma datę modyfikacji pliku, wieksza niz odczyt jaki jest w bazie danych
            ZapiszLicBazaDanych(KonfDt)
        ElseIf lic.Length > 3 AndAlso (WczytajPlikDB OrElse LicData > KonfDt.VDate1) AndAlso DecodeLic(lic) Then
            'this program license is here
            _LicencjaWersjaData = LicData
            LicenseData = lic
            LicenseStatusOK = True
            B_CzyjuzSaWczytaneDaneDoLicencji = True
            ZapiszLicBazaDanych(KonfDt)
        ElseIf (Not WczytajPlikDB) AndAlso Not String.IsNullOrEmpty(KonfDt.VStrL8) AndAlso KonfDt.VStrL8.Length > 50 AndAlso KonfDt.VDate1 > New Date(2005, 1, 1) Then
            'Jeśli nie wczytaliśmy pliku i mamy w Bazie Danych, że licencja jest zapisana w bazie danych, a nie ma pliku wzorcowego, to ja bierzemy z bazy danych
            Dim tabLic() As String = Hex2Str(KonfDt.VStrL8).Split(Chr(253))
            If DecodeLic(tabLic) Then
                'this program license is here
                _LicencjaWersjaData = KonfDt.VDate1
                LicenseData = tabLic
                LicenseStatusOK = True
            End If
        End If
        ' When nothing was accepted, WersjaDemo is still True, so the result is True and the demo
        ' rules are left to SprawdzLicencjeDemo.
        If LicenseStatusOK OrElse WersjaDemo Then
            retStatus = True
        End If
        ' A forced load returns False unless the file itself was accepted above, even if another
        ' licence is loaded.
        If WczytajPlikDB Then
            If Not B_CzyjuzSaWczytaneDaneDoLicencji Then
                'jeślli chcemy świeżo wczytac, a jeszcze nie ma wczyttanych danych o licencji, to jej nie zostanie wczytana
                retStatus = False
            End If
        End If
        ' The same checks as in ReadLicense. LogoAbonamentuInfo is reached only after the expiry
        ' test passes, so the day count given to it is never negative here.
        If LicenseStatusOK AndAlso Not _WersjaDemo Then
            If LicencjaAbonamentowa Then
                If (IleSekundCzekacNaPobranieCzasu > 0) Then
                    CzekajNaPobranieCzasuZeSpinerem(IleSekundCzekacNaPobranieCzasu)
                End If
                If LicencjaRodzaj <> eRodzajLiecncji.Abonamentowa OrElse DataWaznosci < LicencjaDataProvider.CurrentDate Then
                    'Jest abonamentowa ale uprawnienia sie skoczyły
                    If Not PominInfo Then
                        Dim retClick As Integer = RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, "<c>Nie jest to wersja abonamentowa licencji lub skończył się okres ważności abonamentu." & If(LicencjaRodzaj = eRodzajLiecncji.Abonamentowa, " Abonament wygasł: " & DataWaznosci.ToString("yyyy-MM-dd"), "") & "<cr><b>Należy wykupić aktualizację programu.</b>", False, True)
                        If retClick > 0 Then
                            _LicencjaZaktualizowanaWymaganyRestart = True
                        End If
                    End If
                    retStatus = False
                Else
                    'Tu jest ok
                    LogoAbonamentuInfo(DataWaznosci.Subtract(LicencjaDataProvider.CurrentDate).Days, DataWaznosci)
                End If
            Else
                If _WersjaUprawnien < _WersjaUprawnienMin Then
                    Dim RetClick As Integer
                    If Not PominInfo Then
                        RetClick = RALSAZADemoInfo.DemoInfoMsgBox(LSqlConn, ProgramNumer, "<c>Wersja uprawnień zbyt niska aby uruchomić program.<cr><b>Należy wykupić aktualizację programu.</b>", False, True)
                        If RetClick > 0 Then
                            _LicencjaZaktualizowanaWymaganyRestart = True
                        End If
                    End If
                    retStatus = False
                End If
            End If
        ElseIf (Not WczytajPlikDB) AndAlso (Not LicenseStatusOK) AndAlso lic.Length > 0 Then
            blad("Błędny plik licencji: nie od tego programu lub nie dla tej firmy")
            retStatus = False

        End If
        Return retStatus
    End Function

    ''' <summary>
    ''' Shared cache of the decoded badge image, created on first use and guarded by _tarczeLock.
    ''' </summary>
    Private Shared _tarczeSprite As Bitmap = Nothing
    Private Shared ReadOnly _tarczeLock As New Object()

    ''' <summary>
    ''' 16-byte key used in a cycle by _DekStr.
    ''' </summary>
    Private Shared ReadOnly _kDek() As Byte = New Byte(15) {}
    ''' <summary>
    ''' Decodes Base64, XORs each byte with the key byte at position i Mod 16, and reads the result
    ''' as UTF-8. Example: byte 17 uses key byte 1.
    ''' </summary>
    Private Shared Function _DekStr(s As String) As String
        Dim b As Byte() = Convert.FromBase64String(s)
        For i As Integer = 0 To b.Length - 1
            b(i) = CByte(b(i) Xor _kDek(i Mod _kDek.Length))
        Next
        Return System.Text.Encoding.UTF8.GetString(b)
    End Function

    ' Obrazek PNG (Base64) z 3 tarczami abonamentu ułożonymi poziomo:
    '  0 – więcej niż 30 dni do wygaszeia abonamentu
    '  1 – 30 dni lub mniej do wygasnięcia abonamentu (ostatni miesiąc)
    '  2 – abonament bez aktualizacji po terminie
    Private Const _TARCZE_PNG_B64 As String = "iVBORw0KGgoAAAANSUhEUgAAADwAAAAZCAYAAABtnU33AAAOq0lEQVR4nI1YCZQcxXn+qrr6mHvvS6uVhHUAEmAE4bLAKDIE++Fgy4ZHEvzAgB+8vMQchgABjCNMDI5AiMvYEpKFCIEnKVjYXILYEEAi3DwshK5FWu01uzuzO2df1VV51b07O1IIds3r6Znu6r/+7z++/68GjhiEAFQj4VkNK6nRi35y1IozrzpqBTO16CoBCFVf+JNDyWF0Wl4mxshTl81Z8eu/7vzXjEnp1Bytbs4XygOgEQK1vBqmRslDi4+69sH5M+5O0OhqNOfz1SMK3NSQQkLK6ZvHnJmZdf417esb2hJLP3yXYmKouu2Pzw9eMbSz0F+vAanTVJuSBUDIw+Ut/3LDrH9Z3r3mmCbrnPzeEvbmvdfu2TF22bP7SgfqDUQRgQ8flZHi6reEhKiTt6w52XHHwu6Hj29ILh8YmsDuqrvtwYH8FX+YqNT0I8CkcWq+OnwkGnVtwanJ+acub7ppwSmJSwd6Cd78LXi1INF9gs6SLQTDuwpre3fkVmZ3F/e5ZR58kUdmZHR27rHp+Zcuabvhq/MT36/mPfTvK/PiuIO2xhhLx3VsH6g+8cTOws/+0FfZM1zh/IvkNTCNntmS6v7ezJYfntea+lHJ9vBprsg930ebFWNxyrCjUFm7JVe8Z3vJ7h3ngah/npzxnZaTrSRNZ1r07o451ukdC6wLEhnWmRsCPt4O3n+AoLGHsPyAgFcQvKGNorlHY1aGwKn4Q4VBe2t52N1hF70B3w0q51GIxqSRntGoz17Qop++sDt2fltab/PKAQYO2Nx3ONLtJisNOcjlq0I3GO9oiBkxU0O2ykc+GfO27h13d2Qroq/g+EVRZF7aZIkWQ+842tJPPS5lfXtmwpxn8wD78xVetF10phOsWnUwWnW5Rik6TJNZmoZhnx/cXfW27nO87Tk/GKgIUSErth0n4xkdlSJQLkiMDAAHdgdeKQ+aaCOsqSsKhAM7JXwOCEeC+JJbCYhMm24kGimYQaDHCLjv4wlTIhFjgC/h2gEKeReFgu9BgCabGIs36WF4Tux3wD0B2/NRqfqcUCKSlm6kYwwGozAZw7gbwPzMQlNMhw8JxwswUrQxWnE9lS7Ncd1oSlqglGJwpAIuBKoBR5VzDkJEiulGSqMwqDo05LkA81y+p/ctrefd30PEmwXTTMriGRjdPRKaBghOEASTCSUltASBlITZnkS1jwv6meTCl6LzSxqSHWJ0XEpayLrNpWEXVoZRZhLW2GEYRlxTyQkRRFwR5jcBEjEDcUtnni/g+oEYKbi86vqiIWmB68aoFXCMjtitw0UbjTGdaoyy9rRlJC0WkpcQQBCIML/VSOo6YhpjnhBwg0Ao8A4PRNowEFA2xChDTAbMSrUGomuhpIIHClANKAl5dEqcUlaRAAUxJKQuKaHEkCXFflSRg8k0QQmolWw1kOkyakQYnvkka9SYY5KECIVhEBi6RiklhlYOZUHXYCqG9wCrNWliRmMcITQpEUgCrsgNoiYzJDVCQDQKS1UYqnxPjAnqhWsxIuNUBDJkRAVMcIB7BAGflHAEpSndNKrBdh0EXIAoF01aQqqlSfRPsbYqW0JIBFyG58NZMuLccBWqQboVyECE4JXnawZWhgrnEKgCFkDCD0QIForbKmVVQyclSqiQFI6LoFKBIDScL6YMHB5E0LCiRGtM83gdwEitaKhwKFcqOOGo45Aw4/C4P12SwvIx+fsIQ02BrHNsVHMpg3SrMOaeDKnpkIEfypjEPK3HFPDwBoH0PNDWNhhLlkGWCmF0EaaDF4pILDoBmVO+AlGthMYMjRa5IZRF6z0Znmpeq6kf/jeYgUKpiCUnfAVP3vk4HrrhvpAslDA1MzSgkGEBra+f09jr11FhZ0CU8ogtPg8zb/1PtF65EjIIQkv834ZB6RRJi3SUyNx0D9rvXgPz68sh7WroVWPe0Zj/4DosfHwTzDlzIVx3sghPR1cEeMqiIVgJ5fZAxffkJMZ05PJ5nH3CWfjFjQ/ANEy88fFbEFJEHq7ziARRaVYfIpGadfKIxiKwp30L7Vc/FHrCO/DRYbKmYEcA66Gr8CaoPvskhOug7fb7wJZ+E6y7B8etfxrx9g70P74GfnYQ1DAON7wkYGH0q+SpLUTh+A7SsQY4fgUaZShWClh2ylLcf+0qJOIJ/GTdCvzymXVoTjWGBFKLu3rPhnEYhaDwqkCsAcQtA7oFURlHfMl30HLZKmi6geENN6P04q9Ak82qP5s2VuiMKIrUV02mYcB5fjPGPBfNt92Htlt+hsZSAbHWdhxa9wgO/vR2sGQKUoV6jQjC4KNUcDiaHqFXFvYDD51NPXjgyk244ms3Yig3jMVzluCBG+5HIpHA7WvuwK9+sx6tDS21dk9xsGpRRSBV0QmFR1gJJHdAOhYicfkz0E+/Cjx3CPTY89F6+Wow3UBWgX1pDbR0a81oqmpFgUdUyQg1ju4o9RWzBdDauuA+twW5e++AZlkh2OGXfoveW2+A0dgckZmMnhOIuEtIeKw06n+czMh5gT8dh0zTYOgGLjjle4izNE6etwQxM47b1tyBdb97HC0NzQjCjnI6MvQ44Fb53nFJjC5Da7MrUmW04n4QMw4t2QZ29nWQqW4YC78BaAzDG25C6eXHoKVbwvyN1FPpJGDoOgYdf6/lwMgw2j7hchG6O2QeDaKQBzvuJKQv+n4YE0QKNC9ZirbLr0LuyQ3QMo21NBAQMDQNWe730v49zraGVimEkNz3RJifB0f24trHLkb/2Gc4Z/EFaEw147a1t0dgM80IFLnUklaCQnArTURx2PmvnUP2y1acCt8TXJUaaiYgDuxA+YmLEVTyiJ90ITQrgez6H6H48toIrOpGQhaPShnngsctXezKedt2V5xXMglDqGs8ZEgK4fnQ5h6L5nvWILZgIcbWrcbOq/8ONBbD0XetQssll4M7bhhhKlsDKblFNdHr8N/T3W+VXkpkBE2mKLVLBJJwJMwUshP9uPXfr8TewT/i4RfuwsYXN6I5rcDy6bxVXOQDpkkoixE6sre09b93l35nxghVU7in5gUgVgNE37uobPoBxEQ/yi+sQPXVX0NLtUIGfJo/COArRwJhE7J9oPrcq4XqMwmL0UBEraXKSgQc6R/eDnNGD/IbH4G9fjWKr7yIT/7+Ugjfx7w7V8KcOQvC9cDD5kYqD9N3SvazxIhRcv3G+R/mRxKLPtgRoHsRp6r50JgG13dhGhZsz0N2vwHPC1OrVnbUXlAUpeiarSHeHAy9vHLXrA4d9O1/PnpYTsgGt+qjsVungS9AKAO4DSSaEVQmUOgPILwIXMRJEoxS5Aq2sHQdLKbnv/bUZ13cJ/KNs47pLxWdVsfzMbslQX3bhr7weBhfPg3ljY+AJJLIFnw4Q8No+faF0BIpZDc/BT2RQN61hUk1aBrLXrTrUA/1bCHffm7i5vknS6pJ6RWzBExXHVIQ1l4hAhiaARlM5uuUhio7XQnLgNdylE773hu/yS37wcFx39/yfum29u4YtQvc88oyLCNhE80swJ6IwNdvbGXUrrp+ANcLvBlNMbqtt/TTgTL3s67Pt/bnbpvXlKBlJ/BcL4Aei4Pv+hiVxx8GTaZqzYje3IrxF59DdtOTYPE4/IDD5YHXZVr0lfHKj0d9zsNOa/vm0Zdyg87e084lbLRX49xXoBHmU9j51JWtSV4Jr5EyeMc8jbkVf2jPq9mnopcBwM9fGlo74fByY5dJ8wddEdZ3xdhCQFJ9upOarDKqOqhzfsIWTek4Lfmyuvq9/KNT9XP1Z6MbCkEwMbs1RfvHbSHUjsEwQZKZ0HBKblj+ggAkHgdLpcKIGXdd0WpatCiC4vrh/IboZQAhcEqB2HJ3/1/2HA22+Czp9e/Uhe8h9HRUFaaKguLJqDeWRYj2L8FLd+nsvU19ZzolL1CylAUP5F3/5k19S9t64obZqDtjvW6tJw6NN1VilGe1qDPLjVdgWqza0xQz7nxzZFlvwXOVLHUccjz/lk+Hzp7TkjQMizn7RkohUKqiptanT3V4EiIQGHdstSV0OuKWsbI/99VBn/sq0KhSXi26561i/+Z/GzjrxGU0fuLpAe97X+MTwwS6OVnSVPJrEoELMAe8awHhbQvM+IfP9P9V/0e5/VNgFLmo91O/3J579/5t2ct6FmXiLM2qI7tt4VUENJ1GHRWJQt1xA4zlqyJm6dVjO9PJR94fu3rtx/m31NYvCHdFMtwGbuwb/WjlrkOXL+7IxK2YUd0/WhGur7awNGxI1EcZxwsEco4tdE2rzk0n448O5v9m81jhQ/UmS2UlC+tUEC2+fdPo65LIMy+4vvP1hnaKt18gzkCBGk3dUT0VBYhkSnozTtQtK6Xhgy39Z+99bei1wz0XpYICfd3mQxs8Lux/+kbn0/kEw2hf1YlnAivZaobzxos2XF867U0xqzVtxe99Z+xvf/xG9j/ClK97GSYmQd+ya3C9kMS/fn7XxkNFG325kpM0mdWUssKsKXke7EA4LTHLarOM+CMDYxeuGshtppNga63q1FCglbJzT0l1Lb+p8zcdsxN/sXM7sPM94Xm2RHM3NZpm6ShmnXc+2HLoW8OfTgweCbau3Q/zWd267NSmRT//7sxtrWmzc2B/BcVRhztVB5aps87GGEbK/sAdb46e+9SnhU+mdm9HSpx6D6fscEl3y/F3Hdv9coNG23bnSii7Pve5D51S1mFayPl8aOWhsXO25ks7I+MdIefzQJsJjZ59Sfv5ZyxvfMgX5szduyg8mx/c9/rYP+x5beh53w7E/we2fkyFZk+Tqd/69c4rLj6p4V6DI148aMMBrW7+tHjNqv/JbugvRzn2J8Rhak5PzDBunNvxg+UzmlYSLq2R8TJ8gurzY+XrHh3MrR/yPl8e+Vyhk6DVaOgwjDO+23HJSBbeJ69kn66Ou3744J8BtgaaqnYxmnvSzFjq+mVd1wRjTmzV27l7PhhxivWG+bPk1c09MRNPXz27/R8rRUd/bDh/707bLUVzpsO4fvwvQpy3aGo4vwkAAAAASUVORK5CYII="

    ''' <summary>
    ''' Checks inside the lock, so concurrent first calls decode the image only once. Every caller
    ''' gets the same shared Bitmap.
    ''' </summary>
    Private Shared Function _LoadTarczeSprite() As Bitmap
        ' dekodowanie base64 -> MemoryStream -> Bitmap
        ' pod lockiem, jeden Bitmap współdzielony przez całość kodu
        SyncLock _tarczeLock
            If _tarczeSprite Is Nothing Then
                Dim raw() As Byte = Convert.FromBase64String(_TARCZE_PNG_B64)
                Using ms = New IO.MemoryStream(raw)
                    _tarczeSprite = New Bitmap(ms)
                End Using
            End If
            Return _tarczeSprite
        End SyncLock
    End Function

    ' Wycina tarczę o podanym indeksie z obrazka z tarczami
    Private Shared Function _PobierzTarczeAbonamentu(idx As Integer) As Bitmap
        Dim sprite As Bitmap = _LoadTarczeSprite()
        Dim cellW As Integer = sprite.Width \ 3
        If idx < 0 Then idx = 0
        If idx > 2 Then idx = 2
        Dim src As New Rectangle(idx * cellW, 0, cellW, sprite.Height)
        Return sprite.Clone(src, sprite.PixelFormat)
    End Function

    ''' <summary>
    ''' Example: 31 days gives index 0 in green, 30 days gives index 1 in goldenrod, and a negative
    ''' count gives index 2 in dark red. Nothing is shown without an owner form that has a
    ''' MenuStrip.
    ''' </summary>
    Private Sub LogoAbonamentuInfo(iLiczbaDniAbonamentu As Integer, dDataAbonamentu As Date)

        If WinFormMe Is Nothing Then Exit Sub
        ' idx tarczy: 0 > 30 dni, 1 <= 30 dni (ostatni miesiąc) , 2 – abonament bez aktualizacji po terminie
        Dim menu As MenuStrip = _ZnajdzMenuStripW(WinFormMe)
        If menu Is Nothing Then Exit Sub
        Dim idxStanu As Integer
        Dim kolor As Color
        If iLiczbaDniAbonamentu < 0 Then
            idxStanu = 2
            kolor = Color.DarkRed
        Else
            If iLiczbaDniAbonamentu <= 30 Then
                idxStanu = 1
                kolor = Color.DarkGoldenrod
            Else
                idxStanu = 0
                kolor = Color.DarkGreen
            End If
        End If

        Dim sTxt As String = "Abonament do " & dDataAbonamentu.ToString("yyyy-MM-dd")

        Dim bmpTarcza As Bitmap = _PobierzTarczeAbonamentu(idxStanu)

        ' Szukam wczesniejszej pozycji (wywolane ponownie) po nazwie
        Dim lbl As ToolStripLabel = Nothing
        ' Looked up by name, so repeated calls update one right-aligned label instead of adding
        ' new ones.
        For Each it As ToolStripItem In menu.Items
            If it.Name = "_lblAbonamentInfo_RALSAZA" AndAlso TypeOf it Is ToolStripLabel Then
                lbl = DirectCast(it, ToolStripLabel)
                Exit For
            End If
        Next
        If lbl Is Nothing Then
            lbl = New ToolStripLabel() With {
                .Name = "_lblAbonamentInfo_RALSAZA",
                .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText,
                .ImageScaling = ToolStripItemImageScaling.None,
                .ImageAlign = ContentAlignment.MiddleLeft,
                .TextAlign = ContentAlignment.MiddleLeft,
                .Alignment = ToolStripItemAlignment.Right,
                .Margin = New Padding(0, 0, 6, 0),
                .Padding = New Padding(2, 0, 4, 0),
                .Font = New Font(menu.Font, FontStyle.Bold)
            }
            menu.Items.Add(lbl)
        End If

        ' Each call clones a new image, so the previous one belongs only to the label and is
        ' disposed when replaced. The reference check keeps the newly assigned image from being
        ' disposed.
        Dim stara As Image = lbl.Image
        lbl.Image = bmpTarcza
        If stara IsNot Nothing AndAlso Not ReferenceEquals(stara, bmpTarcza) Then
            Try : stara.Dispose() : Catch : End Try
        End If

        lbl.Text = sTxt
        lbl.ToolTipText = sTxt
        lbl.ForeColor = kolor

    End Sub

    ' Szuka MenuStrip w formie: najpierw używa form.MainMenuStrip, jak zwróci null, to skanuje kontrolki.
    Private Shared Function _ZnajdzMenuStripW(formMe As Form) As MenuStrip
        If formMe Is Nothing Then Return Nothing
        If formMe.MainMenuStrip IsNot Nothing Then Return formMe.MainMenuStrip
        For Each c As Control In formMe.Controls
            If TypeOf c Is MenuStrip Then Return DirectCast(c, MenuStrip)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Posts the query, cut to 2048 characters, as form field SQLSel, with the credentials and
    ''' address produced by _DekStr. It expects XML with one Tabela element holding Record elements,
    ''' and builds a DataTable of string columns from it. Every failure shows a message box and
    ''' returns Nothing.
    ''' </summary>
    Private Function ReadWWWMySQLSelect(sSql As String) As DataTable
        Dim _retDt As DataTable = Nothing
        Dim UTF8 As New System.Text.UTF8Encoding
        Dim myWebClient As New System.Net.WebClient
        Dim myParameters As New System.Collections.Specialized.NameValueCollection
        Dim myRes As Byte()
        Dim strResponse As String
        Try
            myWebClient.Credentials = New System.Net.NetworkCredential(_DekStr("<ZASZYFROWANY_LOGIN>"), _DekStr("<ZASZYFROWANE_HASLO>"))
            myWebClient.Encoding = System.Text.Encoding.UTF8
            myParameters.Add("SQLSel", UTF8encode(Left(sSql, 2048)))
            myRes = myWebClient.UploadValues(_DekStr("<ZASZYFROWANY_ADRES_USLUGI>"), "POST", myParameters)
            strResponse = UTF8.GetString(myRes)
        Catch ex As Exception
            MsgBox("Bład odczytu danych z serwera WWW. Opis błędu: " & ex.Message, MsgBoxStyle.Exclamation, "Błąd")
            Return Nothing
        End Try
        Dim myXml As New System.Xml.XmlDocument
        Dim MXElem As Xml.XmlElement
        Dim MXNodes As Xml.XmlNodeList
        Dim PTabela As Xml.XmlNodeList
        Dim Rvs As Xml.XmlNode
        Dim Prec As DataRow
        ' The XML declaration is 38 characters long. Searching the first 39 allows one leading
        ' character, such as a byte-order mark kept by GetString.
        If Left(strResponse, 39).Contains("<?xml version=""1.0"" encoding=""utf-8""?>") Then
            Try
                myXml.LoadXml(strResponse)
                MXNodes = myXml.GetElementsByTagName("Tabela")
                ' Exactly one Tabela element is required; zero or several give Nothing.
                If MXNodes.Count = 1 Then
                    PTabela = MXNodes(0).SelectNodes("Record")
                    For Each Rvs In PTabela
                        ' Columns come from the first record's element names. A later record with
                        ' an element name not seen there throws, and the Catch returns Nothing. A
                        ' table with no records also returns Nothing.
                        If _retDt Is Nothing Then
                            _retDt = New DataTable
                            For Each MXElem In Rvs.ChildNodes
                                ' dodanie kolumny do _retDt
                                _retDt.Columns.Add(MXElem.Name, Type.GetType("System.String"))
                            Next
                        End If
                        Prec = _retDt.NewRow
                        For Each MXElem In Rvs.ChildNodes
                            ' zapisanie wszystkich kolumn w wierszu 
                            Prec(MXElem.Name) = MXElem.InnerText
                        Next
                        _retDt.Rows.Add(Prec)
                    Next
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                MsgBox("Błąd analizy otrzymanych danych z serwera WWW. Opis Błedu: " & ex.Message, MsgBoxStyle.Exclamation, "Błąd")
                Return Nothing
            End Try
        Else
            MsgBox("Błąd otrzymanych danych z serwera WWW." & Environment.NewLine & strResponse, MsgBoxStyle.Exclamation, "Błąd")
            Return Nothing
        End If
        Return _retDt
    End Function

    ''' <summary>
    ''' Encodes to UTF-8 bytes and decodes them back. Well-formed text comes back unchanged, while
    ''' unpaired surrogate halves become U+FFFD. GetBytes adds no byte-order mark, even though the
    ''' constructor is passed True.
    ''' </summary>
    Public Shared Function UTF8encode(str As String) As String
        Dim UTF8 As New System.Text.UTF8Encoding(True)
        Dim utf8bytes() As Byte = UTF8.GetBytes(str)
        Return UTF8.GetString(utf8bytes)
    End Function

End Class
