' Part of the main form class: it holds the startup switches, the shared lookup tables, the shared
' SQL connection and the KSeF label and icon arrays, plus helpers that other parts of the form
' call. Message templates live in table ralsaza_EmailHTMLNal. PodajTrescWiadomosci reads them, and
' UpdateTrescWiadomosci writes them and then reloads the template list. SferaStart opens either a
' Navireo session or a hidden Subiekt instance, chosen by Myconn.Navireo, and keeps it in shared
' fields. ZamknijSfera ends and releases whichever object that same flag selects. WybraneDokumenty
' and WybraneMagazyny turn stored option lists into SQL fragments, and LoadFlagaKsefStatus cuts
' embedded bitmap strips into the shared icon arrays.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Runtime.InteropServices
Imports MimeKit

Imports System.Data.SqlClient
Imports ObviRio.Wspolne_RALSAZA
Imports iTextSharp.text.pdf
Imports MailKit
Imports System.Text.Json


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'obiekt obslugi licencji
    Private LicInfo As New RALSAZALicense(42, MinWersjaUprawenien, Nothing, Nothing, Reg_Proj_Wersja_Int, True, Me)

    '------------------------------------------------------------------------------
    Private TrybStartu As fm_konfiguracja_bazy.RodzajUzyciaEnum = fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie
    '------------------------------------------------------------------------------

    'parametry startowe programu

    Dim pSynchAutomatFS As Boolean = False
    ''' <summary>
    ''' Instance-level startup switches, one per kind of automatic run; all start False.
    ''' </summary>
    Dim pSynchAutomatKSeF As Boolean = False
    Dim pSynchAutomatMailing As Boolean = False
    Dim pSynchAutomatNal As Boolean = False
    Dim pSynchAutomatWez As Boolean = False
    Dim pSynchAutomatLem As Boolean = False
    Friend pNieSprawdzajSesjiProgramu As Boolean = False
    Dim pZabijSubiekt As Boolean = False

    Dim xml_konfig_dir As String = ""

    Public pZalmera As Boolean = False

    ReadOnly WersjaDoPisania As Object = False


    'konfiguracje programy


    ReadOnly GT_Okres As New GT_WyborDaty

    ReadOnly NowaWersja As New UpdateProgramVersion("", "", -1)




    ReadOnly CmbMFS_Wys As New ComboMenuBox
    ReadOnly CmbM_auto_nal_dzien As New ComboMenuBox

    ReadOnly CmbM_LogStatus As New ComboMenuBox
    ReadOnly CmbM_RodzajWysylki As New ComboMenuBox
    Dim Poprzedni_Rb_Co As Integer = -1
    ReadOnly PgInfoMain As New ProgresInfoBar
    Public PrzerwijWysylke As Boolean = False
    Public WatekTrwa As Boolean = False


    '............................................
    '  znaczniki i parametry programu
    '............................................
    Public Shared WersjaUprawenien As Integer = 240        'domyślna licencja z punktu widzenia górnej granicy - nie trzeba uaktualniać
    Private Shared ReadOnly MinWersjaUprawenien As Integer = 240  ' minimalna dopuszczalna licencja - trzeba uaktualniać
    'nazwa projektu, może się pojawiać w rejestrze lub bazie danych
    Public Shared Reg_Proj As Object = "Wysyłka Faktur Wezwań Należności dla Subiekta GT"

    Public Shared licNazwa As String = "Wersja DEMO"
    Public Shared okNip As String = "111-111-11-11"
    Public Shared Licencja_Numer As Integer = 0

    Public Shared SerwisInsert As Boolean = False
    Public Shared Login_Serwis As String = ""
    Public Shared Haslo_Serwis As String = ""

    Public Shared Demo As Boolean = False
    Private Shared DemoData As DateTime = CDate("2039/12/31")
    Public Shared DataWaznosci As DateTime = CDate("2039/12/31")
    Public Shared DataWaznosci2 As DateTime = CDate("2039/12/31")

    Public Shared LicencjaOpcje As Integer = 0

    Friend Shared DTFlagiFS As New DataTable
    Friend Shared DTFlagiRoz As New DataTable
    Friend Shared DtKategorie As New DataTable
    Friend Shared DtKhCecha As New DataTable
    Friend Shared DTLog As New DataTable
    Friend Shared DTDok As New DataTable
    Friend Shared DTWzorceWydr As New DataTable
    Friend Shared DTTypWydruku As New DataTable
    Friend Shared DTRachBank As New DataTable
    Friend Shared DTPersonel As New DataTable
    Friend Shared DtWaluty As New DataTable
    Friend Shared DTWzorceEmail As New DataTable

    Shared pSynchAutomat As Boolean = False

    ''' <summary>
    ''' Single shared connection descriptor; every query and the Sfera login in this file read
    ''' server, database, credentials and mode from it.
    ''' </summary>
    Public Shared Myconn As New StructBazaSQL_NonCOM

    Public Shared IsGarlara As Boolean = False

    ''' <summary>
    ''' Status indices matching strKSeFStatus: 1 "Do Wysłania (z Efakturą)", 4 "Odrzucona", 7 "Do
    ''' Wysłania (Wygeneruj Efakturę)", 8 "Błąd komunikacji".
    ''' </summary>
    Public Shared ReadOnly lKSEFStatusyDoWysylki As List(Of Integer) = New List(Of Integer) From {1, 4, 7, 8}

    Private Shared PrgInit As Boolean = False

    'katalogi tymczasowe
    Private Shared TempDir As String = "", TempDirApp As String = ""

    ' obiekt aplikacji GT 
    Private Shared oGT As InsERT.GT = Nothing, oSGT As InsERT.Subiekt = Nothing, oNav As InsERT.Navireo = Nothing

    'izmienne do przechowywania obrazów bimapowych
    Public Shared ReadOnly bmFlagaImage(100) As Bitmap
    ''' <summary>
    ''' Nine slots (0..8), one per entry of strKSeFStatus, filled from the status strip; a slot with
    ''' no source tile stays Nothing.
    ''' </summary>
    Public Shared ReadOnly bmKSeFStatus(8) As Bitmap
    ''' <summary>
    ''' Five slots (0..4); LoadFlagaKsefStatus fills slots 0..3, which line up with the four entries
    ''' of strKSeFFormaDok.
    ''' </summary>
    Public Shared ReadOnly bmKSeFFormaDok(4) As Bitmap
    Public Shared ReadOnly strKSeFFormaDok As String() = {"tradycyjna", "do KSeF", "do KSeF (awaryjna)", "do KSeF (offline24)"}
    Public Shared ReadOnly strKSeFStatus As String() = {"", "Do Wysłania (z Efakturą)", "W trakcie wysyłki", "Wysłana (Przetwarzana)", "Odrzucona", "OK, Zarejestrowana", "Nie spełnia wymagań", "Do Wysłania (Wygeneruj Efakturę)", "Błąd komunikacji"}

    Private Shared StartowyExe As String = "ObviRio"
    Public Shared StartowyDir As String = ""

    Shared TypyWzorcowWydruku As String = "101,104,107,117,118,121,122,143"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns False when any required setting is absent or malformed: an empty string setting, a
    ''' date setting that does not parse, an integer setting below -1, no configured e-mail account,
    ''' or no default account id above 0. tmpDatetime only receives the TryParse output and is never
    ''' read.
    ''' </summary>
    Private Function CzyKonfiguracjaOK() As Boolean

        Dim RetVal As Boolean = True '           domyślnie OK

        Dim tmpDatetime As New DateTime(1900, 1, 1)   'pomocnicza zmienna do  sprawdzania poprawności formatu daty
        Dim WallE As New KontoEmailKonfiguracja(Myconn.SqlConn, 42, 0, Nothing)




        If (String.IsNullOrEmpty(konf.VStr1) OrElse Not DateTime.TryParse(konfFS.VStr4, tmpDatetime) _
        OrElse Not DateTime.TryParse(konfKsef.VStr4, tmpDatetime) _
        OrElse String.IsNullOrEmpty(konfFS.VStrL8) OrElse String.IsNullOrEmpty(konfNal.VStrL8) OrElse String.IsNullOrEmpty(konfNal.VStrL9) _
        OrElse String.IsNullOrEmpty(konfFS.VStr5) OrElse Not DateTime.TryParse(konfNal.VStr7, tmpDatetime) _
        OrElse konf.VInt1 < -1 OrElse konf.VInt6 < -1 OrElse konfNal.VInt3 < -1 _
        OrElse WallE.LiczbaSkonfigurowanychKontEmail(Nothing) < 1) _
        OrElse WallE.DomyslnyEmailKonfId(Nothing) < 1 Then


            'kontrola ustawień daty
            'kontrola ustawień wazności e-mail


            RetVal = False
        End If

        Return RetVal

    End Function
    ''' <summary>
    ''' Maps a document-form index to its label, with a bounds check against the array length; for
    ''' example 2 gives "do KSeF (awaryjna)", while 4 or -1 gives "Nieznany".
    ''' </summary>
    Friend Shared Function KSeFFormaDok(iKSeFFormaDok As Object) As String

        Return If(iKSeFFormaDok < 0 OrElse iKSeFFormaDok >= strKSeFFormaDok.Length, "Nieznany", strKSeFFormaDok(CInt(iKSeFFormaDok)))

    End Function

    ''' <summary>
    ''' Same bounds-checked lookup for KSeF status; 5 gives "OK, Zarejestrowana" and 9 or any
    ''' negative value gives "Nieznany status".
    ''' </summary>
    Friend Shared Function KSeFStatus(iKSefStatus As Object) As String

        Return If(iKSefStatus < 0 OrElse iKSefStatus >= strKSeFStatus.Length, "Nieznany status", strKSeFStatus(CInt(iKSefStatus)))

    End Function


    ''' <summary>
    ''' Loads one template: the default row of the given type when IdWiadomosci is negative,
    ''' otherwise the row with that id. With no matching row, or a failed query, the returned struct
    ''' keeps its initial values (IdWzorca -1, empty texts), so callers can test IdWzorca &lt; 0.
    ''' </summary>
    Friend Shared Function PodajTrescWiadomosci(TypWiadomosci As Form1.IdWiadomosciEnum, CzyAutomat As Boolean, Optional IdWiadomosci As Int32 = -1) As EmailWzorzecStruct

        Dim TmpDate As New DataTable


        Dim RetVal As New EmailWzorzecStruct With {.IdWzorca = -1, .NazwaWzorca = "", .PonaglenieId = -1, .EmailTresc = "", .PDFTresc = "", .EmailTemat = "", .IloscDniWez = 0}


        ' Only the first returned row is read; a NULL column leaves the matching field at its
        ' initial value.
        If sql_Select(Myconn.SqlConn, True, TmpDate, "SELECT [htm_id], [htm_Dane], [htm_Dane2], [htm_Temat], [htm_WezwanieTyp], [htm_Nazwa], [htm_WezwanieDni], [htm_KontoId], [htm_NieLaczDokumentow], [htm_NieWysylajZalDane], [htm_NieWysylajEmail], [htm_SzablonSMSid] FROM [dbo].[ralsaza_EmailHTMLNal] WHERE " & If(IdWiadomosci < 0, "[htm_TypW]=" & CInt(TypWiadomosci).ToString & " AND [htm_Domyslny]=1", "[htm_id]=" & IdWiadomosci.ToString), Nothing, Nothing, 1500, Nothing) Then
            If TmpDate.Rows.Count > 0 Then
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_Temat")) Then RetVal.EmailTemat = TmpDate.Rows(0).Item("htm_Temat").ToString
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_Dane")) Then RetVal.EmailTresc = CStr(TmpDate.Rows(0).Item("htm_Dane"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_Dane2")) Then RetVal.PDFTresc = CStr(TmpDate.Rows(0).Item("htm_Dane2"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_WezwanieTyp")) Then RetVal.PonaglenieId = CInt(TmpDate.Rows(0).Item("htm_WezwanieTyp"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_id")) Then RetVal.IdWzorca = CInt(TmpDate.Rows(0).Item("htm_id"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_Nazwa")) Then RetVal.NazwaWzorca = TmpDate.Rows(0).Item("htm_Nazwa").ToString
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_WezwanieDni")) Then RetVal.IloscDniWez = CInt(TmpDate.Rows(0).Item("htm_WezwanieDni"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_KontoId")) Then RetVal.KontoId = CInt(TmpDate.Rows(0).Item("htm_KontoId"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_NieLaczDokumentow")) Then RetVal.NieLaczDokumentow = CInt(TmpDate.Rows(0).Item("htm_NieLaczDokumentow"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_NieWysylajZalDane")) Then RetVal.NieWysylajZalacznikaDane = CInt(TmpDate.Rows(0).Item("htm_NieWysylajZalDane"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_NieWysylajEmail")) Then RetVal.NieWysylajEmail = CInt(TmpDate.Rows(0).Item("htm_NieWysylajEmail"))
                If Not IsDBNull(TmpDate.Rows(0).Item("htm_SzablonSMSid")) Then RetVal.WzorzecSMSid = CInt(TmpDate.Rows(0).Item("htm_SzablonSMSid"))

            End If
        Else
            ' In automatic mode no dialog is shown, but the failure is still written to the log.
            If Not CzyAutomat Then blad("Błąd odczytu danych treści wiadomości:   " & TypWiadomosci.ToString, Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd odczytu danych treści wiadomości: " & TypWiadomosci.ToString, True)
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Slices three resource strips into fixed-size tiles. A missing or unreadable resource skips
    ''' only its own block and leaves those array slots Nothing.
    ''' </summary>
    Friend Sub LoadFlagaKsefStatus()


        Dim bmp As Bitmap = BitmapFromResource("ObviRio.flagi.bmp")
        If bmp IsNot Nothing Then
            Dim SrcRect As Rectangle

            bmFlagaImage(0) = New Bitmap(20, 15)
            Dim gr As Graphics = Graphics.FromImage(bmFlagaImage(0))
            gr.FillRectangle(Brushes.White, 0, 0, 20, 15)
            gr.Dispose()

            ' Tile i is taken from x = i*20, so the first 20-pixel cell of the strip is never
            ' copied; slot 0 gets the blank tile drawn above instead.
            For i As Integer = 1 To 100
                bmFlagaImage(i) = New Bitmap(20, 15)
                gr = Graphics.FromImage(bmFlagaImage(i))
                SrcRect = New Rectangle(i * 20, 0, 20, 15)
                gr.DrawImage(bmp, 0, 0, SrcRect, GraphicsUnit.Pixel)
                gr.Dispose()
            Next
            bmp.Dispose()

        End If

        Dim bmpKSeFFormaZapl As Bitmap = BitmapFromResource("ObviRio.sgt_ksefStatus.bmp")
        If bmpKSeFFormaZapl IsNot Nothing Then
            Dim SrcRect As Rectangle
            Dim idx As Integer = 100


            ' Magenta pixels become transparent so the status icons blend into the grid
            ' background.
            bmpKSeFFormaZapl.MakeTransparent(Color.Magenta)

            ' The status strip order differs from the status numbering, so each strip cell i is
            ' routed to a slot: 0→0, 1→6, 2→7, 3→1, 4→2, 5→3, 6→5, 7→4, 9→8. Cells 8, 10 and 11
            ' keep idx = 100 and are skipped. For example, i = 3 copies pixels 51..67 into
            ' bmKSeFStatus(1).
            For i As Integer = 0 To 11
                If i = 0 Then idx = i
                If {1, 2}.Contains(i) Then idx = i + 5
                If {3, 4, 5}.Contains(i) Then idx = i - 2
                If i = 6 Then idx = 5
                If i = 7 Then idx = 4
                If i = 9 Then idx = 8

                If idx < 9 Then
                    bmKSeFStatus(idx) = New Bitmap(17, 15)
                    Dim gr As Graphics = Graphics.FromImage(bmKSeFStatus(idx))
                    SrcRect = New Rectangle(i * 17, 0, 17, 15)
                    gr.DrawImage(bmpKSeFFormaZapl, 0, 0, SrcRect, GraphicsUnit.Pixel)
                    gr.Dispose()
                End If

                ' Reset so a cell with no mapping cannot reuse the previous cell's slot.
                idx = 100
            Next
            bmpKSeFFormaZapl.Dispose()
        End If

        Dim bmpKSeFFormaDok As Bitmap = BitmapFromResource("ObviRio.sgt_ksefRodzaj.bmp")
        If bmpKSeFFormaDok IsNot Nothing Then
            bmpKSeFFormaDok.MakeTransparent(Color.Magenta)
            Dim idx As Integer = 100

            ' Cells 1..4 of the strip (x = i*43) go to slots 2, 3, 1, 0 in that order; cell 0 of
            ' the strip is not read.
            For i As Integer = 1 To 4

                If i = 4 Then idx = 0
                If {1, 2}.Contains(i) Then idx = i + 1
                If i = 3 Then idx = 1


                bmKSeFFormaDok(idx) = New Bitmap(43, 15)
                Dim gr As Graphics = Graphics.FromImage(bmKSeFFormaDok(idx))
                Dim SrcRect = New Rectangle(i * 43, 0, 43, 15)
                gr.DrawImage(bmpKSeFFormaDok, 0, 0, SrcRect, GraphicsUnit.Pixel)
                gr.Dispose()

            Next
            bmpKSeFFormaDok.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' Returns Nothing when the resource name is not found or any step throws, so callers test for
    ''' Nothing instead of catching.
    ''' </summary>
    Private Function BitmapFromResource(nazwa As String) As Bitmap

        Dim RetVal As Bitmap = Nothing

        Try

            Using s As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(nazwa)
                If s IsNot Nothing Then
                    Using img As Image = Image.FromStream(s)
                        ' The image is copied into a new Bitmap because an image created by
                        ' Image.FromStream needs its stream to stay open; the copy remains valid
                        ' after both Using blocks dispose.
                        RetVal = New Bitmap(img)
                    End Using
                End If
            End Using
        Catch ex As Exception
            RetVal = Nothing
        End Try

        Return RetVal

    End Function
    ''' <summary>
    ''' Returns True only when the session object was created. Every failure clears the shared
    ''' object, logs the error, and shows a dialog only when not in automatic mode.
    ''' </summary>
    Friend Function SferaStart() As Boolean

        Dim RetVal As Boolean = True

        If Myconn.Navireo Then
            Try


                ' The Navireo login needs the decoded operator password; if decoding failed, no
                ' login is attempted.
                If Myconn.GTUserHasloOdkodowaneOK Then
                    oNav = New InsERT.Navireo
                    ' SQL authentication follows Myconn.WinAuth, and the operator logs in by
                    ' Myconn.GTUserId with the decoded password.
                    oNav.Zaloguj(Myconn.SqlSrv, If(Myconn.WinAuth, InsERT.AutentykacjaEnum.gtaAutentykacjaWindows, InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana), Myconn.SqlLogin, Myconn.SqlHaslo, Myconn.SqlBaza, "", "", InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana, Myconn.GTUserId, Myconn.GTUserHasloOdkodowane)
                Else
                    oNav = Nothing
                    RetVal = False
                    If Not pSynchAutomat Then blad("Błąd Sfery uruchomienia Navireo. Nie udało się odkodować hasła", Nothing, Nothing, Nothing)

                    LogFL.ZapiszLog("Błąd Sfery uruchomienia Navireo. Nie udało się odkodować hasła", True)
                End If

            Catch ex As Exception

                If Not pSynchAutomat Then blad("Błąd Sfery uruchomienia Navireo", ex, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd Sfery uruchomienia Navireo. Opis błędu: " & ex.Message, True)

                oNav = Nothing
                RetVal = False
            End Try
        Else

            oGT = Nothing
            oSGT = Nothing
            Try
                oGT = New InsERT.GT With {
                    .Produkt = InsERT.ProduktEnum.gtaProduktSubiekt,
                    .Serwer = Myconn.SqlSrv,
                    .Baza = Myconn.SqlBaza,
                    .[Operator] = Myconn.GTUserNazwiskoImie,
                    .OperatorHaslo = Myconn.GTUserHaslo
                }

                ' With Windows authentication no SQL login is set; in mixed mode the SQL login and
                ' password from Myconn are passed on.
                If Myconn.WinAuth Then
                    oGT.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaWindows
                Else
                    oGT.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana
                    oGT.Uzytkownik = Myconn.SqlLogin
                    oGT.UzytkownikHaslo = Myconn.SqlHaslo
                End If

                oSGT = oGT.Uruchom(0, 22)

                If oSGT IsNot Nothing Then
                    ' The started instance runs without a visible window.
                    oSGT.Okno.Widoczne = False


                End If

                If oSGT Is Nothing Then


                    If pSynchAutomat Then
                        LogFL.ZapiszLog("Błąd Nie wybrano podmiotu mającego uruchomioną Sferę GT", True)
                    Else

                        ' The form is shown, brought to the front and made topmost for the
                        ' duration of the error dialog, so the message is not hidden behind other
                        ' windows; TopMost is cleared afterwards.
                        Me.Activate()
                        MyBase.Show()
                        Me.BringToFront()
                        Me.TopMost = True
                        Application.DoEvents()
                        blad("Nie wybrano podmiotu mającego uruchomioną Sferę GT", Nothing, Nothing, Nothing)
                        Me.TopMost = False
                        Application.DoEvents()
                        oSGT = Nothing

                    End If

                    RetVal = False

                End If
            Catch ex As Exception

                If Not pSynchAutomat Then blad("Błąd Sfery uruchomienia Insert GT", ex, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd Sfery uruchomienia Insert GT. Opis błędu: " & ex.Message, True)

                oSGT = Nothing
                RetVal = False
            End Try

        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' Must run with the same Myconn.Navireo value used in SferaStart, because that flag picks
    ''' which object is ended and released. All exceptions are swallowed, so shutdown always
    ''' continues. oGT is not released here.
    ''' </summary>
    Private Sub ZamknijSfera()

        If Myconn.Navireo Then
            Try
                If oNav IsNot Nothing Then oNav.Zakoncz()

                ' A fixed two-second pause after Zakoncz, before the COM reference is released.
                Thread.Sleep(2000)

                ' zwolnienie obiektu
                If oNav IsNot Nothing Then
                    Marshal.ReleaseComObject(oNav)
                    oNav = Nothing
                End If
            Catch ex As Exception
            End Try
        Else

            Try
                If oSGT IsNot Nothing Then oSGT.Zakoncz()

                Thread.Sleep(2000)

                ' zwolnienie obiektu
                If oSGT IsNot Nothing Then
                    Marshal.ReleaseComObject(oSGT)
                    oSGT = Nothing
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds a parenthesised list of document-type codes from the options stored in konfFS.VStr5.
    ''' For example, options {2, 3} give "(131072,131073,131074,131075)". Options without a Case add
    ''' nothing, and an empty selection returns "", so the caller must not append " IN " when the
    ''' result is empty.
    ''' </summary>
    Friend Shared Function WybraneDokumenty() As String
        Dim RetVal As String = ""

        Dim kFlags() As Integer = Wybor_Opcji.Str2Id(konfFS.VStr5)

        For Each iKSeFStatus In kFlags
            Select Case iKSeFStatus
                Case 2 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "131072,131073,131074" 'faktury sprzedaży
                Case 3 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "131075"  'faktury korygujące
                Case 4 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "131076,131077" 'faktury zakupu
                Case 6 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "393216,393217,393218" 'rachunek
                Case 7 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "1376258" 'faktury zaliczkowe
                Case 8 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "720896,720897" 'pz
                Case 9 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "720898" 'pz faktura wewnętrzna
                Case 10 : RetVal &= (If(RetVal.Length > 0, ",", "")) & "2883584" 'żądanie zwrotu vat

            End Select
        Next

        If RetVal.Length > 0 Then RetVal = "(" & RetVal & ")"

        Return RetVal

    End Function

    ''' <summary>
    ''' Builds an "AND ISNULL(field,0) IN (...)" filter from the warehouse list stored for the given
    ''' message type. For example, ids {3, 5} with CzyDodacMagazynKompensat give "AND ISNULL
    ''' (pole,0) IN (3,5,-5)". Any other message type, an empty list, or a list that contains -1
    ''' returns "", which means no filter at all.
    ''' </summary>
    Private Shared Function WybraneMagazyny(pole As String, RodzajWiadomosci As Form1.IdWiadomosciEnum, CzyDodacMagazynKompensat As Boolean) As String
        Dim RetVal As String = ""

        Dim kFlags() As Integer = {}
        Select Case RodzajWiadomosci
            Case Form1.IdWiadomosciEnum.InfoFS : kFlags = Wybor_Opcji.Str2Id(konfFS.VStrL8)
            Case Form1.IdWiadomosciEnum.InfoNal : kFlags = Wybor_Opcji.Str2Id(konfNal.VStrL8)
            Case Form1.IdWiadomosciEnum.WezwanieEmail : kFlags = Wybor_Opcji.Str2Id(konfNal.VStrL9)
        End Select

        For Each iMagID In kFlags
            RetVal &= (If(RetVal.Length > 0, ",", "")) & iMagID.ToString
            ' Hitting -1 discards everything gathered so far and stops, so a -1 anywhere in the
            ' list yields no filter.
            If iMagID = -1 Then RetVal = "" : Exit For
        Next

        ' -5 is appended only to a list that is not empty, so it never creates a filter by itself.
        If RetVal.Length > 0 Then
            If CzyDodacMagazynKompensat Then RetVal &= (If(String.IsNullOrEmpty(RetVal), "", ",")) & ("-5")
        End If

        If RetVal.Length > 0 Then RetVal = "AND ISNULL (" & pole & ",0) IN (" & RetVal & ")"

        Return RetVal

    End Function

    ''' <summary>
    ''' Saves a template and returns whether the SQL batch succeeded. Insert or update depends only
    ''' on IdWzorca: above 0 updates that row, otherwise a new row is inserted. Whatever the
    ''' outcome, the template list is reloaded afterwards.
    ''' </summary>
    Friend Shared Function UpdateTrescWiadomosci(TypWiadomosci As Form1.IdWiadomosciEnum, Temat As String, Tresc As String, TrescPDF As String, _
                                                 Optional Dodaj As Boolean = False, Optional NazwaWzorca As String = "Wzorzec domyślny",
                                                 Optional IdWzorca As Int32 = -1, Optional Domyslny As Boolean = True, _
                                                 Optional TypWezwaniaSGT As Int32 = -1, Optional IloscDniWezw As Integer = 0,
                                                 Optional KontoEmail As Integer = -1, Optional NieLaczDokumentow As Integer = 0,
                                                 Optional NieWysylajZalacznikaDane As Integer = 0, Optional NieWysylajEmail As Integer = 0, Optional SzablonSMSid As Integer = -1) As Boolean


        Dim SQLp(12) As SqlParameter

        Dim RetVal As Boolean
        Dim Komenda As String = ""

        ' When no id is given and Dodaj is False, the current default template of this type is
        ' looked up, so saving without an id overwrites it. If no default exists, IdWzorca stays
        ' negative and an insert follows.
        If IdWzorca < 0 And Dodaj = False Then
            sql_Select_Value(Myconn.SqlConn, True, IdWzorca, "SELECT htm_Id FROM [dbo].[ralsaza_EmailHTMLNal] WHERE [htm_TypW]=" & CStr(CInt(TypWiadomosci)) & " AND [htm_Domyslny]=1", "htm_id", Nothing, Nothing, 1500, Nothing)
        End If

        ' Text values are cut to their column limits before binding (body and PDF text to
        ' MaxDlugoscTresciWiadomosci, subject to 255, name to 50), so an overlong value is
        ' shortened rather than rejected.
        SQLp(0) = New SqlParameter("@INFO", Strings.Left(Tresc, MaxDlugoscTresciWiadomosci)) With {.SqlDbType = SqlDbType.NText}
        SQLp(1) = New SqlParameter("@TYP", CInt(TypWiadomosci)) With {.SqlDbType = SqlDbType.Int}
        SQLp(2) = New SqlParameter("@TEMAT", Strings.Left(Temat, 255)) With {.SqlDbType = SqlDbType.NVarChar}
        SQLp(3) = New SqlParameter("@NAZWA", Strings.Left(NazwaWzorca, 50)) With {.SqlDbType = SqlDbType.NVarChar}
        SQLp(4) = New SqlParameter("@ID", IdWzorca) With {.SqlDbType = SqlDbType.Int}
        ' A negative reminder type is stored as NULL instead of the number.
        SQLp(5) = New SqlParameter("@WEZ", If(TypWezwaniaSGT < 0, System.DBNull.Value, TypWezwaniaSGT)) With {.SqlDbType = SqlDbType.Int}
        SQLp(6) = New SqlParameter("@INFO2", Strings.Left(TrescPDF, MaxDlugoscTresciWiadomosci)) With {.SqlDbType = SqlDbType.NText}

        SQLp(7) = New SqlParameter("@DNI", IloscDniWezw) With {.SqlDbType = SqlDbType.Int}

        SQLp(8) = New SqlParameter("@KONTO", KontoEmail) With {.SqlDbType = SqlDbType.Int}
        SQLp(9) = New SqlParameter("@NIELACZ", NieLaczDokumentow) With {.SqlDbType = SqlDbType.Int}
        SQLp(10) = New SqlParameter("@NIEZAL", NieWysylajZalacznikaDane) With {.SqlDbType = SqlDbType.Int}
        SQLp(11) = New SqlParameter("@NIEEMAIL", NieWysylajEmail) With {.SqlDbType = SqlDbType.Int}
        SQLp(12) = New SqlParameter("@SMSID", SzablonSMSid) With {.SqlDbType = SqlDbType.Int}

        ' Clearing the default flag on every row of this type first, in the same batch, ensures
        ' the row saved next is the only default of its type.
        If Domyslny Then Komenda &= "UPDATE dbo.[ralsaza_EmailHTMLNal] SET [htm_Domyslny]=0 WHERE [htm_TypW]=@TYP " & NewLine(1)

        If IdWzorca > 0 Then
            Komenda &= "UPDATE dbo.[ralsaza_EmailHTMLNal] SET [htm_TypW]=@TYP, [htm_Dane]=@INFO, [htm_Dane2]=@INFO2, [htm_Temat]=@TEMAT, [htm_Nazwa]=@NAZWA, [htm_Domyslny]=" & (If(Domyslny, "1", "0")) & ", [htm_WezwanieTyp]=@WEZ, [htm_WezwanieDni]=@DNI, [htm_KontoId]=@KONTO, [htm_NieLaczDokumentow]=@NIELACZ, htm_NieWysylajZalDane=@NIEZAL, htm_NieWysylajEmail=@NIEEMAIL, htm_SzablonSMSid=@SMSID  WHERE [htm_Id]=@ID"
        Else
            Komenda &= "INSERT INTO dbo.[ralsaza_EmailHTMLNal] (htm_TypW,htm_Dane,htm_Dane2,htm_Temat,htm_Nazwa,htm_Domyslny,htm_WezwanieTyp,htm_WezwanieDni,htm_KontoId,htm_NieLaczDokumentow,htm_NieWysylajZalDane,htm_NieWysylajEmail,htm_SzablonSMSid) VALUES  (@TYP,@INFO,@INFO2,@TEMAT,@NAZWA," & (If(Domyslny, "1", "0")) & ",@WEZ,@DNI,@KONTO,@NIELACZ,@NIEZAL,@NIEEMAIL,@SMSID)"
        End If

        RetVal = Wspolne_RALSAZA.sql_Exec(Myconn.SqlConn, True, Komenda, Nothing, Nothing, SQLp, 1500)

        If RetVal = False Then

            If Not pSynchAutomat Then blad("Błąd aktualizacji treści wiadomości: " & TypWiadomosci.ToString, Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd aktualizacji treści wiadomości: " & TypWiadomosci.ToString, True)

        End If

        ' Runs even after a failed save, so the loaded list always matches what is in the table.
        ReloadWzorceWysylkiEmail(-1)


        Return RetVal

    End Function

    Private Sub OProgramieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OProgramieToolStripMenuItem.Click


        Dim wersja As New fm_about

        ' The form is closed and disposed as soon as init returns, so nothing of it outlives this
        ' handler.
        wersja.init(False, True)
        wersja.Close()
        wersja.Dispose()

    End Sub

    Private Sub KonfiguracjaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KonfiguracjaToolStripMenuItem.Click
        ' The permission check applies only to users with GTUserId above 1; lower ids open the
        ' configuration without consulting the allowed list in konf.VStrL10. A refused attempt is
        ' logged with the user's name.
        If Myconn.GTUserId > 1 AndAlso SprawdzCzyJestIDSQL(konf.VStrL10, Myconn.GTUserId) = False Then
            Wspolne_RALSAZA.MeTopMost(Me)

            MsgBox("Użytkownik nie ma uprawnień do uruchomienia konfiguracji programu")
            LogFL.ZapiszLog("Próba uruchomienia programu konfiguracji programu bez uprawnień: " & Myconn.GTUserNazwiskoImie, True)
        Else

            Dim konfiguracja As New fm_konfiguracja

            konfiguracja.ShowDialog(Me)
            konfiguracja.Close()
            konfiguracja.Dispose()

            ' Runs after every closing of the configuration dialog, whether or not anything was
            ' changed.
            UstawDGV(False, True)
        End If
    End Sub


End Class
