' Stores one row of typed settings per program number and configuration number in the SQL Server
' table ralsaza_konfiguracja, and runs two trial-period checks on top of it. The constructor reads
' that row into the V* properties. When needed it first creates the table or adds columns through
' UpgradeTableData. Callers change the properties and then call WriteConfig, which inserts the row
' on its first save and then updates every column in one transaction. The two shared trial checks
' read a coded pair of dates from one string slot, compare it with the server's date, write the
' pair back through WriteConfig and return whether work may continue.
Imports ObviRio.Wspolne_RALSAZA

''' <summary>
''' An instance is usable only when the constructor set Pinitialized; otherwise WriteConfig returns
''' False and the V* properties keep their defaults.
''' </summary>
Public Class Konfiguracja_RALSAZA


    ''' <summary>
    ''' Set to True only by the constructor, once the table is reachable or has just been created;
    ''' WriteConfig returns False at once while it is False. ReadOnly still allows the constructor
    ''' to assign it.
    ''' </summary>
    Private ReadOnly Pinitialized As Boolean = False
    ''' <summary>
    ''' WriteConfig uses this connection when it is passed none, and ConfigurationExists always uses
    ''' it; it stays Nothing after a failed constructor.
    ''' </summary>
    Private ReadOnly PMyConnection As SqlClient.SqlConnection = Nothing
    ''' <summary>
    ''' Program number written to konf_prgId on insert and used together with konf_id in the WHERE
    ''' of every update; -1 until the constructor succeeds.
    ''' </summary>
    Private ReadOnly PrgId As Integer = -1

    ''' <summary>
    ''' Configuration number within the program, stored in konf_konfId; together with PrgId it
    ''' selects the row the constructor loads.
    ''' </summary>
    Public ReadOnly Property KonfId As Integer = -1

    ''' <summary>
    ''' Primary key konf_id of the loaded row; -1 means no row exists yet, so the next WriteConfig
    ''' inserts one before it updates.
    ''' </summary>
    Public ReadOnly Property RKonfId As Integer = -1

    ''' <summary>
    ''' True until rewrite_values loads a row or WriteConfig succeeds, so it tells callers whether
    ''' the values are still only defaults.
    ''' </summary>
    Public Property DefaultData As Boolean = True

    ''' <summary>
    ''' VBool1 to VBool10 map to the bit columns konf_bool1 to konf_bool10; WriteConfig writes them
    ''' as 1 or 0 and a NULL column reads back as False.
    ''' </summary>
    Public Property VBool1 As Boolean = False
    Public Property VBool2 As Boolean = False
    Public Property VBool3 As Boolean = False
    Public Property VBool4 As Boolean = False
    Public Property VBool5 As Boolean = False
    Public Property VBool6 As Boolean = False
    Public Property VBool7 As Boolean = False
    Public Property VBool8 As Boolean = False
    Public Property VBool9 As Boolean = False
    Public Property VBool10 As Boolean = False
    ''' <summary>
    ''' VStr1 to VStr7 map to varchar(255) columns, and WriteConfig trims them and cuts them to 255
    ''' characters; the VStrL columns are cut to 5000 and the VStrSL columns to nvarchar(max) are
    ''' only trimmed.
    ''' </summary>
    Public Property VStr1 As String = ""
    Public Property VStr2 As String = ""
    Public Property VStr3 As String = ""
    Public Property VStr4 As String = ""
    Public Property VStr5 As String = ""
    Public Property VStr6 As String = ""
    Public Property VStr7 As String = ""
    Public Property VStrL8 As String = ""
    Public Property VStrL9 As String = ""
    Public Property VStrL10 As String = ""
    Public Property VStrSL11 As String = ""
    Public Property VStrSL12 As String = ""
    ''' <summary>
    ''' -65535 is the same value rewrite_values gives for a NULL column; WriteConfig writes the
    ''' number as it stands, so an int never set is stored as -65535, not NULL.
    ''' </summary>
    Public Property VInt1 As Integer = -65535
    Public Property VInt2 As Integer = -65535
    Public Property VInt3 As Integer = -65535
    Public Property VInt4 As Integer = -65535
    Public Property VInt5 As Integer = -65535
    Public Property VInt6 As Integer = -65535
    Public Property VInt7 As Integer = -65535
    Public Property VInt8 As Integer = -65535
    Public Property VInt9 As Integer = -65535
    Public Property VInt10 As Integer = -65535
    Public Property VInt11 As Integer = -65535
    Public Property VInt12 As Integer = -65535
    Public Property VInt13 As Integer = -65535
    Public Property VInt14 As Integer = -65535
    Public Property VInt15 As Integer = -65535
    Public Property VInt16 As Integer = -65535
    Public Property VInt17 As Integer = -65535
    Public Property VInt18 As Integer = -65535
    Public Property VInt19 As Integer = -65535
    Public Property VInt20 As Integer = -65535
    ''' <summary>
    ''' Money values use the same -65535 default and are passed to WriteConfig's UPDATE as Money
    ''' parameters, not as literals.
    ''' </summary>
    Public Property VMoney1 As Decimal = -65535
    Public Property VMoney2 As Decimal = -65535
    Public Property VMoney3 As Decimal = -65535
    Public Property VMoney4 As Decimal = -65535
    Public Property VMoney5 As Decimal = -65535
    ''' <summary>
    ''' WriteConfig writes NULL for any date not later than 1/1/1800, and rewrite_values turns NULL
    ''' back into 1/1/1800, so an unset date survives a save and a reload.
    ''' </summary>
    Public Property VDate1 As Date = #1/1/1800#
    Public Property VDate2 As Date = #1/1/1800#
    Public Property VDate3 As Date = #1/1/1800#
    Public Property VDateTime4 As Date = #1/1/1800#
    Public Property VDateTime5 As Date = #1/1/1800#

    ''' <summary>
    ''' Ten-day trial check that keeps its state in the string slot chosen by DemoStringId (1 to 12)
    ''' of the passed konf. Any other id leaves DemoStr empty, so each run is handled as a first run
    ''' and the pair is stored in no slot. The function returns whether work may continue and clears
    ''' the ByRef Demo while the trial is still running.
    ''' </summary>
    Public Shared Function SprawdzWersjaDemo10dni(ByRef Demo As Boolean, ByVal WersjaDoPisania As Boolean, ByRef WersjaUprawnien As Integer, ByVal MySqlConn As SqlClient.SqlConnection, ByVal Reg_Proj As String, ByVal konf As Konfiguracja_RALSAZA, ByVal DemoStringId As Integer, ByVal ControlWersjaDemo As Label) As Boolean

        Dim DataAktualna As Date
        Dim DataAktualna_bez_godz As Date
        Dim DataPoczatkowa_ustawiona As Date
        Dim DataKoncowa_ustawiona As Date
        Dim DataDemoStr As String
        Dim DataTabelaStr() As String
        Dim DemoStr As String = ""
        Dim MoznaPracowac As Boolean = True

        ' And (not AndAlso) evaluates all three operands, so SprawdzNip runs a query even when
        ' Demo is already False.
        If Demo = True And WersjaDoPisania = False And SprawdzNip(MySqlConn, "8941014470", False, Nothing) = False Then

            ' Same id-to-property mapping as the write-back further down; both Select Case blocks
            ' must be kept in step.
            Select Case DemoStringId
                Case 1
                    DemoStr = konf.VStr1
                Case 2
                    DemoStr = konf.VStr2
                Case 3
                    DemoStr = konf.VStr3
                Case 4
                    DemoStr = konf.VStr4
                Case 5
                    DemoStr = konf.VStr5
                Case 6
                    DemoStr = konf.VStr6
                Case 7
                    DemoStr = konf.VStr7
                Case 8
                    DemoStr = konf.VStrL8
                Case 9
                    DemoStr = konf.VStrL9
                Case 10
                    DemoStr = konf.VStrL10
                Case 11
                    DemoStr = konf.VStrSL11
                Case 12
                    DemoStr = konf.VStrSL12
            End Select
            'Sprawdzam wersję demo
            If Not ControlWersjaDemo Is Nothing Then
                ControlWersjaDemo.Visible = True
            End If
            ' Set to 999 on every path of the trial branch, whether the trial is running or has
            ' ended.
            WersjaUprawnien = 999
            ' w ostateczności data systemowa jesli data sql nie będzie odczytywana
            If sql_Select_Value(MySqlConn, True, DataAktualna, "SELECT GETDATE () as DT", "DT", Nothing, Nothing, 1500, Nothing) = False Then DataAktualna = Date.Now()
            ' Time of day is dropped so that every comparison below is by whole days.
            DataAktualna_bez_godz = New Date(DataAktualna.Year, DataAktualna.Month, DataAktualna.Day)

            ' An empty slot means a first run: the end date is today plus 10 days and the
            ' last-seen date is today. For example, on 5 March the end becomes 15 March and the
            ' rewind check passes because the dates are equal.
            If String.IsNullOrEmpty(DemoStr) = True Then
                DataPoczatkowa_ustawiona = New Date(Date.Today.Year, Date.Today.Month, Date.Today.Day)
                DataPoczatkowa_ustawiona = DataPoczatkowa_ustawiona.AddDays(10)
                DataKoncowa_ustawiona = DataAktualna_bez_godz
                info("Aktywowano próbną 10 dniową wersję testową programu " & Reg_Proj & Environment.NewLine & "Po minięciu okresu testowego funkcjonalność programu zostanie ograniczona do pracy z podmiotem DEMO o NIP 111-11-11-111")
            Else 'mamy do czynienie ze zmienną zawierającą drugą datę
                ' The slot holds two PassCode parts joined by Chr(253): the end date, then the
                ' last-seen date. Each decoded part must be 10 characters long and parse as a
                ' date; otherwise the end becomes 1/1/1980, which is already past, and the trial
                ' has ended.
                DataTabelaStr = DemoStr.Split(Chr(253))
                If DataTabelaStr.Length = 2 Then
                    Dim TempString As String
                    TempString = PassDeCode(DataTabelaStr(0))
                    If TempString.Length <> 10 OrElse IsDate(TempString) = False OrElse Date.TryParse(TempString, DataPoczatkowa_ustawiona) = False Then
                        DataPoczatkowa_ustawiona = New Date(1980, 1, 1)
                    End If
                    TempString = PassDeCode(DataTabelaStr(1))
                    ' A bad second part also resets last-seen to today, so that unreadable data
                    ' ends the trial without also raising the rewind message.
                    If TempString.Length <> 10 OrElse IsDate(TempString) = False OrElse Date.TryParse(TempString, DataKoncowa_ustawiona) = False Then
                        DataPoczatkowa_ustawiona = New Date(1980, 1, 1)
                        DataKoncowa_ustawiona = DataAktualna_bez_godz
                    End If
                Else
                    ' Any count of parts other than two is handled the same way as unreadable
                    ' dates.
                    DataPoczatkowa_ustawiona = New Date(1980, 1, 1)
                    DataKoncowa_ustawiona = DataAktualna_bez_godz
                End If
            End If
            ' A last-seen date later than today means the clock was moved back. For example, with
            ' last-seen 10 March and today 8 March, 8 is less than 10, so the end is forced to
            ' 1980.
            If DataAktualna_bez_godz < DataKoncowa_ustawiona Then
                'cofnięcie daty systemowej na wcześniejszą niż była wcześniej
                blad("Wykryto zmianę daty systemowej na wcześniejszą." & Environment.NewLine & "Wersja DEMO 10 dniowa została wyłączona !!!", Nothing, Nothing, Nothing)
                DataPoczatkowa_ustawiona = New Date(1980, 1, 1)
            End If

            ' The pair written back keeps the end date (as read, or forced) and records today as
            ' the new last-seen date for the next rewind check.
            DataDemoStr = PassCode(CStr(Str2Date(CStr(DataPoczatkowa_ustawiona), Str2DateEnum.yyyymmdd))) & Chr(253) & PassCode(CStr(Str2Date(CStr(DataAktualna_bez_godz), Str2DateEnum.yyyymmdd)))

            Select Case DemoStringId
                Case 1
                    konf.VStr1 = DataDemoStr
                Case 2
                    konf.VStr2 = DataDemoStr
                Case 3
                    konf.VStr3 = DataDemoStr
                Case 4
                    konf.VStr4 = DataDemoStr
                Case 5
                    konf.VStr5 = DataDemoStr
                Case 6
                    konf.VStr6 = DataDemoStr
                Case 7
                    konf.VStr7 = DataDemoStr
                Case 8
                    konf.VStrL8 = DataDemoStr
                Case 9
                    konf.VStrL9 = DataDemoStr
                Case 10
                    konf.VStrL10 = DataDemoStr
                Case 11
                    konf.VStrSL11 = DataDemoStr
                Case 12
                    konf.VStrSL12 = DataDemoStr
            End Select
            ' When the pair cannot be saved, the trial ends for this run as well.
            If konf.WriteConfig(Nothing, Nothing) = False Then
                DataPoczatkowa_ustawiona = New Date(1980, 1, 1)
            End If

            ' The end day itself still counts: with end 15 March, the program runs unlimited on 15
            ' March and is limited from 16 March.
            If DataPoczatkowa_ustawiona >= DataAktualna_bez_godz Then
                info("Uruchomiono wersję testową programu." & Environment.NewLine & "Program będzie działał bez ograniczeń do dnia: " & CStr(Str2Date(CStr(DataPoczatkowa_ustawiona), Str2DateEnum.yyyymmdd)))
                Demo = False
            Else
                blad("Uruchomiono wersję DEMO programu. Minął 10 dniowy czas testowy." & Environment.NewLine & "Program bez ograniczeń działa tylko z podmiotem DEMO o numerze NIP 111-11-11-111", Nothing, Nothing, Nothing)
                MoznaPracowac = False
            End If

            ' If either of these NIPs is found, work is allowed and Demo is cleared whatever the
            ' dates say; Or queries both of them.
            If SprawdzNip(MySqlConn, "111-11-11-111", False, Nothing) = True Or SprawdzNip(MySqlConn, "894-101-44-70", False, Nothing) = True Then
                MoznaPracowac = True
                Demo = False
            End If

        Else
            ' Outside the trial branch the label is hidden and the function returns True with Demo
            ' unchanged.
            If Not ControlWersjaDemo Is Nothing Then
                ControlWersjaDemo.Visible = False
            End If
        End If
        Return MoznaPracowac

    End Function

    ''' <summary>
    ''' Timed trial check that keeps its state in VStr7 of configuration 6 of ProgramId, with a
    ''' 15-day period. For license 99999 with a matching LicNip, the end date is taken from
    ''' LicDemoData. Messages go through RALSAZADemoInfo.DemoInfoMsgBox, after &lt;RegProj&gt; and
    ''' &lt;DemoData&gt; are replaced in the passed texts. On return, LicDemoData holds the end date
    ''' in effect, or 31 Dec 2099 outside the trial branch.
    ''' </summary>
    Public Shared Function SprawdzWersjaDemoCzasowa(ProgramId As Integer, ByRef Demo As Boolean, ByVal WersjaDoPisania As Boolean, ByRef WersjaUprawnien As Integer, ByVal MySqlConn As SqlClient.SqlConnection, ByVal Reg_Proj As String, ByRef LicDemoData As Date, ByVal LicenseId As Integer, ByVal ControlWersjaDemo As Label, ByVal LicNip As String, Optional NieWyswietlajInfoDemo As Boolean = False, Optional ByVal InfoDemo14Dni As String = "<c><b>Aktywowano czasową wersję próbną programu <RegProj></b><cr>Wersja DEMO aktywna do dnia: <DemoData><cr>Po minięciu okresu testowego funkcjonalność programu zostanie ograniczona do pracy z podmiotem DEMO o NIP 111-11-11-111", Optional ByVal InfoDemoTrwa As String = "<c><b>Uruchomiono wersję testową programu.</b><cr>Program będzie działał bez ograniczeń do dnia: <DemoData>", Optional ByVal InfoDemoMinelo As String = "<c><b>Uruchomiono wersję DEMO programu. Minął czas testowy.</b><cr>Program bez ograniczeń działa tylko z podmiotem DEMO o numerze NIP 111-11-11-111") As Boolean
        Dim DataAktualna As Date
        Dim DataAktualna_bez_godz As Date
        Dim DataDemoCzasowe_ustawiona As Date
        Dim DataDemoCzasowe_sprawdzana As Date
        Dim DataTabelaStr() As String
        Dim MoznaPracowac As Boolean = True
        Dim k As Integer


        ' w ostateczności data systemowa jesli data sql nie będzie odczytywana
        If sql_Select_Value(MySqlConn, True, DataAktualna, "SELECT GETDATE () as DT", "DT", Nothing, Nothing, 1500, Nothing) = False Then DataAktualna = Date.Now()
        DataAktualna_bez_godz = New Date(DataAktualna.Year, DataAktualna.Month, DataAktualna.Day)

        ' This assignment runs before the trial branch, so the value is also set when that branch
        ' is skipped.
        If WersjaDoPisania = True OrElse SprawdzNip(MySqlConn, "894-101-44-70", False, Nothing) = True Then
            WersjaUprawnien = 9999
        End If


        ' AndAlso stops early, so the NIP query runs only when Demo is True and WersjaDoPisania is
        ' False.
        If Demo = True AndAlso WersjaDoPisania = False AndAlso SprawdzNip(MySqlConn, "894-101-44-70", False, Nothing) = False Then
            ' A separate configuration object is loaded here. If its table is unusable, VStr7 is
            ' empty and WriteConfig later fails, so the run starts as a first run and then ends
            ' with the 1980 end date.
            Dim Konf As New Konfiguracja_RALSAZA(MySqlConn, 6, ProgramId, Nothing)
            Dim DemoCzasoweString As String = Konf.VStr7

            If ControlWersjaDemo Is Nothing = False Then ControlWersjaDemo.Visible = True
            WersjaUprawnien = 9999

            If String.IsNullOrEmpty(DemoCzasoweString) = True Then
                DataDemoCzasowe_ustawiona = New Date(Date.Today.Year, Date.Today.Month, Date.Today.Day)
                ' On a first run a matching license replaces the fifteen-day end with the date the
                ' caller supplied.
                If LicenseId = 99999 AndAlso SprawdzNip(MySqlConn, LicNip, False, Nothing) = True Then
                    DataDemoCzasowe_ustawiona = LicDemoData
                Else
                    DataDemoCzasowe_ustawiona = DataDemoCzasowe_ustawiona.AddDays(15)
                End If
                DataDemoCzasowe_sprawdzana = DataAktualna_bez_godz
                ' If the first-run dialog returns 1, the function returns False before anything is
                ' stored, so the next start is again handled as a first run.
                k = RALSAZADemoInfo.DemoInfoMsgBox(MySqlConn, ProgramId, InfoDemo14Dni.Replace("<RegProj>", Reg_Proj).Replace("<DemoData>", dt2str(DataDemoCzasowe_ustawiona, Daty2StrEnum.Dt2StrPolska)), False, True, False, False)
                If k = 1 Then
                    Return False
                End If
            Else
                ' Same two-part, Chr(253)-separated format and the same validation as in the
                ' ten-day check.
                DataTabelaStr = DemoCzasoweString.Split(Chr(253))
                If DataTabelaStr.Length = 2 Then
                    Dim TempString As String
                    TempString = PassDeCode(DataTabelaStr(0))
                    If TempString.Length <> 10 OrElse IsDate(TempString) = False OrElse Date.TryParse(TempString, DataDemoCzasowe_ustawiona) = False Then
                        DataDemoCzasowe_ustawiona = New Date(1980, 1, 1)
                    End If
                    TempString = PassDeCode(DataTabelaStr(1))
                    If TempString.Length <> 10 OrElse IsDate(TempString) = False OrElse Date.TryParse(TempString, DataDemoCzasowe_sprawdzana) = False Then
                        DataDemoCzasowe_ustawiona = New Date(1980, 1, 1)
                        DataDemoCzasowe_sprawdzana = DataAktualna_bez_godz
                    End If
                    ' The license date replaces the stored end date only when that date decoded
                    ' correctly (later than 1980), so a trial ended by bad data or a rewind stays
                    ' ended.
                    If LicenseId = 99999 AndAlso DataDemoCzasowe_ustawiona > New Date(1980, 1, 1) AndAlso SprawdzNip(MySqlConn, LicNip, False, Nothing) = True Then
                        DataDemoCzasowe_ustawiona = LicDemoData
                    End If
                Else
                    DataDemoCzasowe_ustawiona = New Date(1980, 1, 1)
                    DataDemoCzasowe_sprawdzana = DataAktualna_bez_godz
                End If
            End If

            ' Clock-rewind check, as in the ten-day variant: a stored last-seen date after today
            ' ends the trial.
            If DataAktualna_bez_godz < DataDemoCzasowe_sprawdzana Then
                'cofnięcie daty systemowej na wcześniejszą niż była wcześniej
                blad("Wykryto zmianę daty systemowej na wcześniejszą." & Environment.NewLine & "Wersja DEMO czasowa została wyłączona !!!", Nothing, Nothing, Nothing)
                DataDemoCzasowe_ustawiona = New Date(1980, 1, 1)
            End If

            ' The pair is written back with dt2str in Polish format: the end date, then today as
            ' the new last-seen date.
            DemoCzasoweString = PassCode(dt2str(DataDemoCzasowe_ustawiona, Daty2StrEnum.Dt2StrPolska)) & Chr(253) & PassCode(dt2str(DataAktualna_bez_godz, Daty2StrEnum.Dt2StrPolska))
            Konf.VStr7 = DemoCzasoweString
            ' As with any unsaved pair, a failed save ends the trial for this run.
            If Konf.WriteConfig(Nothing, Nothing) = False Then 'Trzeba zwrócić false (info w konf.write)
                DataDemoCzasowe_ustawiona = New Date(1980, 1, 1)
            End If

            ' For example, with end date 20 May the program runs unlimited through 20 May and is
            ' limited from 21 May.
            If DataDemoCzasowe_ustawiona >= DataAktualna_bez_godz Then ' jeśli jest OK starsza lub równa 
                ' The flag hides only the "still running" message; the "trial ended" message below
                ' is always shown.
                If NieWyswietlajInfoDemo = False Then
                    RALSAZADemoInfo.DemoInfoMsgBox(MySqlConn, ProgramId, InfoDemoTrwa.Replace("<DemoData>", dt2str(DataDemoCzasowe_ustawiona, Daty2StrEnum.Dt2StrPolska)), True, True, False, False)
                End If
                Demo = False
            Else
                RALSAZADemoInfo.DemoInfoMsgBox(MySqlConn, ProgramId, InfoDemoMinelo, True, True, False, False)
                MoznaPracowac = False 'nie ma licenji
            End If
            ' The caller receives 1/1/1980 here when the trial was ended by bad data, a rewind or
            ' a failed save.
            LicDemoData = DataDemoCzasowe_ustawiona

            ' Unlike the ten-day variant, only this one NIP lifts the limit after the dates are
            ' checked.
            If SprawdzNip(MySqlConn, "111-11-11-111", False, Nothing) = True Then
                MoznaPracowac = True
                Demo = False
            End If
        Else
            ' Skipping the trial clears Demo and reports a far-future end date, so callers
            ' comparing dates see no limit.
            Demo = False
            LicDemoData = New Date(2099, 12, 31)
            If ControlWersjaDemo Is Nothing = False Then ControlWersjaDemo.Visible = False
        End If
        Return MoznaPracowac

    End Function


    ' PODSTAWY DO PRACY Z TABELĄ KONFIGURACJI

    Public Function WriteConfig(Optional SQLConnection As System.Data.SqlClient.SqlConnection = Nothing, Optional transSQL As SqlClient.SqlTransaction = Nothing) As Boolean
        ' The result starts as True and each failing step sets it to False; later steps run only
        ' while it is still True.
        WriteConfig = True
        If Not Pinitialized Then Return False 'bez tablicy konfiguracji nie ma sensu działać
        Dim MySqlConn As SqlClient.SqlConnection
        ' A passed connection overrides the one stored by the constructor; a passed transaction is
        ' used with whichever connection is chosen here.
        If SQLConnection Is Nothing Then
            MySqlConn = PMyConnection
        Else
            MySqlConn = SQLConnection
        End If
        ' Saving the key lets a failed save after a fresh insert put RKonfId back to -1, so the
        ' next call tries the insert again.
        Dim RollBackId As Integer = RKonfId
        Dim sqlT As SqlClient.SqlTransaction
        ' The method opens its own transaction only when the caller passes none, and then commits
        ' or rolls it back itself; a caller's transaction is never committed or rolled back here.
        If transSQL Is Nothing Then
            Try
                sqlT = MySqlConn.BeginTransaction
            Catch ex As Exception
                blad("Błąd rozpoczęcia transakcji SQL", ex, Nothing, Nothing)
                Return False
            End Try
        Else
            sqlT = transSQL
        End If

        ' Only a row not yet stored is inserted, and with key columns only; the UPDATE below fills
        ' every value column.
        If RKonfId = -1 Then
            Dim k As Integer
            ' The new konf_id comes from tbl_insIdent_max_id, and only a positive result is
            ' accepted.
            k = tbl_insIdent_max_id(MySqlConn, "ralsaza_konfiguracja", 1, sqlT)
            If k > 0 Then
                If sql_Exec(MySqlConn, True, "INSERT INTO ralsaza_konfiguracja (konf_id, konf_prgId, konf_konfId) VALUES (" & k.ToString & "," & PrgId.ToString & "," & KonfId.ToString & ")", "Błąd dodania konfiguracji programu", sqlT, Nothing, 1500) Then
                    ' The key is set before the UPDATE so that its WHERE clause finds the row just
                    ' inserted.
                    _RKonfId = k
                Else
                    WriteConfig = False
                End If
            Else
                WriteConfig = False
            End If

        End If

        If WriteConfig = True Then
            Dim sqlstr As String
            ' Ints and bools go in as literals; strings, money and dates go in as parameters. The
            ' WHERE matches both konf_id and konf_prgId.
            sqlstr = "UPDATE dbo.ralsaza_konfiguracja SET konf_int1=" & VInt1.ToString & ", konf_int2=" & VInt2.ToString & ", konf_int3=" & VInt3.ToString & ", konf_int4=" & VInt4.ToString & ", konf_int5=" & VInt5.ToString & ", konf_int6=" & VInt6.ToString & ", konf_int7=" & VInt7.ToString & ", konf_int8=" & VInt8.ToString & ", konf_int9=" & VInt9.ToString & ", konf_int10=" & VInt10.ToString & ", " & " konf_int11=" & VInt11.ToString & ", konf_int12=" & VInt12.ToString & ", konf_int13=" & VInt13.ToString & ", konf_int14=" & VInt14.ToString & ", konf_int15=" & VInt15.ToString & ", konf_int16=" & VInt16.ToString & ", konf_int17=" & VInt17.ToString & ", konf_int18=" & VInt18.ToString & ", konf_int19=" & VInt19.ToString & ", konf_int20=" & VInt20.ToString & ", " & " konf_bool1=" & If(VBool1 = True, "1", "0") & ", konf_bool2=" & If(VBool2 = True, "1", "0") & ", konf_bool3=" & If(VBool3 = True, "1", "0") & ", konf_bool4=" & If(VBool4 = True, "1", "0") & ", konf_bool5=" & If(VBool5 = True, "1", "0") & ", " & " konf_bool6=" & If(VBool6 = True, "1", "0") & ", konf_bool7=" & If(VBool7 = True, "1", "0") & ", konf_bool8=" & If(VBool8 = True, "1", "0") & ", konf_bool9=" & If(VBool9 = True, "1", "0") & ", konf_bool10=" & If(VBool10 = True, "1", "0") & ", " & " konf_money1=@vm1, konf_money2=@vm2, konf_money3=@vm3, konf_money4=@vm4, konf_money5=@vm5, konf_date1=@vd1, konf_date2=@vd2, konf_date3=@vd3, konf_date4=@vd4, konf_date5=@vd5, " & " konf_str1=@vc1, konf_str2=@vc2, konf_str3=@vc3, konf_str4=@vc4, konf_str5=@vc5, konf_str6=@vc6, konf_str7=@vc7, konf_strL8=@vc8, konf_strL9=@vc9, konf_strL10=@vc10, konf_strSL11=@vc11, konf_strSL12=@vc12 WHERE konf_id=" & RKonfId.ToString & " AND konf_prgId=" & PrgId.ToString
            Try
                Dim sqlMyCommand As New SqlClient.SqlCommand
                ' Strings are trimmed and cut to the column width so that a long value cannot make
                ' the update fail on truncation.
                sqlMyCommand.Parameters.Add("@vc1", SqlDbType.VarChar).Value = Left(VStr1.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc2", SqlDbType.VarChar).Value = Left(VStr2.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc3", SqlDbType.VarChar).Value = Left(VStr3.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc4", SqlDbType.VarChar).Value = Left(VStr4.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc5", SqlDbType.VarChar).Value = Left(VStr5.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc6", SqlDbType.VarChar).Value = Left(VStr6.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc7", SqlDbType.VarChar).Value = Left(VStr7.Trim, 255)
                sqlMyCommand.Parameters.Add("@vc8", SqlDbType.VarChar).Value = Left(VStrL8.Trim, 5000)
                sqlMyCommand.Parameters.Add("@vc9", SqlDbType.VarChar).Value = Left(VStrL9.Trim, 5000)
                sqlMyCommand.Parameters.Add("@vc10", SqlDbType.VarChar).Value = Left(VStrL10.Trim, 5000)
                ' Size -1 declares nvarchar(max), so these two values are only trimmed, never cut.
                sqlMyCommand.Parameters.Add("@vc11", SqlDbType.NVarChar, -1).Value = VStrSL11.Trim
                sqlMyCommand.Parameters.Add("@vc12", SqlDbType.NVarChar, -1).Value = VStrSL12.Trim
                sqlMyCommand.Parameters.Add("@vm1", SqlDbType.Money).Value = VMoney1
                sqlMyCommand.Parameters.Add("@vm2", SqlDbType.Money).Value = VMoney2
                sqlMyCommand.Parameters.Add("@vm3", SqlDbType.Money).Value = VMoney3
                sqlMyCommand.Parameters.Add("@vm4", SqlDbType.Money).Value = VMoney4
                sqlMyCommand.Parameters.Add("@vm5", SqlDbType.Money).Value = VMoney5

                ' A date not later than 1/1/1800 is written as NULL.
                sqlMyCommand.Parameters.Add("@vd1", SqlDbType.DateTime).Value = If(VDate1 > #1/1/1800#, CObj(VDate1), DBNull.Value)
                sqlMyCommand.Parameters.Add("@vd2", SqlDbType.DateTime).Value = If(VDate2 > #1/1/1800#, CObj(VDate2), DBNull.Value)
                sqlMyCommand.Parameters.Add("@vd3", SqlDbType.DateTime).Value = If(VDate3 > #1/1/1800#, CObj(VDate3), DBNull.Value)
                sqlMyCommand.Parameters.Add("@vd4", SqlDbType.DateTime).Value = If(VDateTime4 > #1/1/1800#, CObj(VDateTime4), DBNull.Value)
                sqlMyCommand.Parameters.Add("@vd5", SqlDbType.DateTime).Value = If(VDateTime5 > #1/1/1800#, CObj(VDateTime5), DBNull.Value)
                sqlMyCommand.Transaction = sqlT
                sqlMyCommand.Connection = MySqlConn
                ' The command waits up to 1800 seconds, much longer than the 1500 used by the
                ' helper calls.
                sqlMyCommand.CommandTimeout = 1800
                sqlMyCommand.CommandType = CommandType.Text
                sqlMyCommand.CommandText = sqlstr
                sqlMyCommand.ExecuteNonQuery()
                sqlMyCommand.Dispose()
            Catch ex As Exception
                blad("Błąd zapisu konfiguracji SQL", ex, Nothing, Nothing)
                WriteConfig = False
            End Try
        End If

        ' An error during commit or rollback is caught below and only turns the result into False.
        Try
            If WriteConfig = True Then
                If transSQL Is Nothing Then
                    sqlT.Commit()
                End If
                ' DefaultData is cleared even under a caller's transaction, which that caller may
                ' still roll back.
                DefaultData = False
            Else
                ' The key restored here undoes an insert whose transaction is rolled back on the
                ' next line or by the caller.
                _RKonfId = RollBackId
                If transSQL Is Nothing Then sqlT.Rollback()
            End If
        Catch
            WriteConfig = False
        End Try


        Return WriteConfig
    End Function

    ''' <summary>
    ''' Reports whether a row exists for this PrgId and KonfId, using the constructor's connection.
    ''' A failed query also gives False.
    ''' </summary>
    Public Function ConfigurationExists(Optional ByVal sqlTrans As Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim dt As New Data.DataTable
        ConfigurationExists = False
        If sql_Select(PMyConnection, True, dt, "SELECT *, konf_bool9 as tmp1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & PrgId.ToString & " and konf_konfId=" & KonfId.ToString, Nothing, sqlTrans, 1500, Nothing) = True Then
            If dt.Rows.Count >= 1 Then ConfigurationExists = True
        End If
    End Function

    ''' <summary>
    ''' Brings an older table up to the current schema. Case 1 adds the five date columns; case 2
    ''' rebuilds the table by renaming it, creating a new one and copying the rows back. Any other
    ''' value leaves retBool False, so the transaction is rolled back and the method returns False.
    ''' </summary>
    Private Function UpgradeTableData(ByVal pMyConn As Data.SqlClient.SqlConnection, ByVal CoUpgradowac As Integer, Optional ByVal sqlTrans As Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim retBool As Boolean
        ' Case 1 fills all ten slots: five column additions, each followed by a LOCK_ESCALATION
        ' setting.
        Dim sqlst(9) As String
        Dim sqlT As Data.SqlClient.SqlTransaction

        ' As in WriteConfig, the method commits or rolls back only a transaction it opened itself.
        If sqlTrans Is Nothing Then
            Try
                sqlT = pMyConn.BeginTransaction
            Catch ex As Exception
                blad("Błąd rozpoczęcia transakcji SQL dla konwersji konfiguracji", ex, Nothing, Nothing)
                Return False
            End Try
        Else
            sqlT = sqlTrans
        End If


        Try

            Select Case CoUpgradowac
                Case 1
                    sqlst(0) = "ALTER TABLE dbo.ralsaza_konfiguracja ADD konf_date1 datetime NULL"
                    sqlst(1) = "ALTER TABLE dbo.ralsaza_konfiguracja SET (LOCK_ESCALATION = TABLE)"
                    sqlst(2) = "ALTER TABLE dbo.ralsaza_konfiguracja ADD konf_date2 datetime NULL"
                    sqlst(3) = "ALTER TABLE dbo.ralsaza_konfiguracja SET (LOCK_ESCALATION = TABLE)"
                    sqlst(4) = "ALTER TABLE dbo.ralsaza_konfiguracja ADD konf_date3 datetime NULL"
                    sqlst(5) = "ALTER TABLE dbo.ralsaza_konfiguracja SET (LOCK_ESCALATION = TABLE)"
                    sqlst(6) = "ALTER TABLE dbo.ralsaza_konfiguracja ADD konf_date4 datetime NULL"
                    sqlst(7) = "ALTER TABLE dbo.ralsaza_konfiguracja SET (LOCK_ESCALATION = TABLE)"
                    sqlst(8) = "ALTER TABLE dbo.ralsaza_konfiguracja ADD konf_date5 datetime NULL"
                    sqlst(9) = "ALTER TABLE dbo.ralsaza_konfiguracja SET (LOCK_ESCALATION = TABLE)"
                    retBool = sql_Exec(pMyConn, True, sqlst, Nothing, sqlT, Nothing, 1500)

                Case 2
                    Dim licznik As Integer = 0
                    ' The row count is taken before the rebuild so that the copy can be checked
                    ' afterwards.
                    retBool = sql_Select_Value(pMyConn, True, licznik, "SELECT COUNT (*) as il FROM dbo.ralsaza_konfiguracja", "il", "", sqlT, 1500, Nothing)
                    ' An empty table is rebuilt too, so that it gains the new columns.
                    If retBool = True Then

                        ' The primary-key constraint is dropped before the rename because
                        ' init_KonfigTable creates the new table with a constraint of the same
                        ' name, and constraint names must be unique within a schema.
                        retBool = sql_Exec(pMyConn, retBool, "ALTER TABLE [dbo].[ralsaza_konfiguracja] DROP CONSTRAINT [PK___gkonf_id] WITH ( ONLINE = OFF ); EXEC sp_rename '[dbo].[ralsaza_konfiguracja]', 'ralsaza_konfiguracja__tmp';", Nothing, sqlT, Nothing, 1500)
                        If retBool = True Then
                            ' After the rename no ralsaza_konfiguracja table exists, so the drop
                            ' inside init_KonfigTable does nothing, and the new table gets every
                            ' current column.
                            retBool = init_KonfigTable(pMyConn, sqlT)
                        End If
                        If retBool = True Then ' mamy nowy stary plik i nową konfigurację
                            ' The old table's column list is used on both sides of the INSERT ...
                            ' SELECT, so only columns present in the old table are copied; new
                            ' columns stay NULL.
                            Dim tmpstr As String = sql_ListaPolDoSQLaDB(pMyConn, "ralsaza_konfiguracja__tmp", pMyConn.Database, "dbo", sqlT, False)
                            If tmpstr.Length > 0 AndAlso tmpstr.Contains("konf_id") Then
                                Dim insert_str As String = "INSERT INTO dbo.ralsaza_konfiguracja (" & tmpstr & ") SELECT " & tmpstr & " FROM dbo.ralsaza_konfiguracja__tmp ; DROP TABLE dbo.ralsaza_konfiguracja__tmp;"
                                retBool = sql_Exec(pMyConn, retBool, insert_str, "", sqlT, Nothing, 1500)
                                If retBool = True Then
                                    Dim new_licznik As Integer = 0
                                    retBool = sql_Select_Value(pMyConn, True, new_licznik, "SELECT COUNT (*) as il FROM dbo.ralsaza_konfiguracja", "il", "", sqlT, 1500, Nothing)
                                    If retBool = True Then
                                        ' A copy with a different row count fails the upgrade, and
                                        ' the rollback below undoes the rename, the drop and the
                                        ' create together, since SQL Server rolls back DDL inside
                                        ' a transaction.
                                        retBool = licznik = new_licznik
                                    End If
                                End If
                            Else
                                retBool = False
                            End If
                        End If

                    End If



            End Select

            ' The Nothing check covers a transaction that was never assigned.
            If retBool = True Then
                If sqlTrans Is Nothing AndAlso Not sqlT Is Nothing Then sqlT.Commit()
            Else
                If sqlTrans Is Nothing AndAlso Not sqlT Is Nothing Then sqlT.Rollback()
            End If
        Catch ex As Exception
            ' A failed rollback after an error is ignored, and the result stays False.
            Try
                If sqlTrans Is Nothing AndAlso Not sqlT Is Nothing Then sqlT.Rollback()
            Catch

            End Try
            retBool = False
        End Try

        Return retBool
    End Function


    ''' <summary>
    ''' Loads the row for IdProgram and IdParam. Before that, it brings the table schema up to date:
    ''' a failed probe for the date columns runs upgrade 1, a failed probe for the nvarchar(max)
    ''' columns runs upgrade 2, and each success is followed by a re-read. Any failed step leaves
    ''' the object uninitialized.
    ''' </summary>
    Public Sub New(ByVal pMyConn As Data.SqlClient.SqlConnection, ByVal IdParam As Integer, ByVal IdProgram As Integer, Optional ByVal sqlTrans As Data.SqlClient.SqlTransaction = Nothing)
        Dim startDt As New DataTable
        Dim vdt As New Data.DataTable

        ' If this query fails, init_KonfigTable creates the table, but only when it is missing.
        If sql_Select(pMyConn, True, startDt, "SELECT *, konf_bool9 as tmp1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & IdProgram.ToString & " AND konf_konfId=" & IdParam.ToString, Nothing, sqlTrans, 1500, Nothing) = True Then 'jest tabelka


            ' This probe fails when konf_date1 or konf_date5 is missing, and any other failure of
            ' the query is handled the same way.
            If sql_Select(pMyConn, True, vdt, "SELECT TOP 1 konf_date1, konf_date5 FROM dbo.ralsaza_konfiguracja", Nothing, sqlTrans, 1500, Nothing) = False Then 'nie ma nowych pól - trzeba skonwertować
                If UpgradeTableData(pMyConn, 1, sqlTrans) = True Then
                    If sql_Select(pMyConn, True, startDt, "SELECT *, konf_bool9 as tmp1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & IdProgram.ToString & " AND konf_konfId=" & IdParam.ToString, Nothing, sqlTrans, 1500, Nothing) = True Then

                    Else
                        Pinitialized = False
                        Return
                    End If
                Else
                    Pinitialized = False
                    Return
                End If
            End If

            ' The probe for konf_strSL11 and konf_strSL12 runs after upgrade 1, so an old table
            ' can pass through both upgrades in one construction.
            If sql_Select(pMyConn, True, vdt, "SELECT TOP 1 konf_strSL11, konf_strSL12 FROM dbo.ralsaza_konfiguracja", Nothing, sqlTrans, 1500, Nothing) = False Then 'nie ma nowych pól - trzeba skonwertować
                If UpgradeTableData(pMyConn, 2, sqlTrans) = True Then
                    If sql_Select(pMyConn, True, startDt, "SELECT *, konf_bool9 as tmp1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & IdProgram.ToString & " AND konf_konfId=" & IdParam.ToString, Nothing, sqlTrans, 1500, Nothing) = True Then

                    Else
                        Pinitialized = False
                        Return
                    End If
                Else
                    Pinitialized = False
                    Return
                End If
            End If


            ' The table exists but has no row for this pair: the properties keep their defaults
            ' and RKonfId -1 makes the first WriteConfig insert.
            If startDt.Rows.Count < 1 Then ' nie pobrało danych - ale struktura jest
                PMyConnection = pMyConn
                Pinitialized = True
                PrgId = IdProgram
                _KonfId = IdParam
                _RKonfId = -1
            Else 'mamy dane
                PrgId = IdProgram
                _KonfId = IdParam
                PMyConnection = pMyConn
                Pinitialized = True
                ' Fields are set before the values are loaded, and the loaded row supplies
                ' RKonfId.
                rewrite_values(startDt)
            End If

        Else
            ' A select that failed on an existing table (a timeout, a lock, a lost connection)
            ' leaves it and its rows in place.
            Dim Tabel As Integer = -1
            ' The table is created only when the count query succeeds and shows that no such table
            ' exists; if the count fails or the table exists, the object is left uninitialized.
            If sql_Select_Value(pMyConn, True, Tabel, "SELECT COUNT(*) AS il FROM sysobjects WHERE id = object_id('[dbo].[ralsaza_konfiguracja]') AND xtype = 'U'", "il", Nothing, sqlTrans, 1500, Nothing) AndAlso Tabel = 0 AndAlso init_KonfigTable(pMyConn, sqlTrans) = True Then
                PMyConnection = pMyConn
                Pinitialized = True
                PrgId = IdProgram
                _KonfId = IdParam
                _RKonfId = -1
            Else
                ' Every field is reset, so WriteConfig returns False at once.
                PMyConnection = Nothing
                Pinitialized = False
                PrgId = -1
                _KonfId = -1
                _RKonfId = -1
            End If


        End If
    End Sub

    ''' <summary>
    ''' Copies the first row into the properties. NULL columns take the same defaults as the
    ''' property declarations, so a reload gives the values that were saved.
    ''' </summary>
    Private Sub rewrite_values(ByVal dt As DataTable)
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                _DefaultData = False
                ' konf_id is read without a NULL check; the schema in init_KonfigTable declares it
                ' NOT NULL.
                _RKonfId = CInt(.Item("konf_id"))
                VInt1 = CInt(If(IsDBNull(.Item("konf_int1")), -65535, .Item("konf_int1")))
                VInt2 = CInt(If(IsDBNull(.Item("konf_int2")), -65535, .Item("konf_int2")))
                VInt3 = CInt(If(IsDBNull(.Item("konf_int3")), -65535, .Item("konf_int3")))
                VInt4 = CInt(If(IsDBNull(.Item("konf_int4")), -65535, .Item("konf_int4")))
                VInt5 = CInt(If(IsDBNull(.Item("konf_int5")), -65535, .Item("konf_int5")))
                VInt6 = CInt(If(IsDBNull(.Item("konf_int6")), -65535, .Item("konf_int6")))
                VInt7 = CInt(If(IsDBNull(.Item("konf_int7")), -65535, .Item("konf_int7")))
                VInt8 = CInt(If(IsDBNull(.Item("konf_int8")), -65535, .Item("konf_int8")))
                VInt9 = CInt(If(IsDBNull(.Item("konf_int9")), -65535, .Item("konf_int9")))
                VInt10 = CInt(If(IsDBNull(.Item("konf_int10")), -65535, .Item("konf_int10")))
                VInt11 = CInt(If(IsDBNull(.Item("konf_int11")), -65535, .Item("konf_int11")))
                VInt12 = CInt(If(IsDBNull(.Item("konf_int12")), -65535, .Item("konf_int12")))
                VInt13 = CInt(If(IsDBNull(.Item("konf_int13")), -65535, .Item("konf_int13")))
                VInt14 = CInt(If(IsDBNull(.Item("konf_int14")), -65535, .Item("konf_int14")))
                VInt15 = CInt(If(IsDBNull(.Item("konf_int15")), -65535, .Item("konf_int15")))
                VInt16 = CInt(If(IsDBNull(.Item("konf_int16")), -65535, .Item("konf_int16")))
                VInt17 = CInt(If(IsDBNull(.Item("konf_int17")), -65535, .Item("konf_int17")))
                VInt18 = CInt(If(IsDBNull(.Item("konf_int18")), -65535, .Item("konf_int18")))
                VInt19 = CInt(If(IsDBNull(.Item("konf_int19")), -65535, .Item("konf_int19")))
                VInt20 = CInt(If(IsDBNull(.Item("konf_int20")), -65535, .Item("konf_int20")))

                VStr1 = CStr(If(IsDBNull(.Item("konf_str1")), "", .Item("konf_str1")))
                VStr2 = CStr(If(IsDBNull(.Item("konf_str2")), "", .Item("konf_str2")))
                VStr3 = CStr(If(IsDBNull(.Item("konf_str3")), "", .Item("konf_str3")))
                VStr4 = CStr(If(IsDBNull(.Item("konf_str4")), "", .Item("konf_str4")))
                VStr5 = CStr(If(IsDBNull(.Item("konf_str5")), "", .Item("konf_str5")))
                VStr6 = CStr(If(IsDBNull(.Item("konf_str6")), "", .Item("konf_str6")))
                VStr7 = CStr(If(IsDBNull(.Item("konf_str7")), "", .Item("konf_str7")))
                VStrL8 = CStr(If(IsDBNull(.Item("konf_strL8")), "", .Item("konf_strL8")))
                VStrL9 = CStr(If(IsDBNull(.Item("konf_strL9")), "", .Item("konf_strL9")))
                VStrL10 = CStr(If(IsDBNull(.Item("konf_strL10")), "", .Item("konf_strL10")))
                VStrSL11 = CStr(If(IsDBNull(.Item("konf_strSL11")), "", .Item("konf_strSL11")))
                VStrSL12 = CStr(If(IsDBNull(.Item("konf_strSL12")), "", .Item("konf_strSL12")))

                VBool1 = CBool(If(IsDBNull(.Item("konf_bool1")), False, .Item("konf_bool1")))
                VBool2 = CBool(If(IsDBNull(.Item("konf_bool2")), False, .Item("konf_bool2")))
                VBool3 = CBool(If(IsDBNull(.Item("konf_bool3")), False, .Item("konf_bool3")))
                VBool4 = CBool(If(IsDBNull(.Item("konf_bool4")), False, .Item("konf_bool4")))
                VBool5 = CBool(If(IsDBNull(.Item("konf_bool5")), False, .Item("konf_bool5")))
                VBool6 = CBool(If(IsDBNull(.Item("konf_bool6")), False, .Item("konf_bool6")))
                VBool7 = CBool(If(IsDBNull(.Item("konf_bool7")), False, .Item("konf_bool7")))
                VBool8 = CBool(If(IsDBNull(.Item("konf_bool8")), False, .Item("konf_bool8")))
                VBool9 = CBool(If(IsDBNull(.Item("konf_bool9")), False, .Item("konf_bool9")))
                VBool10 = CBool(If(IsDBNull(.Item("konf_bool10")), False, .Item("konf_bool10")))

                VMoney1 = CDec(If(IsDBNull(.Item("konf_money1")), -65535, .Item("konf_money1")))
                VMoney2 = CDec(If(IsDBNull(.Item("konf_money2")), -65535, .Item("konf_money2")))
                VMoney3 = CDec(If(IsDBNull(.Item("konf_money3")), -65535, .Item("konf_money3")))
                VMoney4 = CDec(If(IsDBNull(.Item("konf_money4")), -65535, .Item("konf_money4")))
                VMoney5 = CDec(If(IsDBNull(.Item("konf_money5")), -65535, .Item("konf_money5")))

                VDate1 = CDate(If(IsDBNull(.Item("konf_date1")), #1/1/1800#, .Item("konf_date1")))
                VDate2 = CDate(If(IsDBNull(.Item("konf_date2")), #1/1/1800#, .Item("konf_date2")))
                VDate3 = CDate(If(IsDBNull(.Item("konf_date3")), #1/1/1800#, .Item("konf_date3")))
                VDateTime4 = CDate(If(IsDBNull(.Item("konf_date4")), #1/1/1800#, .Item("konf_date4")))
                VDateTime5 = CDate(If(IsDBNull(.Item("konf_date5")), #1/1/1800#, .Item("konf_date5")))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Joins the parameters with the two-character separator Chr(254) &amp; Chr(251), placed only
    ''' between items. For example, {"a","b"} gives "a", the separator, then "b"; an empty array
    ''' gives "".
    ''' </summary>
    Public Shared Function ZakodujParametry(ByVal Parametry() As String) As String

        ZakodujParametry = ""
        Dim a As Integer = 0
        For Each Parametr As String In Parametry
            ZakodujParametry &= If(a > 0, Chr(254) & Chr(251), "") & Parametr
            a += 1
        Next

    End Function

    ''' <summary>
    ''' Splits on the same separator, so it undoes ZakodujParametry unless a parameter itself
    ''' contains that pair. An empty string gives a one-element array holding "".
    ''' </summary>
    Public Shared Function DekodujParametry(ByVal ParamStr As String) As String()

        Dim Wynik() As String = ParamStr.Split(New String() {Chr(254) & Chr(251)}, StringSplitOptions.None)
        Return Wynik

    End Function

    ' Tworzenie tabel bazy konfiguracyjnej
    Private Function init_KonfigTable(ByVal mycon As Data.SqlClient.SqlConnection, Optional ByVal sqlTrans As Data.SqlClient.SqlTransaction = Nothing) As Boolean
        ' The array starts empty and is resized to two statements, or three when the ins_ident row
        ' must be added.
        Dim sqlstr(-1) As String
        Dim dz As New Data.DataTable
        Array.Resize(sqlstr, 2)

        Dim sqlT As Data.SqlClient.SqlTransaction
        ' Transaction ownership follows the same rule as in WriteConfig and UpgradeTableData.
        If sqlTrans Is Nothing Then
            sqlT = mycon.BeginTransaction
        Else
            sqlT = sqlTrans
        End If

        ' The statement drops any existing table first; the constructor calls this only when the
        ' table is missing, and UpgradeTableData only after renaming it away. The columns must
        ' match the V* properties, rewrite_values and the UPDATE in WriteConfig.
        sqlstr(0) = "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_konfiguracja]') and xtype = 'U') drop table [dbo].[ralsaza_konfiguracja]" & vbCrLf & "CREATE TABLE [dbo].[ralsaza_konfiguracja] " & "([konf_id] [int] NOT NULL , [konf_prgId] [int] NOT NULL , [konf_konfId] [int] NOT NULL , [konf_int1] [int] NULL , [konf_int2] [int] NULL , [konf_int3] [int] NULL , " & "[konf_int4] [int] NULL , [konf_int5] [int] NULL , [konf_int6] [int] NULL , [konf_int7] [int] NULL , [konf_int8] [int] NULL , [konf_int9] [int] NULL , [konf_int10] [int] NULL , " & "[konf_int11] [int] NULL , [konf_int12] [int] NULL , [konf_int13] [int] NULL , [konf_int14] [int] NULL , [konf_int15] [int] NULL , [konf_int16] [int] NULL , [konf_int17] [int] NULL , " & "[konf_int18] [int] NULL , [konf_int19] [int] NULL , [konf_int20] [int] NULL , [konf_money1] [money] NULL , [konf_money2] [money] NULL , [konf_money3] [money] NULL , " & "[konf_money4] [money] NULL , [konf_money5] [money] NULL , [konf_bool1] [bit] NULL , [konf_bool2] [bit] NULL , [konf_bool3] [bit] NULL , [konf_bool4] [bit] NULL , " & "[konf_bool5] [bit] NULL , [konf_bool6] [bit] NULL , [konf_bool7] [bit] NULL , [konf_bool8] [bit] NULL , [konf_bool9] [bit] NULL , [konf_bool10] [bit] NULL , " & "[konf_str1] [varchar] (255) COLLATE Polish_CI_AS NULL , [konf_str2] [varchar] (255) COLLATE Polish_CI_AS NULL , [konf_str3] [varchar] (255) COLLATE Polish_CI_AS NULL , [konf_str4] [varchar] (255) COLLATE Polish_CI_AS NULL , " & "[konf_str5] [varchar] (255) COLLATE Polish_CI_AS NULL , [konf_str6] [varchar] (255) COLLATE Polish_CI_AS NULL , [konf_str7] [varchar] (255) COLLATE Polish_CI_AS NULL , " & "[konf_strL8] [varchar] (5000) COLLATE Polish_CI_AS NULL , [konf_strL9] [varchar] (5000) COLLATE Polish_CI_AS NULL , [konf_strL10] [varchar] (5000) COLLATE Polish_CI_AS NULL, " & "[konf_strSL11] [nvarchar] (MAX) COLLATE Polish_CI_AS NULL, [konf_strSL12] [nvarchar] (MAX) COLLATE Polish_CI_AS NULL, " & "[konf_date1] [datetime] NULL , [konf_date2] [datetime] NULL , [konf_date3] [datetime] NULL , [konf_date4] [datetime] NULL , [konf_date5] [datetime] NULL ) ON [PRIMARY]" & vbCrLf

        ' The constraint name must match the one UpgradeTableData drops before a rebuild.
        sqlstr(1) = "ALTER TABLE [dbo].[ralsaza_konfiguracja] ADD" & vbCrLf
        sqlstr(1) &= "CONSTRAINT [PK___gkonf_id] PRIMARY KEY  CLUSTERED ([konf_id])  ON [PRIMARY]" & vbCrLf

        ' The ins_ident row used for new konf_id values is added only when none exists; if this
        ' lookup fails, no row is added.
        If sql_Select(mycon, True, dz, "SELECT * FROM [dbo].[ins_ident] WHERE ido_nazwa='ralsaza_konfiguracja'", "Błąd sprawdzania ID", sqlT, 1500, Nothing) = True Then
            If dz.Rows.Count = 0 Then
                Array.Resize(sqlstr, 3)
                sqlstr(2) = "INSERT INTO [dbo].[ins_ident] (ido_wartosc, ido_nazwa, ido_minIdValue) VALUES (1, 'ralsaza_konfiguracja', 0)"
            End If
        End If

        Dim k As Boolean
        ' All statements run in one call under one transaction, so a failed step leaves no
        ' half-built table once the rollback runs.
        k = sql_Exec(mycon, True, sqlstr, "Błąd tworzenia tabel konfiguracji", sqlT, Nothing, 1500)

        Try
            ' A caller's transaction is left open for the caller to commit or roll back.
            If sqlTrans Is Nothing Then
                If k = True Then
                    sqlT.Commit()
                Else
                    sqlT.Rollback()
                End If
            End If
        Catch
            k = False
        End Try

        Return k
    End Function


End Class
