' The first class shows a progress and log window on a background worker thread and forwards text,
' status, percentage and button changes to it by invoking delegates on that window's thread.
' Callers open it with PgStart, which blocks until the window reports InitOK, and end it with
' PgStop or wait with CzekajNaZamkniecieLoguPrzyciski. The second class records the program's SQL
' Server connection in a session table keyed by @@SPID. It creates that table when needed, prunes
' rows older than three months, and lists who is connected by joining the table with
' master..sysprocesses. Init must succeed before UtworzSesje, ZamknijSesje or KtoPracuje do
' anything, and shared helpers end named processes with taskkill.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Threading
Imports InsERT

''' <summary>
''' Owns one log window at a time; the window lives on the worker thread, and every other thread
''' reaches it through Invoke.
''' </summary>
Public Class LogResult

    ''' <summary>
    ''' DoWork creates the window and runs ShowDialog, so the window's message loop runs on this
    ''' worker's thread rather than on the caller's.
    ''' </summary>
    Private WithEvents LbgwLogResult As BackgroundWorker
    Public ReadOnly Property ProgressWork As Boolean
        Get
            ' The flag is True from PgStart until the window has closed; PgStop and
            ' CzekajNaZamkniecieLoguPrzyciski decide from it whether a window is still open.
            Return LbgwLogResult_work
        End Get
    End Property
    Private LbgwLogResult_work As Boolean = False
    ''' <summary>
    ''' Assigned on the worker thread and read from caller threads; it is Nothing before the window
    ''' is built and again after it closes.
    ''' </summary>
    Private Lffm As LogResult_fm = Nothing
    Private LPGVisible As Boolean = False
    Private LLBVisible As Boolean = False
    Private LForm As Form
    ''' <summary>
    ''' Saved so that PgStop can restore the caller form's TopMost after raising that form above
    ''' other windows.
    ''' </summary>
    Private LFormTopMost As Boolean
    Private LToFront As Boolean = False

    Public ReadOnly Property Przerwij As Boolean
        Get
            ' Reads False once the window is gone, so a loop polling Przerwij stops seeing a stop
            ' request after the window closes.
            Return Not Lffm Is Nothing AndAlso Lffm.Przerwij
        End Get
    End Property
    ''' <summary>
    ''' The flags are stored before RunWorkerAsync because DoWork reads them while building the
    ''' window. RunWorkerAsync gets no argument, so e.Argument in DoWork is Nothing and the resize
    ''' branch there is skipped.
    ''' </summary>
    Public Sub PgStart(ProgressBarVisible As Boolean, TextInfoVisible As Boolean, MeForm As Form, Optional LogToFrontAlways As Boolean = False, Optional StatusInfoVisible As Boolean = False)
        LPGVisible = ProgressBarVisible
        LLBVisible = StatusInfoVisible
        LTextInfoVisible = TextInfoVisible
        If LTextInfoVisible Then LForm = MeForm
        LForm = MeForm
        LFormTopMost = MeForm.TopMost
        LbgwLogResult = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        LbgwLogResult_work = True
        LToFront = LogToFrontAlways
        LbgwLogResult.RunWorkerAsync()
        ' Polls every 100 ms and returns only once the window exists and reports InitOK, so Log
        ' calls made right after PgStart find Lffm set instead of dropping their text.
        While Lffm Is Nothing OrElse Not Lffm.InitOK
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>
    ''' Builds the window on the worker thread with the close button hidden and the stop button
    ''' shown, places it at the top-left corner and gives it no control box.
    ''' </summary>
    Private Sub bw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
           Handles LbgwLogResult.DoWork
        LbgwLogResult_work = True
        Lffm = New LogResult_fm
        Lffm.InitializeComponent()
        Lffm.bt_zamknij.Visible = False
        Lffm.bt_przerwij.Visible = True
        Lffm.ss_pg1.Visible = LPGVisible
        Lffm.ss_pg1.Value = 0
        Lffm.ss_lbStatus.Visible = LLBVisible
        Lffm.ControlBox = False
        Lffm.tx_Opis.Text = ""
        Lffm.StartPosition = FormStartPosition.Manual
        Lffm.Location = New Point(0, 0)
        ' The branch runs only for a boxed Boolean True: a window narrower than 80% of the primary
        ' working area is resized to 80% of its width by 60% of its height, e.g. 1920×1040 gives
        ' 1536×624.
        If Not e.Argument Is Nothing AndAlso e.Argument.GetType().ToString = "System.Boolean" AndAlso CBool(e.Argument) = True Then
            If Lffm.Width < (Screen.PrimaryScreen.WorkingArea.Width * 0.8) Then Lffm.Size = New Size(CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.8), CInt(Screen.PrimaryScreen.WorkingArea.Height * 0.6))
        End If
        ' ShowDialog blocks this thread until the window closes, whether through SetClose_TS or
        ' the user; only then is the window disposed and the work flag cleared.
        Lffm.ShowDialog()
        Lffm.Close()
        Lffm.Dispose()
        Lffm = Nothing
        LbgwLogResult_work = False
        LbgwLogResult.CancelAsync()
    End Sub

    ''' <summary>
    ''' Repeats the cleanup for the case where DoWork ended before reaching its own, for example
    ''' because the window threw an exception.
    ''' </summary>
    Private Sub bw_Complete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles LbgwLogResult.RunWorkerCompleted
        If Not Lffm Is Nothing Then
            Lffm.Close()
            Lffm.Dispose()
            Lffm = Nothing
        End If
        LbgwLogResult_work = False
    End Sub

    ''' <summary>
    ''' Each delegate matches one *_TS method's signature, so Invoke can pass the arguments through
    ''' to it on the window's thread.
    ''' </summary>
    Delegate Sub DelegateSetLog(ByVal opis As String, ByVal ToFront As Boolean)
    Delegate Sub DelegateSetLogRTF(ByVal opis As String, ByVal ToFront As Boolean)
    Delegate Sub DelegateSetInfoStatus(ByVal opis As String)
    Delegate Sub DelegateSetPrzyciski()
    Delegate Sub DelegateClose()
    Delegate Sub DelegateToFront()
    Delegate Sub DelegateSetProcent(ByVal prc As Integer)

    ''' <summary>
    ''' Appends plain text, using the ToFront choice made in PgStart.
    ''' </summary>
    Public Sub aj(ByVal opis As String)
        Dim DS As DelegateSetLog = New DelegateSetLog(AddressOf SetLog_TS)
        WywolajNaFormie(DS, opis, LToFront)
    End Sub

    ''' <summary>
    ''' Runs DS on the form's thread. A form that is gone, or closes meanwhile, ignores the call.
    ''' </summary>
    Private Sub WywolajNaFormie(DS As [Delegate], ParamArray Argumenty() As Object)
        ' A local copy keeps the check and the Invoke on the same window even if the worker thread
        ' sets Lffm to Nothing in between.
        Dim f As LogResult_fm = Lffm
        If f Is Nothing OrElse f.IsDisposed Then Exit Sub
        Try
            f.Invoke(DS, Argumenty)
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException When f.IsDisposed OrElse Not f.IsHandleCreated
        End Try
    End Sub

    Public Sub LogResultRTF(ByVal Opis As String)
        Dim DS As DelegateSetLogRTF = New DelegateSetLogRTF(AddressOf SetLog_TS_RTF)
        WywolajNaFormie(DS, Opis, LToFront)
    End Sub
    Public Sub LogInfoStatus(ByVal opis As String)
        Dim DS As DelegateSetInfoStatus = New DelegateSetInfoStatus(AddressOf SetInfoStatus_TS)
        WywolajNaFormie(DS, opis)
    End Sub

    Public Sub LogPrzyciski()
        Dim DS As DelegateSetPrzyciski = New DelegateSetPrzyciski(AddressOf SetPrzyciski_TS)
        WywolajNaFormie(DS)
    End Sub

    Public Sub LogToFront()
        Dim DS As DelegateToFront = New DelegateToFront(AddressOf SetLog_ToFront)
        WywolajNaFormie(DS)
    End Sub

    Public Sub LogProcent(ByVal prc As Integer)
        ' Only the upper bound is clamped here; SetProcent_TS clamps both ends again, so -5 shows
        ' 0 and 130 shows 100.
        If prc > 100 Then prc = 100
        Dim DS As DelegateSetProcent = New DelegateSetProcent(AddressOf SetProcent_TS)
        WywolajNaFormie(DS, prc)
    End Sub

    ''' <summary>
    ''' Runs on the window's thread: TopMost is dropped and pending messages are pumped before
    ''' Close, which ends the ShowDialog in DoWork.
    ''' </summary>
    Private Sub SetClose_TS()
        Lffm.TopMost = False
        Lffm.Refresh()
        Application.DoEvents()
        Lffm.Close()
    End Sub
    Private Sub SetProcent_TS(ByVal prc As Integer)
        Lffm.ss_pg1.Value = If(prc >= 100, 100, If(prc <= 0, 0, prc))
        Lffm.Refresh()
        ' DoEvents lets the window repaint between the calls a busy caller keeps making.
        Application.DoEvents()
    End Sub
    Private Sub SetLog_ToFront()
        Lffm.BringLogToFront()
    End Sub
    Private Sub SetLog_TS(ByVal opis As String, ByVal ToFront As Boolean)
        Lffm.DodajTekst(opis, ToFront)
    End Sub

    Private Sub SetLog_TS_RTF(ByVal opis As String, ByVal ToFront As Boolean)
        Lffm.DodajTekstRTF(opis, ToFront)
    End Sub

    Private Sub SetInfoStatus_TS(ByVal opis As String)
        Lffm.DodajInfoStatus(opis)
    End Sub
    Private Sub SetPrzyciski_TS()
        Lffm.PokazPrzyciski()
    End Sub
    ''' <summary>
    ''' Invoke is synchronous, so the window has already begun closing before the caller's form is
    ''' raised. TopMost is set only briefly to lift that form, then restored to the value saved in
    ''' PgStart.
    ''' </summary>
    Public Sub PgStop()
        If LbgwLogResult_work = True Then
            Dim b As DelegateClose = New DelegateClose(AddressOf SetClose_TS)
            Lffm.Invoke(b)
            LForm.BringToFront()
            LForm.TopMost = True
            Application.DoEvents()
            LForm.TopMost = LFormTopMost
        End If
    End Sub
    Private LTextInfoVisible As Boolean = False
    ''' <summary>
    ''' Blocks until the window has closed, sleeping 500 ms per pass and pumping the caller's
    ''' messages on every fourth pass, i.e. about every 2 seconds.
    ''' </summary>
    Public Sub CzekajNaZamkniecieLoguPrzyciski()
        Dim i As Integer = 0
        While LbgwLogResult_work
            System.Threading.Thread.Sleep(500)
            i += 1
            If i = 4 Then
                Application.DoEvents()
                i = 0
            End If
        End While
    End Sub

End Class

''' <summary>
''' Tracks this program's SQL connection in a session table and reports the connections to the same
''' database.
''' </summary>
Public Class SesjaProgramu
    ''' <summary>Kinds of session besides IdWiadomosciEnum, written to the same OperacjaId slot.</summary>
    Public Enum KategoriaEnum
        KSeF = 6
    End Enum

    ''' <summary>
    ''' One row of KtoPracuje's result; -1 and "" mean the value was not given.
    ''' </summary>
    Public Class cSesjaKtoPracuje
        Public spid As Integer
        Public ProgramId As Integer
        Public OperacjaId As Integer
        Public UserId As Integer
        Public NazwaKomputera As String
        Public DataSesji As DateTime
        Public DataLogowania As DateTime
        Public NazwaProgramu As String
        Public UzytkownikGT As String
        Public Sub New(Optional _spid As Integer = -1, Optional _ProgramId As Integer = -1, Optional _OperacjaId As Integer = -1,
                       Optional _UserId As Integer = -1, Optional _NazwaKomputera As String = "", Optional _DataSesji As DateTime = Nothing,
                       Optional _DataLogowania As DateTime = Nothing, Optional _NazwaProgramu As String = "", Optional _UzytkownikGT As String = "")
            spid = _spid
            ProgramId = _ProgramId
            OperacjaId = _OperacjaId
            UserId = _UserId
            NazwaKomputera = _NazwaKomputera
            DataSesji = _DataSesji
            DataLogowania = _DataLogowania
            NazwaProgramu = _NazwaProgramu
            UzytkownikGT = _UzytkownikGT
        End Sub
    End Class
    Private LMyConn As SqlConnection = Nothing
    Private LPrgId As Integer = -1
    Private LOperacjaId As Integer = -1
    Private LUserId As Integer = -1
    Private LspId As Integer = -1
    Private LDBName As String = ""
    ''' <summary>
    ''' Set only by Init, after the session table has been confirmed or created.
    ''' </summary>
    Public ReadOnly Property SesjaInited As Boolean

    ''' <summary>
    ''' Init does nothing when ProgramId is 0 or below or the connection is Nothing, so such an
    ''' object stays uninitialised until Init is called again with valid values.
    ''' </summary>
    Public Sub New(Optional SqlConn As SqlConnection = Nothing, Optional ProgramId As Integer = -1, Optional UserId As Integer = -1, Optional OperacjaId As Integer = -1)
        Init(SqlConn, ProgramId, UserId, OperacjaId)
    End Sub

    Public Sub Init(SqlConn As SqlConnection, ProgramId As Integer, Optional UserId As Integer = -1, Optional OperacjaId As Integer = -1)
        Dim DT As New DataTable
        Dim PoprawnaKonstrukcja As Boolean = True
        If ProgramId > 0 AndAlso Not SqlConn Is Nothing Then
            'sprawdzenie czy jest tabela
            Const sqlExec As String = "if exists (select * from sysobjects where id = object_id('ralsaza_pdSesja') and xtype = 'U') BEGIN DELETE FROM dbo.ralsaza_pdSesja WHERE gs_dataSesji<DATEADD (month,-3,GETDATE ()); SELECT TOP 1 CAST (1 as BIT) as WYNIK; END ELSE SELECT CAST (0 as BIT) as WYNIK"
            ' When the table exists, the batch deletes rows whose gs_dataSesji is older than three
            ' months and returns WYNIK = 1; otherwise it returns 0. A failed query, a wrong row
            ' count or 0 all lead to the CREATE TABLE attempt.
            If Not (sql_Select(SqlConn, True, DT, sqlExec, Nothing, Nothing, 1500, Nothing) AndAlso DT.Rows.Count = 1 AndAlso CBool(DT.Rows(0)("WYNIK"))) Then
                PoprawnaKonstrukcja = False
            End If
            If Not PoprawnaKonstrukcja Then
                PoprawnaKonstrukcja = StworzTabeleSesja(SqlConn)
            End If
            ' If creation also fails, no field changes and SesjaInited keeps its previous value.
            If Not PoprawnaKonstrukcja Then Exit Sub
            LPrgId = ProgramId
            LMyConn = SqlConn
            _SesjaInited = True
            LOperacjaId = OperacjaId
            LUserId = UserId
            ' The database name is kept for the three-part table names and the DB_ID filter in
            ' KtoPracuje.
            LDBName = SqlConn.Database
        End If
    End Sub
    Private Function StworzTabeleSesja(ByVal SqlConn As SqlConnection) As Boolean
        Dim SqlExec As String
        ' The table has no key; UtworzSesje keeps one row per spid itself by updating before it
        ' inserts.
        SqlExec = "CREATE TABLE ralsaza_pdSesja ([gs_spid] [int] NOT NULL, [gs_prgId] [int] NOT NULL , [gs_oprId] [int] NOT NULL DEFAULT ((-1)), [gs_hid] [varchar] (50) COLLATE Polish_CI_AS NOT NULL DEFAULT (''), " & Environment.NewLine
        SqlExec = SqlExec & "  [gs_dataSesji] [datetime] NOT NULL DEFAULT (getdate()) , [gs_dataLogin] [datetime] NOT NULL DEFAULT (getdate()) , [gs_uid] [int] NOT NULL DEFAULT ((-1)) ) ON [PRIMARY] " & Environment.NewLine
        Dim SqlOK As Boolean = sql_Exec(SqlConn, True, SqlExec, Nothing, Nothing, Nothing, 1500)
        Return SqlOK
    End Function
    Public Function UtworzSesje(Optional OperacjaId As Integer = -1, Optional UserId As Integer = -1) As Boolean
        Dim SqlOK As Boolean = False
        If SesjaInited Then
            If UserId < 0 Then UserId = LUserId
            If OperacjaId < 0 Then OperacjaId = LOperacjaId
            Dim SqlExec As String
            Dim DT As New DataTable
            ' SqlParams(3) declares four elements, indexes 0 to 3, one for each parameter below.
            Dim SqlParams(3) As SqlParameter

            SqlParams(0) = New SqlParameter("@USR", UserId) With {.SqlDbType = SqlDbType.Int}
            SqlParams(1) = New SqlParameter("@OPR", OperacjaId) With {.SqlDbType = SqlDbType.Int}
            SqlParams(2) = New SqlParameter("@PRG", LPrgId) With {.SqlDbType = SqlDbType.Int}
            SqlParams(3) = New SqlParameter("@HS", My.Computer.Name) With {.SqlDbType = SqlDbType.VarChar}

            SqlExec = "if exists (SELECT gs_spid FROM [dbo].[ralsaza_pdSesja] WHERE gs_spid=@@SPID) " &
                "UPDATE [dbo].[ralsaza_pdSesja] SET gs_prgId=@PRG,gs_oprId=@OPR,gs_hid=@HS,gs_dataSesji=GETDATE (),gs_dataLogin=(SELECT login_time FROM master..sysprocesses WHERE spid=@@SPID),gs_uid=@USR " &
                "WHERE gs_spid=@@SPID " &
            "ELSE INSERT INTO [dbo].[ralsaza_pdSesja] (gs_spid,gs_prgId,gs_oprId,gs_hid,gs_dataSesji,gs_dataLogin,gs_uid) " &
            "VALUES (@@SPID,@PRG,@OPR,@HS,GETDATE (),(SELECT login_time FROM master..sysprocesses WHERE spid=@@SPID),@USR) ;" & NewLine(1) &
                "SELECT @@SPID as spid, login_time FROM master..sysprocesses WHERE spid=@@SPID"

            If sql_Select(LMyConn, True, DT, SqlExec, Nothing, Nothing, 300, SqlParams) AndAlso DT.Rows.Count = 1 AndAlso Not IsDBNull(DT.Rows(0)("spid")) AndAlso Not IsDBNull(DT.Rows(0)("login_time")) Then
                LspId = CInt(DT.Rows(0)("spid"))
                SqlOK = True
            End If
        End If
        Return SqlOK
    End Function

    Public Function ZamknijSesje() As Boolean
        Dim SqlOK As Boolean = False
        If SesjaInited Then
            ' Deletes by the spid saved in UtworzSesje; before that succeeds LspId is -1, which
            ' matches no row written from @@SPID.
            SqlOK = sql_Exec(LMyConn, True, "DELETE FROM [dbo].[ralsaza_pdSesja] WHERE gs_spid=" + LspId.ToString, "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500)
        End If
        Return SqlOK
    End Function

    ''' <summary>
    ''' Starts from every process in sysprocesses attached to this database and joins a session row
    ''' only when its spid matches and the process's login_time is less than 10 seconds after the
    ''' stored gs_dataLogin. A row left by an earlier connection on spid 55 that logged in an hour
    ''' before the current spid 55 is therefore not joined; unmatched processes get -1 ids and the
    ''' process's own hostname.
    ''' </summary>
    Public Function KtoPracuje(Optional OperacjaId As Integer = -1, Optional UserId As Integer = -1, Optional CzyPokazacUzytkownikaInsertGT As Boolean = False, Optional CzyListaPodlaczonychDoBazy As Boolean = False) As List(Of cSesjaKtoPracuje)
        Dim LC As List(Of cSesjaKtoPracuje) = Nothing
        If SesjaInited Then
            Dim SqlExec As String
            Dim DT As New DataTable
            Dim SqlParams(2) As SqlParameter
            If UserId < 0 Then UserId = LUserId
            If OperacjaId < 0 Then OperacjaId = LOperacjaId

            SqlParams(0) = New SqlParameter("@USR", UserId) With {.SqlDbType = SqlDbType.Int}
            SqlParams(1) = New SqlParameter("@OPR", OperacjaId) With {.SqlDbType = SqlDbType.Int}
            SqlParams(2) = New SqlParameter("@PRG", LPrgId) With {.SqlDbType = SqlDbType.Int}
            'pd_Uzytkownik.uz_imie/uz_nazwisko
            SqlExec = "SELECT ISNULL (gs_prgId,-1) as gs_prgId, ISNULL (gs_oprId,-1) as gs_oprId, ISNULL (gs_uid,-1) as gs_uid, ISNULL (gs_dataSesji,login_time) as gs_dataSesji, login_time, spid, ISNULL (gs_hid,RTRIM (hostname)) as hostname, RTRIM (program_name) as program_name, RTRIM (hostprocess) as hostprocess, " &
                If(CzyPokazacUzytkownikaInsertGT, "LTRIM (ISNULL (U.uz_imie,'') + ' ' + ISNULL (U.uz_nazwisko,'')) as GTUzytkownik ", "CAST ('' as varchar) as GTUzytkownik ") &
                "FROM master..sysprocesses LEFT JOIN [" + LDBName.Replace("]", "]]") + "].[dbo].ralsaza_pdSesja S ON spid = S.gs_spid And DATEDIFF(second, gs_dataLogin, login_time)<10 " &
                    If(CzyPokazacUzytkownikaInsertGT, "LEFT JOIN [" + LDBName.Replace("]", "]]") + "].[dbo].pd_Uzytkownik U ON U.uz_id=S.gs_uid ", "") + "WHERE dbid=DB_ID(" + str2sqlQuot(LDBName, True) + ")"
            ' Unless every connection is wanted, rows are limited to this program, and to the user
            ' or operation only when that id is positive. Because of the fallbacks above, passing
            ' -1 still filters on the Init UserId when that is positive; processes with no session
            ' row fail the gs_prgId test and are left out.
            If Not CzyListaPodlaczonychDoBazy Then SqlExec = SqlExec + " AND gs_prgId=@PRG" + If(UserId > 0, " AND gs_uid=@USR", "") + If(OperacjaId > 0, " AND gs_oprId=@OPR", "")
            ' A failed query returns Nothing, while an empty list means the query ran and nothing
            ' matched.
            If sql_Select(LMyConn, True, DT, SqlExec, Nothing, Nothing, 600, SqlParams) Then
                LC = New List(Of cSesjaKtoPracuje)
                For Each DR As DataRow In DT.Rows
                    LC.Add(New cSesjaKtoPracuje(CInt(DR("spid")), CInt(DR("gs_prgId")), CInt(DR("gs_oprId")), CInt(DR("gs_uid")), CStr(DR("hostname")), CDate(DR("gs_dataSesji")), CDate(DR("login_time")), CStr(DR("program_name")), CStr(DR("GTUzytkownik"))))
                Next
            Else
                'blad wykonania skryptu sql
            End If
        End If
        Return LC
    End Function

    ''' <summary>
    ''' Formats one line per session from KtoPracuje; it returns Nothing when the session is not
    ''' initialised or the query failed.
    ''' </summary>
    Public Function KtoPracujeStr(Optional OperacjaId As Integer = -1, Optional UserId As Integer = -1, Optional CzyPokazacUzytkownikaInsertGT As Boolean = False, Optional CzyListaPodlaczonychDoBazy As Boolean = False, Optional CzyNazwaProgramuWSQL As Boolean = False) As List(Of String)
        Dim LC As List(Of String) = Nothing
        If SesjaInited Then
            Dim LSesje As List(Of cSesjaKtoPracuje) = KtoPracuje(OperacjaId, UserId, CzyPokazacUzytkownikaInsertGT, CzyListaPodlaczonychDoBazy)
            If Not LSesje Is Nothing Then
                LC = New List(Of String)
                For Each LSesja As cSesjaKtoPracuje In LSesje
                    LC.Add(If(CzyPokazacUzytkownikaInsertGT, LSesja.UzytkownikGT + " ", "") + "Komputer: " + LSesja.NazwaKomputera + " Data startu: " + dt2str(LSesja.DataSesji, Daty2StrEnum.DT2StrPolskaCzas) + If(CzyNazwaProgramuWSQL, " Program: " + LSesja.NazwaProgramu, ""))
                Next
            End If
        End If
        Return LC
    End Function
    ''' <summary>
    ''' Counts processes with the given name; if any exist, it starts taskkill with /f /T, which
    ''' forces them and their child processes to end, and waits 2 seconds without checking the
    ''' result. True means taskkill was started, not that the processes ended. ZamknijProgramGT runs
    ''' afterwards for every value that is not negative, and the default 0 picks the first case
    ''' there.
    ''' </summary>
    Public Shared Function ZabijSugestie(Optional ZamknijProgram As ProduktEnum = 0) As Boolean
        Dim IloscInstancji As Integer = 0
        Dim SugestieZabite = False
        For Each pc As Process In Process.GetProcesses()
            ' Process names are compared in upper case, so the match ignores case. A process that
            ' ended while the list was read is not the one looked for.
            Try
                If String.Compare(pc.ProcessName.Trim.ToUpper, "SUGESTIE") = 0 Then IloscInstancji += 1
            Catch ex As InvalidOperationException
            End Try
        Next
        If IloscInstancji > 0 Then
            SugestieZabite = True
            Dim procStartInfo As New ProcessStartInfo With {
            .Arguments = "/im sugestie.exe /f /T",
            .FileName = "taskkill",
            .WindowStyle = ProcessWindowStyle.Hidden
            }

            Dim proc As New Process With {
            .StartInfo = procStartInfo
            }
            proc.Start()
            System.Threading.Thread.Sleep(2000)
        End If
        If ZamknijProgram >= 0 Then ZamknijProgramGT(ZamknijProgram)
        Return SugestieZabite
    End Function

    ''' <summary>
    ''' Maps the enum to a process name, exiting for any value without a case, then uses the same
    ''' count-and-taskkill steps as ZabijSugestie but waits 3 seconds.
    ''' </summary>
    Public Shared Sub ZamknijProgramGT(ZamknijProgram As InsERT.ProduktEnum)
        Dim IloscInstancji As Integer = 0
        Dim NazwaProgramu As String
        Select Case ZamknijProgram
            Case CType(0, InsERT.ProduktEnum) : NazwaProgramu = "Navireo"
            Case InsERT.ProduktEnum.gtaProduktSubiekt : NazwaProgramu = "Subiekt"
            Case InsERT.ProduktEnum.gtaProduktRewizor : NazwaProgramu = "Rewizor"
            Case InsERT.ProduktEnum.gtaProduktRachmistrz : NazwaProgramu = "Rachmistrz"
            Case InsERT.ProduktEnum.gtaProduktGratyfikant : NazwaProgramu = "Gratyfikant"
            Case InsERT.ProduktEnum.gtaProduktGestor : NazwaProgramu = "Gestor"
            Case Else
                Exit Sub
        End Select
        For Each pc As Process In Process.GetProcesses()
            Try
                If String.Compare(pc.ProcessName.Trim.ToUpper, NazwaProgramu.ToUpper) = 0 Then IloscInstancji += 1
            Catch ex As InvalidOperationException ' the process ended while the list was read
            End Try
        Next

        If IloscInstancji > 0 Then
            Dim procStartInfo As New ProcessStartInfo With {
            .Arguments = "/im " + NazwaProgramu + ".exe /f /T",
            .FileName = "taskkill",
            .WindowStyle = ProcessWindowStyle.Hidden
            }

            Dim proc As New Process With {
            .StartInfo = procStartInfo
            }
            proc.Start()
            System.Threading.Thread.Sleep(3000)
        End If
    End Sub
End Class
