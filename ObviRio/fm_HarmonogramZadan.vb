Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Microsoft.Win32.TaskScheduler

''' <summary>
''' Scheduled unattended runs of the program in the Windows Task Scheduler. Opened by the /TSK
''' restart of the menu "Ustawianie harmonogramu automatycznej wysyłki" (Form1.17). Each task runs
''' this executable with the switches that Form1_Start reads, weekly at one time on the chosen
''' days. An unattended run takes its database from the settings saved by fm_konfiguracja_bazy,
''' so the connection decoded from /TSK is used here only to list the templates for /WR.
''' </summary>
Public Class fm_HarmonogramZadan

    ''' <summary>Folder of the program's tasks in the Task Scheduler library.</summary>
    Public Const FolderZadan As String = "ObviRio"

    ''' <summary>Connection decoded from the /TSK text.</summary>
    Public Baza As Wspolne_RALSAZA.StructBazaSQL_NonCOM

    ' One row per task of the folder; DniFlagi keeps the DaysOfTheWeek value of the trigger.
    Private DTZadania As New DataTable
    ' Week days in the order of the check boxes, Monday first.
    Private ReadOnly DniTygodnia As DaysOfTheWeek() = {DaysOfTheWeek.Monday, DaysOfTheWeek.Tuesday, DaysOfTheWeek.Wednesday,
                                                       DaysOfTheWeek.Thursday, DaysOfTheWeek.Friday, DaysOfTheWeek.Saturday, DaysOfTheWeek.Sunday}

    ''' <summary>
    ''' Decodes the /TSK text built in Form1.17: the hex of "TRP" þ server þ login þ
    ''' PassCode(password) þ 1|0 (Windows authentication) þ database, þ being Chr(254). Any other
    ''' text is reported and gives False, and then the window is not shown.
    ''' </summary>
    Public Function UstawDBSQL(KodTSK As String) As Boolean
        Dim Pola As String() = Nothing
        Try
            If Not String.IsNullOrEmpty(KodTSK) Then Pola = Hex2Str(KodTSK).Split(Chr(254))
        Catch ex As Exception
            Pola = Nothing
        End Try
        If Pola Is Nothing OrElse Pola.Length < 6 OrElse Pola(0) <> "TRP" Then
            blad("Błędny parametr /TSK harmonogramu zadań.", Nothing, Nothing, Nothing)
            Return False
        End If
        Baza.SqlSrv = Pola(1)
        Baza.SqlLogin = Pola(2)
        Baza.SqlHaslo = PassDeCode(Pola(3))
        Baza.WinAuth = (Pola(4) = "1")
        Baza.SqlBaza = Pola(5)
        lb_Baza.Text = "Baza: " & Baza.SqlBaza & "   Serwer: " & Baza.SqlSrv &
                       "   (uruchomienia automatyczne używają bazy zapisanej w konfiguracji programu)"
        Return True
    End Function

    ''' <summary>
    ''' Command-line switches of a task, in the form that Form1_Start reads. NLTryb is "/D", "/P"
    ''' or "" (all receivables) and is written only with /NL. The template name goes in quotes.
    ''' </summary>
    Public Shared Function ArgumentyZadania(FS As Boolean, KSeF As Boolean, NL As Boolean, NLTryb As String, NLDni As Integer,
                                            WZ As Boolean, ML As Boolean, Wzorzec As String) As String
        Dim Arg As New List(Of String)
        If FS Then Arg.Add("/FS")
        If KSeF Then Arg.Add("/KSEF")
        If NL Then
            Arg.Add("/NL")
            If Not String.IsNullOrEmpty(NLTryb) Then Arg.Add(NLTryb & " " & NLDni.ToString)
        End If
        If WZ Then Arg.Add("/WZ")
        If ML Then Arg.Add("/ML")
        ' Form1_Start strips quotes from the value, so a name cannot hold them.
        If Not String.IsNullOrEmpty(Wzorzec) AndAlso Wzorzec.Replace("""", "").Trim <> "" Then Arg.Add("/WR """ & Wzorzec.Replace("""", "").Trim & """")
        Return String.Join(" ", Arg)
    End Function

    ''' <summary>Reloads the grid from the folder. Returns "" or the error text.</summary>
    Public Function WczytajZadania() As String
        DTZadania.Rows.Clear()
        Try
            Dim Folder As TaskFolder = Usluga().GetFolder("\" & FolderZadan)
            If Folder IsNot Nothing Then
                For Each Zad As Microsoft.Win32.TaskScheduler.Task In Folder.Tasks
                    Dim Dni As DaysOfTheWeek = 0
                    Dim Godzina As String = ""
                    Dim Parametry As String = ""
                    For Each Wyzw As Trigger In Zad.Definition.Triggers
                        If TypeOf Wyzw Is WeeklyTrigger Then
                            Dni = CType(Wyzw, WeeklyTrigger).DaysOfWeek
                            Godzina = Wyzw.StartBoundary.ToString("HH:mm")
                            Exit For
                        End If
                    Next
                    For Each Akcja As Microsoft.Win32.TaskScheduler.Action In Zad.Definition.Actions
                        If TypeOf Akcja Is ExecAction Then Parametry = CType(Akcja, ExecAction).Arguments : Exit For
                    Next
                    DTZadania.Rows.Add(Zad.Name, OpisDni(Dni), Godzina, Parametry, Zad.Enabled,
                                       If(Zad.NextRunTime > Date.MinValue, Zad.NextRunTime.ToString("yyyy-MM-dd HH:mm"), ""), CInt(Dni))
                Next
            End If
            Return ""
        Catch ex As Exception
            Return "Błąd odczytu zadań z Harmonogramu zadań Windows (usługa niedostępna?): " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Registers the task (or replaces the one named StaraNazwa) in the program's folder, weekly
    ''' on Dni at Godzina, running this executable with Argumenty. Returns "" or the error text.
    ''' </summary>
    Public Function ZapiszZadanie(Nazwa As String, StaraNazwa As String, Dni As DaysOfTheWeek, Godzina As Date, Argumenty As String) As String
        Try
            Dim Ts As TaskService = Usluga()
            Dim Folder As TaskFolder = Ts.RootFolder.CreateFolder(FolderZadan, CStr(Nothing), False)
            Dim Td As TaskDefinition = Ts.NewTask()
            Td.RegistrationInfo.Description = "Automatyczna wysyłka " & Form1.Reg_Proj & ": " & Argumenty
            Dim Wyzw As New WeeklyTrigger(Dni, 1)
            Wyzw.StartBoundary = Date.Today.Add(Godzina.TimeOfDay)
            Td.Triggers.Add(Wyzw)
            Td.Actions.Add(New ExecAction(Application.ExecutablePath, Argumenty, IO.Path.GetDirectoryName(Application.ExecutablePath)))
            Folder.RegisterTaskDefinition(Nazwa, Td)
            If Not String.IsNullOrEmpty(StaraNazwa) AndAlso StaraNazwa <> Nazwa Then Folder.DeleteTask(StaraNazwa, False)
            Return ""
        Catch ex As Exception
            Return "Błąd zapisu zadania " & Nazwa & " w Harmonogramie zadań Windows: " & ex.Message
        End Try
    End Function

    ''' <summary>Deletes the task from the program's folder. Returns "" or the error text.</summary>
    Public Function UsunZadanie(Nazwa As String) As String
        Try
            Dim Folder As TaskFolder = Usluga().GetFolder("\" & FolderZadan)
            If Folder IsNot Nothing Then Folder.DeleteTask(Nazwa, False)
            Return ""
        Catch ex As Exception
            Return "Błąd usuwania zadania " & Nazwa & " z Harmonogramu zadań Windows: " & ex.Message
        End Try
    End Function

    ' Off Windows the package's TaskService type fails to initialise, and the half-made instance
    ' fails again when it is finalised at exit and ends the process, so it is not touched there.
    Private Shared Function Usluga() As TaskService
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Throw New PlatformNotSupportedException("brak usługi Harmonogram zadań Windows w tym systemie.")
        Return TaskService.Instance
    End Function

    Private Function OpisDni(Dni As DaysOfTheWeek) As String
        Dim Opis As New List(Of String)
        For i As Integer = 0 To DniTygodnia.Length - 1
            If (Dni And DniTygodnia(i)) <> 0 Then Opis.Add(CheckBoxyDni()(i).Text)
        Next
        Return String.Join(", ", Opis)
    End Function

    Private Function CheckBoxyDni() As CheckBox()
        Return {ch_Pn, ch_Wt, ch_Sr, ch_Cz, ch_Pt, ch_So, ch_Nd}
    End Function

    Private Function WybraneArgumenty() As String
        Return ArgumentyZadania(ch_FS.Checked, ch_KSeF.Checked, ch_NL.Checked, If(rb_NLD.Checked, "/D", If(rb_NLP.Checked, "/P", "")),
                                CInt(nud_Dni.Value), ch_WZ.Checked, ch_ML.Checked, cmb_Wzorzec.Text)
    End Function

    ''' <summary>Sets the inputs from the switches of a task, the reverse of ArgumentyZadania.</summary>
    Private Sub UstawPrzelaczniki(Argumenty As String)
        Dim Slowa As String() = (From m As Match In Regex.Matches(If(Argumenty, ""), """[^""]*""|\S+") Select m.Value.Replace("""", "")).ToArray
        ch_FS.Checked = False : ch_KSeF.Checked = False : ch_NL.Checked = False : ch_WZ.Checked = False : ch_ML.Checked = False
        rb_NLWszystkie.Checked = True : nud_Dni.Value = 0 : cmb_Wzorzec.Text = ""
        For i As Integer = 0 To Slowa.Length - 1
            Dim Wartosc As String = If(i < Slowa.Length - 1, Slowa(i + 1), "")
            Select Case Slowa(i).ToUpper
                Case "/FS" : ch_FS.Checked = True
                Case "/KSEF" : ch_KSeF.Checked = True
                Case "/NL" : ch_NL.Checked = True
                Case "/WZ" : ch_WZ.Checked = True
                Case "/ML" : ch_ML.Checked = True
                Case "/WR" : cmb_Wzorzec.Text = Wartosc : i += 1
                Case "/D", "/P"
                    Dim Dni As Integer
                    If Integer.TryParse(Wartosc, Dni) AndAlso Dni >= nud_Dni.Minimum AndAlso Dni <= nud_Dni.Maximum Then
                        nud_Dni.Value = Dni
                        If Slowa(i).ToUpper = "/D" Then rb_NLD.Checked = True Else rb_NLP.Checked = True
                    End If
                    i += 1
            End Select
        Next
    End Sub

    ''' <summary>Template names for /WR (Form1.IdWzorcaTyp looks them up by htm_nazwa).</summary>
    Private Sub WczytajWzorce()
        Dim DT As New DataTable
        Dim Bld As New SqlConnectionStringBuilder With {.DataSource = Baza.SqlSrv, .InitialCatalog = Baza.SqlBaza, .ConnectTimeout = 5}
        If Baza.WinAuth Then
            Bld.IntegratedSecurity = True
        Else
            Bld.UserID = Baza.SqlLogin : Bld.Password = Baza.SqlHaslo
        End If
        Try
            Using Conn As New SqlConnection(Bld.ConnectionString)
                Conn.Open()
                If sql_Select(Conn, True, DT, "SELECT DISTINCT htm_nazwa FROM dbo.ralsaza_EmailHTMLNal WHERE htm_TypW IN (1, 2, 3) ORDER BY htm_nazwa", Nothing, Nothing, 30, Nothing) Then
                    For Each Wiersz As DataRow In DT.Rows
                        If Not IsDBNull(Wiersz("htm_nazwa")) Then cmb_Wzorzec.Items.Add(CStr(Wiersz("htm_nazwa")))
                    Next
                End If
            End Using
        Catch ex As Exception
            blad("~Błąd odczytu wzorców wysyłki z bazy " & Baza.SqlBaza & ". Nazwę wzorca można wpisać.", ex, Nothing, Nothing)
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()
        DTZadania.Columns.Add("Nazwa", GetType(String))
        DTZadania.Columns.Add("Dni", GetType(String))
        DTZadania.Columns.Add("Godzina", GetType(String))
        DTZadania.Columns.Add("Parametry", GetType(String))
        DTZadania.Columns.Add("Aktywne", GetType(Boolean))
        DTZadania.Columns.Add("Następne uruchomienie", GetType(String))
        DTZadania.Columns.Add("DniFlagi", GetType(Integer))
    End Sub

    Private Sub fm_HarmonogramZadan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgv_Zadania.DataSource = DTZadania
        dgv_Zadania.Columns("DniFlagi").Visible = False

        dtp_Godzina.Value = Date.Today.AddHours(6)
        For i As Integer = 0 To 4
            CheckBoxyDni()(i).Checked = True
        Next
        tx_Nazwa.Text = "Wysyłka automatyczna"
        Zmiana_Przelacznikow(Nothing, Nothing)
    End Sub

    ' The lists are read once the window is painted, so that a slow or missing server or Task
    ' Scheduler is reported over it.
    Private Sub fm_HarmonogramZadan_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Application.DoEvents()
        If Not String.IsNullOrEmpty(Baza.SqlSrv) Then WczytajWzorce()
        bt_Odswiez_Click(Nothing, Nothing)
    End Sub

    Private Sub Zmiana_Przelacznikow(sender As Object, e As EventArgs) Handles ch_FS.CheckedChanged, ch_KSeF.CheckedChanged, ch_NL.CheckedChanged,
            ch_WZ.CheckedChanged, ch_ML.CheckedChanged, rb_NLD.CheckedChanged, rb_NLP.CheckedChanged, nud_Dni.ValueChanged, cmb_Wzorzec.TextChanged
        rb_NLWszystkie.Enabled = ch_NL.Checked : rb_NLD.Enabled = ch_NL.Checked : rb_NLP.Enabled = ch_NL.Checked
        nud_Dni.Enabled = ch_NL.Checked AndAlso Not rb_NLWszystkie.Checked
        tx_Parametry.Text = WybraneArgumenty()
    End Sub

    Private Sub dgv_Zadania_SelectionChanged(sender As Object, e As EventArgs) Handles dgv_Zadania.SelectionChanged
        If dgv_Zadania.SelectedRows.Count = 0 Then Exit Sub
        Dim Wiersz As DataGridViewRow = dgv_Zadania.SelectedRows(0)
        tx_Nazwa.Text = CStr(Wiersz.Cells("Nazwa").Value)
        For i As Integer = 0 To DniTygodnia.Length - 1
            CheckBoxyDni()(i).Checked = (CInt(Wiersz.Cells("DniFlagi").Value) And DniTygodnia(i)) <> 0
        Next
        Dim Godz As Date
        If Date.TryParse(CStr(Wiersz.Cells("Godzina").Value), Godz) Then dtp_Godzina.Value = Date.Today.Add(Godz.TimeOfDay)
        UstawPrzelaczniki(CStr(Wiersz.Cells("Parametry").Value))
    End Sub

    ''' <summary>Checks the inputs and saves the task under the name typed, replacing StaraNazwa.</summary>
    Private Sub Zapisz(StaraNazwa As String)
        Dim Dni As DaysOfTheWeek = 0
        For i As Integer = 0 To DniTygodnia.Length - 1
            If CheckBoxyDni()(i).Checked Then Dni = Dni Or DniTygodnia(i)
        Next
        If tx_Nazwa.Text.Trim = "" Then
            TipShowUni(tx_Nazwa, ToolTip1, "Wpisz nazwę zadania", True, 1.5D) : Exit Sub
        End If
        If Dni = 0 Then
            TipShowUni(ch_Pn, ToolTip1, "Zaznacz dni tygodnia", True, 1.5D) : Exit Sub
        End If
        If Not (ch_FS.Checked Or ch_KSeF.Checked Or ch_NL.Checked Or ch_WZ.Checked Or ch_ML.Checked) Then
            TipShowUni(ch_FS, ToolTip1, "Zaznacz rodzaj wysyłki", True, 1.5D) : Exit Sub
        End If
        For Each Wiersz As DataRow In DTZadania.Rows
            If StaraNazwa <> tx_Nazwa.Text.Trim AndAlso CStr(Wiersz("Nazwa")) = tx_Nazwa.Text.Trim Then
                TipShowUni(tx_Nazwa, ToolTip1, "Zadanie o tej nazwie już istnieje", True, 1.5D) : Exit Sub
            End If
        Next
        Dim Komunikat As String = ZapiszZadanie(tx_Nazwa.Text.Trim, StaraNazwa, Dni, dtp_Godzina.Value, WybraneArgumenty())
        If Komunikat <> "" Then blad(Komunikat, Nothing, Nothing, Nothing) Else bt_Odswiez_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_Dodaj_Click(sender As Object, e As EventArgs) Handles bt_Dodaj.Click
        Zapisz("")
    End Sub

    Private Sub bt_Zmien_Click(sender As Object, e As EventArgs) Handles bt_Zmien.Click
        If dgv_Zadania.SelectedRows.Count = 0 Then
            TipShowUni(dgv_Zadania, ToolTip1, "Zaznacz zadanie do zmiany", True, 1.5D) : Exit Sub
        End If
        Zapisz(CStr(dgv_Zadania.SelectedRows(0).Cells("Nazwa").Value))
    End Sub

    Private Sub bt_Usun_Click(sender As Object, e As EventArgs) Handles bt_Usun.Click
        If dgv_Zadania.SelectedRows.Count = 0 Then
            TipShowUni(dgv_Zadania, ToolTip1, "Zaznacz zadanie do usunięcia", True, 1.5D) : Exit Sub
        End If
        Dim Nazwa As String = CStr(dgv_Zadania.SelectedRows(0).Cells("Nazwa").Value)
        If MsgBox("Usunąć zadanie " & Nazwa & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
        Dim Komunikat As String = UsunZadanie(Nazwa)
        If Komunikat <> "" Then blad(Komunikat, Nothing, Nothing, Nothing) Else bt_Odswiez_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_Odswiez_Click(sender As Object, e As EventArgs) Handles bt_Odswiez.Click
        Dim Komunikat As String = WczytajZadania()
        If Komunikat <> "" Then blad(Komunikat, Nothing, Nothing, Nothing)
    End Sub

    Private Sub bt_Zamknij_Click(sender As Object, e As EventArgs) Handles bt_Zamknij.Click
        Me.Close()
    End Sub

End Class
