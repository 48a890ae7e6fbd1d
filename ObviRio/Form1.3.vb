' Sets up the main window and loads the shared lookup data it depends on. On load it records the
' startup executable, sets up the update checker, sizes and centres the window, and fills the two
' log filter lists. It saves the chosen log period when the window closes. Init_Form fills the
' shared DataTables from the SQL connection in a fixed order and stops at the first failed read.
' ReloadPolaWlasne and ReloadWzorceWysylkiEmail can also be called alone to refresh the
' custom-field list and the e-mail templates.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Drawing
Imports System.Data.Common
Imports System.Xml
Imports System.Net.Http
Imports Microsoft.Identity.Client
Imports [Select].HtmlToPdf
Imports MimeKit
Imports System.Diagnostics.Eventing.Reader
Imports System.Text
Imports System.Net.NetworkInformation

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub WyjścieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WyjścieToolStripMenuItem.Click
        ' Close raises the Closed event, so the log period is written to the registry before End
        ' stops the whole application.
        Me.Close()
        End
    End Sub

    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F8 toggles the log panel. Hiding it goes through the close button's handler so the same
        ' steps run either way, and opening it focuses and selects the text box for typing.
        If e.KeyCode = Keys.F8 Then
            If PanelLog_F8.Visible Then
                bt_F8_Zamknij_Click(Nothing, Nothing)
            Else
                PanelLog_F8.Visible = True
                tx_F8.Focus()
                tx_F8.SelectAll()
            End If
        End If

        ' F5 runs the same refresh as the refresh link.
        If e.KeyCode = Keys.F5 Then lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub

    Private Sub Form1_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Dim OkresInt As Integer

        ' No selected period is stored as -1.
        If GT_Okres.WybranyRodzajOkresu = enumWyborDatyOkresy.BrakWyboru Then
            OkresInt = -1
        Else
            OkresInt = GT_Okres.WybranyRodzajOkresu
        End If
        ' The three special single-day period kinds are saved as a plain day, so the next start
        ' restores an ordinary day period.
        If OkresInt = enumWyborDatyOkresy.OkresDzienPouczeniaRabatowego Or OkresInt = enumWyborDatyOkresy.OkresDzienPouczeniaOrientacyjny _
            Or OkresInt = enumWyborDatyOkresy.OkresDzienPouczeniaDostawy Then OkresInt = enumWyborDatyOkresy.OkresDzien

        SetRegData("LogOkres", OkresInt)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' Element 0 of the command-line arguments is the program path. StartowyExe holds its
            ' bare name for matching process names in IloscProcesowProgramu, and any failure here
            ' is ignored.
            If Environment.GetCommandLineArgs.Length > 0 Then
                StartowyExe = System.IO.Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs(0))
                StartowyDir = System.IO.Path.GetDirectoryName(Environment.GetCommandLineArgs(0))
            End If
        Catch ex As Exception
        End Try

        ' The update address comes from the OBVIRIO_UPDATE_URL environment variable when it is
        ' set, and otherwise from Reg_Proj_Update_Url.
        NowaWersja.Init(If(Environment.GetEnvironmentVariable("OBVIRIO_UPDATE_URL"), Reg_Proj_Update_Url), Reg_Proj_XML, 7, True, PomocToolStripMenuItem, pg1, pic_NowaWersja, lb_Status, WersjaUprawenien, Reg_Proj_Wersja_Int, "Subiekt", LicInfo)

        Form1_Start()
        If IsGarlara Then NowaWersja.HideUpdateMenu()

        'Sprawdza czy nie wychodzi poza obszar roboczy
        Dim RecScreen As Rectangle
        Dim ScreenWidth, ScreenHeight As Integer

        RecScreen = Screen.GetWorkingArea(Me.Location)
        ' Both limits are 80% of the working area, truncated to whole pixels.
        ScreenWidth = CInt(Int(RecScreen.Width * 0.8))
        ScreenHeight = CInt(Int(RecScreen.Height * 0.8))
        ' A window larger than 80% of the area in either direction is maximised instead of
        ' resized.
        If Me.Size.Width > ScreenWidth Or Me.Size.Height > ScreenHeight Then
            Me.WindowState = FormWindowState.Maximized
        Else
            ' In this branch neither side exceeds 80%, so the window becomes exactly 80% of the
            ' working area in each direction.
            Me.Size = New Size(If(Me.Size.Width < ScreenWidth, ScreenWidth, Me.Size.Width), If(Me.Size.Height < ScreenHeight, ScreenHeight, Me.Size.Height))
            ' For example, a 1920×1040 working area gives a size of 1536×832 at position (192,
            ' 104). The origin of the area is added to that position.
            Me.Location = New Point(RecScreen.X + CInt(Int((RecScreen.Width - Me.Size.Width) / 2)), RecScreen.Y + CInt(Int((RecScreen.Height - Me.Size.Height) / 2))) 'ustawia po środku ekranu
        End If

        ' Each filter list is filled only when its Init call returns True. A change of selection
        ' in either list runs cmbM_log_Status_Rodzaj_Changed.
        If CmbM_LogStatus.Init(lk_LogStatus, True, "wszystkie", False, "", False) Then
            CmbM_LogStatus.Dodaj(New String() {"wysłane błednie", "wysłane poprawnie"}, 1, -2)
            CmbM_LogStatus.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf cmbM_log_Status_Rodzaj_Changed)
            CmbM_LogStatus.WybierzDowolny()
        End If
        If CmbM_RodzajWysylki.Init(lk_LogRodzajWysylki, True, "wszystkie", False, "", False) Then
            CmbM_RodzajWysylki.Dodaj(New String() {"Dokumenty sprzedaży", "Informacje o należnościach", "Wezwania do zapłaty"}, 1, -2)
            CmbM_RodzajWysylki.Dodaj(New String() {"Informacje do kontrahentów", "Wysyłka KSeF"}, 5, -2)
            CmbM_RodzajWysylki.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf cmbM_log_Status_Rodzaj_Changed)
            CmbM_RodzajWysylki.WybierzDowolny()
        End If

        LicInfo.SetUpMenu(PomocToolStripMenuItem)
        If Not IsGarlara Then
            If Not IsGarlara Then NowaWersja.SetUpPictureNewVersion(Nothing)
        End If

        ' The test-build warning is shown only in interactive runs, never during automatic
        ' synchronisation.
        If Not pSynchAutomat AndAlso WersjaDoPisania Then
            blad("Wersja testowa. Nie używać w środowisku produkcyjnym", Nothing, Nothing, Nothing)
        End If

        ' Visual header styles must be off for the custom header colours to apply. Setting the
        ' header selection colour to the back colour stops header cells from looking highlighted.
        dgv_dok.EnableHeadersVisualStyles = False
        dgv_dok.ColumnHeadersDefaultCellStyle.SelectionBackColor = dgv_dok.ColumnHeadersDefaultCellStyle.BackColor

        dgv_log.EnableHeadersVisualStyles = False
        dgv_log.ColumnHeadersDefaultCellStyle.SelectionBackColor = dgv_log.ColumnHeadersDefaultCellStyle.BackColor

    End Sub

    Public Shared Function PodajNazwePola(ByVal IdPolaWlasnego As Integer) As PolaWlasne
        ' When no entry matches, the returned sentinel keeps IDPola -65535 and empty names. Only
        ' the first match is copied, and only its SQL column, ID, type and name.
        Dim RetVal As New PolaWlasne(-65535, "", "", -1, "", True)
        For a As Integer = 0 To KhPolaWlasne.Length - 1
            If KhPolaWlasne(a).IDPola = IdPolaWlasnego Then
                RetVal.PoleSQL = KhPolaWlasne(a).PoleSQL
                RetVal.IDPola = KhPolaWlasne(a).IDPola
                RetVal.TypPola = KhPolaWlasne(a).TypPola
                RetVal.NazwaPola = KhPolaWlasne(a).NazwaPola
                Exit For
            End If
        Next
        Return RetVal
    End Function

    Private Function IloscProcesowProgramu() As Integer
        Dim i As Integer = 0
        For Each pr As Process In Process.GetProcesses()
            ' ProcessName has no ".exe" extension, matching how StartowyExe was stored. The
            ' comparison ignores case and counts this process too. StartowyExe must already be set
            ' by Form1_Load.
            If String.Compare(pr.ProcessName.Trim.ToUpper, StartowyExe.ToUpper) = 0 Then i += 1
        Next
        Return i
    End Function

    Friend Shared Function ReloadPolaWlasne() As Boolean
        ' Empties the array first, so a repeated call never keeps stale entries.
        ReDim KhPolaWlasne(-1)
        Dim DtKh_Pola As New DataTable
        Dim DtKh_PolaRoz As New DataTable
        Dim wynik As Boolean

        '*** Kontrahenci Podstawowe
        wynik = True
        wynik = sql_Select(Myconn.SqlConn, wynik, DtKh_Pola, "SELECT khp_Nazwa1, khp_Nazwa2, khp_Nazwa3, khp_Nazwa4, khp_Nazwa5, khp_Nazwa6, khp_Nazwa7, khp_Nazwa8 from kh_parametrG", Nothing, Nothing, 1500, Nothing)
        If Not wynik Then
            If Not pSynchAutomat Then blad("Błąd odczytu danych pól własnych kontrahentów", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd odczytu danych pól własnych kontrahentów", True)
        End If

        ' The second message appears only when the query worked but returned no row, because a
        ' failed read was already reported above.
        If Not wynik OrElse DtKh_Pola.Rows.Count = 0 Then
            If Not pSynchAutomat AndAlso wynik Then blad("Błąd ustawienia odczytu danych pól własnych kontrahentów.", Nothing, Nothing, Nothing)
            wynik = False
        Else
            ' Builds the eight basic fields at indexes 0–7 with IDs -1 to -8. For example, if
            ' khp_Nazwa3 is "Region", entry 2 gets ID -3, the name "Pole Własne 3:  Region" and
            ' the column kh_Pole3. A blank or NULL name leaves just "Pole Własne 3".
            For a As Integer = 1 To 8
                ReDim Preserve KhPolaWlasne(a - 1)
                KhPolaWlasne(a - 1) = New PolaWlasne(a * -1, "Pole Własne " & a.ToString + If(IsDBNull(DtKh_Pola.Rows(0)("khp_Nazwa" & a.ToString)), "", If(DtKh_Pola.Rows(0)("khp_Nazwa" & a.ToString).ToString.Trim.Length > 0, ":  " + DtKh_Pola.Rows(0)("khp_Nazwa" & a.ToString), "")), "kh_Pole" & a.ToString, 0, "", True)
            Next
        End If

        '*****Kontrahenci Rozszerzony
        wynik = sql_Select(Myconn.SqlConn, wynik, DtKh_PolaRoz, "SELECT pwp_Id, pwp_Nazwa, pwp_Pole, pwp_Typ FROM dbo.pw_Pole WHERE pwp_TypObiektu=-12 ORDER BY pwp_Pole", Nothing, Nothing, 1500, Nothing)
        If Not wynik Then
            If Not pSynchAutomat Then blad("Błąd odczytu danych pól własnych rozszerzonych kontrahentów", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd odczytu danych pól własnych rozszerzonych towarów", True)
        End If

        ' Extended fields are appended from index 8 onward, in pwp_Pole order, after the eight
        ' basic slots.
        If wynik AndAlso DtKh_PolaRoz.Rows.Count > 0 Then
            For a As Integer = 0 To DtKh_PolaRoz.Rows.Count - 1
                ReDim Preserve KhPolaWlasne(8 + a)
                KhPolaWlasne(8 + a) = New PolaWlasne(DtKh_PolaRoz.Rows(a)("pwp_Id"), "Pole Rozszerzone: " + DtKh_PolaRoz.Rows(a)("pwp_Nazwa"), DtKh_PolaRoz.Rows(a)("pwp_Pole"), DtKh_PolaRoz.Rows(a)("pwp_Typ"), "", True)
            Next
        End If

        Return wynik
    End Function

    Private Shared Function Init_Form()

        Dim wynik As Boolean

        ' Each later read runs only if every earlier one succeeded. The first failure skips the
        ' rest, and the function returns False.
        wynik = ReloadPolaWlasne()

        If wynik Then
            wynik = sql_Select(Myconn.SqlConn, True, DTFlagiFS, "SELECT flg_Id, flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=4 ORDER BY flg_Text", Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu flag FS", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu flag FS", True)
            End If
        End If

        If wynik Then
            wynik = sql_Select(Myconn.SqlConn, True, DTFlagiRoz, "SELECT flg_Id, flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=1 ORDER BY flg_Text", Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu flag rozrachunków", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu flag rozrachunków", True)
            End If
        End If

        If wynik Then
            wynik = sql_Select(Myconn.SqlConn, True, DTRachBank, "SELECT rb_id, rb_Nazwa+' ('+rb_IdWaluty+' nr: '+rb_Numer+')' as rb_nazwa , rb_Numer, rb_Bank FROM dbo.rb__RachBankowy WHERE rb_TypObiektu=0 ORDER BY rb_Nazwa", Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu Rachunków Bankowych", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu flag Rachunków Bankowych", True)
            End If
        End If

        If wynik Then
            wynik = sql_Select(Myconn.SqlConn, True, DtKhCecha, "SELECT ckh_id, ckh_nazwa FROM dbo.sl_CechaKh ORDER BY ckh_nazwa", Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu cech kontrahentów", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu cech kontrahentów", True)
            End If
        End If


        If wynik Then
            ' TypyWzorcowWydruku is inserted directly into the IN list, so it must hold a
            ' comma-separated list of numeric IDs. Here it is narrowed to type 101.
            If IsGarlara Then TypyWzorcowWydruku = "101"
            Dim SQLStr As String
            SQLStr = "SELECT wtp_Id, wtp_nazwa, CAST (0 as int) as wtp_Definowalny FROM dbo.wy_Typ WHERE wtp_ID IN (" & TypyWzorcowWydruku & ") " & NewLine(1)
            SQLStr &= "ORDER BY wtp_ID"
            wynik = sql_Select(Myconn.SqlConn, True, DTTypWydruku, SQLStr, Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Bład odczytu typów wzorców wydruku", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Bład odczytu typów wzorców wydruku", True)
            End If
        End If

        If wynik Then
            wynik = sql_Select(Myconn.SqlConn, True, DtWaluty, "Select wl_Id, wl_Symbol, wl_nazwa, wl_LiczbaJednostek FROM dbo.sl_Waluta WHERE wl_aktywna=1 ORDER BY wl_Symbol", Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu walut", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu odczytu walut", True)
            End If
        End If

        If wynik Then
            wynik = sql_Select(Myconn.SqlConn, True, DtKategorie, "Select kat_Id, kat_Nazwa FROM dbo.sl_Kategoria ORDER BY kat_nazwa", Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu kategorii", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu kategorii", True)
            End If
        End If

        If wynik Then
            wynik = ReloadWzorceWysylkiEmail()
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu wzorców wysyłki Email", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu wzorców wysyłki Email", True)
            End If
        End If

        If wynik Then
            Dim SQLStr As String
            ' wzw_Domyslny is 1 only when the template has a default entry of its own type that is
            ' not tied to a computer name. The UNION adds three fixed compensation templates of
            ' type 143 with IDs 2000000–2000002, and the first of them is marked default.
            SQLStr = "Select wzw_Id, wzw_Typ, wzw_Nazwa, Case When ISNULL (D.wzd_Typ,0)=W.wzw_Typ And LEN (ISNULL (wzd_NazwaKomputera,''))=0 THEN 1 ELSE 0 END as wzw_Domyslny FROM dbo.wy_Wzorzec W LEFT JOIN dbo.wy_WzDomyslny D ON (W.wzw_id=D.wzd_WzorzecId AND LEN (ISNULL (d.wzd_NazwaKomputera,''))=0) WHERE wzw_TypPliku=0 AND wzw_Zablokowany=0 AND wzw_Typ IN (101,104,107,117,118,121,122) " & NewLine(1)
            SQLStr &= "UNION SELECT CAST (2000000 as int) as wzw_id, CAST (143 as int) as wzw_Typ, 'Kompensata', 1 as wzw_Domyslny UNION SELECT CAST (2000001 as int) as wzw_id, CAST (143 as int) as wzw_Typ, 'Kompensata po Angielsku', 0 as wzw_Domyslny UNION SELECT CAST (2000002 as int) as wzw_id, CAST (143 as int) as wzw_Typ, 'Kompensata po Niemiecku', 0 as wzw_Domyslny" & NewLine(1)
            SQLStr &= "ORDER BY wzw_Nazwa"

            wynik = sql_Select(Myconn.SqlConn, True, DTWzorceWydr, SQLStr, Nothing, Nothing, 1500, Nothing)
            If Not wynik Then
                If Not pSynchAutomat Then blad("Błąd odczytu wzorców schematów wydruku", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd odczytu wzorców schematów wydruku", True)
            End If
        End If

        Return wynik

    End Function

    Friend Shared Function ReloadWzorceWysylkiEmail(Optional Rodzaj As Integer = -1) As Boolean

        Dim NazwaKontaDomyslnego As String = "Konto E-mail domyślne"

        ' Rodzaj only adds a suffix to the label used for templates with no account of their own.
        ' Init_Form uses the default -1, which keeps the base label, and any unlisted value keeps
        ' it too.
        Select Case Rodzaj
            Case -1
            Case 1
                NazwaKontaDomyslnego &= " dla faktur"
            Case 2
                NazwaKontaDomyslnego &= " dla należności"
            Case 3
                NazwaKontaDomyslnego &= " dla wezwań"
            Case 5
                NazwaKontaDomyslnego &= " dla mailingu"
        End Select

        ' A NULL account ID becomes -1. Any negative ID gets the default-account label, and any
        ' other ID takes konf_str1 from the configuration row of program 42. Rows are ordered by
        ' type, defaults first, then by name.
        Return sql_Select(Myconn.SqlConn, True, DTWzorceEmail, "SELECT W.htm_id, W.htm_TypW, W.htm_Domyslny, W.htm_Dane, W.htm_Dane2, W.htm_Temat, W.htm_Nazwa, " &
                          " W.htm_WezwanieTyp, w.htm_WezwanieDni, ISNULL (W.htm_KontoId,-1) as htm_KontoId, ISNULL (W.htm_NieLaczDokumentow,0) as htm_NieLaczDokumentow, " &
                          "CASE WHEN ISNULL (W.htm_KontoId,-1)<0 THEN " & str2sqlQuot(NazwaKontaDomyslnego, False) &
                          " ELSE K.konf_str1 END as KontoEmNazwa, ISNULL (W.htm_NieWysylajZalDane,0) as htm_NieWysylajZalDane," &
                          "ISNULL (W.htm_NieWysylajEmail,0) as htm_NieWysylajEmail, ISNULL (W.htm_SzablonSMSid,-1) as htm_SzablonSMSid " &
                          "FROM dbo.ralsaza_EmailHTMLNal W " &
                          "LEFT JOIN dbo.ralsaza_konfiguracja K ON K.konf_konfId=w.htm_KontoId And konf_prgId=" & CByte(42).ToString & " " &
                          "ORDER BY htm_TypW, htm_Domyslny DESC, htm_Nazwa", Nothing, Nothing, 1500, Nothing)

    End Function

    Friend Shared Function ReadFiletxt(ByVal Plik As String) As String
        Dim s As StreamReader
        Dim WszystkieLinie As String
        WszystkieLinie = ""
        ' A missing file gives an empty string. An existing file is read whole using code page
        ' 1250.
        If FileExists(Plik) Then
            s = New StreamReader(Plik, System.Text.Encoding.GetEncoding(1250))
            WszystkieLinie = s.ReadToEnd
            s.Close()
            s.Dispose()
        End If
        Return WszystkieLinie
    End Function

    Private Function SprawdzCzyJestIDSQL(ByVal IdSQL As String, ByVal IdSprawdzany As Integer) As Boolean
        Dim RetVal As Boolean = False
        Dim ids() As Integer = Wybor_Opcji.Str2Id(IdSQL)
        For Each id As Integer In ids
            ' An ID of -1 in the list counts as matching any ID. An empty list gives False.
            If id = IdSprawdzany OrElse id = -1 Then
                RetVal = True
                Exit For
            End If
        Next
        Return RetVal
    End Function

End Class
