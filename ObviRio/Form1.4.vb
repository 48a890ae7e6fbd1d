' Seeds default e-mail templates from HTML files in the program's WzoryEmaili folder into
' ralsaza_EmailHTMLNal, and offers default template-selection rules in ralsaza_EmailFSWzr.
' WgrajPlikiWzorcowEmail checks for an existing row before each template insert. Three VBool5
' flags on konfFS, konf and konfMailing gate blocks that each run once. Inside the konf block it
' calls WgrajPlikiWzorcowEmail20_Reguly after the correction templates are loaded, because the
' rule inserts look templates up by type and exact name. Both functions share Myconn and the
' sql_Select and sql_Exec helpers, and report only True or False to the caller.
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Path

Imports MimeKit



Partial Public Class Form1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks the user, then queues one INSERT into ralsaza_EmailFSWzr for each TabNazw template
    ''' whose rule type has no rules yet. It runs them as one batch and reports what was skipped.
    ''' Returns True when the user declines or a select fails, and False only after a caught
    ''' exception.
    ''' </summary>
    Private Function WgrajPlikiWzorcowEmail20_Reguly() As Boolean
        ' Left True on every path except the Catch, so a caller cannot tell a declined prompt from
        ' a finished install.
        Dim ZwrocWartosc As Boolean = True
        Try
            ' Nagtyt first holds the confirmation prompt; after the user agrees it is cleared and
            ' reused to collect the report. The <c>, <b> and <cr> tags follow the same style as
            ' the report lines built below.
            Dim Nagtyt As String = "<c><b>Informacja o domyślnych regułach wysyłki</b><cr><cr>" _
                & "Program umożliwia tworzenia szablonów email wysyłki w oparciu o typy dokumentów<cr>" _
                & "oraz w zależności od państwa kontrahenta.<cr><cr>" _
                & "Zostały przygotowane nowe szablony do wysyłki Email Korekt sprzedaży (w których prosi się o ich potwierdzenie).<cr><cr>" _
                & "Zalecane jest dodanie następujących reguł wysyłki:<cr></c>" _
                & "1. W przypadku korekt sprzedaży, będą wysyłane osobnym mailem z prośbą o potwierdzenie otrzymania" _
                & "<cr>2. Szablony E-mail Faktur i Korekt Faktur wysyłane do kontrahenta polskiego będą po polsku (domyślnie), a" _
                & "<cr>    w przypadku wysyłki do kontrahenta zagranicznego po angielsku" _
                & "<cr>3. W przypadku wysyłki informacji o należnościach będą wysyłane po polsku do kontrahenta polskiego" _
                & "<cr>    oraz po angielsku do kontrahentów zagranicznych" _
                & "<cr>4. W przypadku wysyłki wezwań do zapłaty będą wysyłane po polsku do kontrahenta polskiego" _
                & "<cr>    oraz po angielsku do kontrahentów zagranicznych" _
                & "<cr><cr><cr><c><b>Czy wgrać powyższe reguły ?"

            If JR.Utils.GUI.Forms.FlexibleMessageBox.Show(Nagtyt, "Reguły wysyłki", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                ' Two snapshots: every template (id, type, name) and every existing rule (type,
                ' template id). Each is read once, and the inserts queued below never update
                ' MyRegulyWzorcowe.
                Dim MyWzorcowe, MyRegulyWzorcowe As New DataTable
                Dim MySql As String
                ' Both selects must succeed. AndAlso skips the rule read when the template read
                ' fails, and in that case nothing is inserted, reported or recalculated.
                If sql_Select(Myconn.SqlConn, True, MyWzorcowe, "SELECT htm_Id, htm_TypW, htm_Nazwa FROM [dbo].[ralsaza_EmailHTMLNal]", Nothing, Nothing, 1500, Nothing) AndAlso _
                   sql_Select(Myconn.SqlConn, True, MyRegulyWzorcowe, "SELECT wze_TypW, wze_IdWz FROM [dbo].[ralsaza_EmailFSWzr]", Nothing, Nothing, 1500, Nothing) Then

                    'Wgrywamy reguły tylko jeśli dla danego typu jeszcze żadne reguły nie zostały dodane
                    Dim TabNazw As String() = {"Wzorzec ogólny Korekty Sprzedaży", "Wzorzec ogólny Korekty Sprzedaży Angielski", "Wzorzec domyślny Angielski", "Wzorzec domyślny - Ponaglenie 1 Angielski", "Wzorzec ogólny Angielski"}
                    ' Per-rule status: 0 means no template with the expected type and name was
                    ' found, 1 means an INSERT was queued, and 2 means rules of that type already
                    ' exist. The values left after the loop decide which 'not found' lines are
                    ' added.
                    Dim WgrajRegFSEN, WgrajRegKFSPL, WgrajRegKFSEN, WgrajRegINEN, WgrajRegWEN As Integer
                    Dim CzyJestReguła As Boolean
                    ' MySql collects the whole INSERT batch; if it is still empty after the loop,
                    ' nothing is executed.
                    MySql = ""
                    WgrajRegFSEN = 0 : WgrajRegKFSPL = 0 : WgrajRegKFSEN = 0 : WgrajRegINEN = 0 : WgrajRegWEN = 0
                    ' Clears the prompt text so that from here on Nagtyt gathers only report
                    ' lines.
                    Nagtyt = ""

                    ' Each template row is tested against all five branches. The TabNazw names
                    ' differ, so a row matches at most one branch. Two rows with the same type and
                    ' name would each queue an INSERT, because the rule snapshot is not refreshed.
                    For Each MyKrotka As DataRow In MyWzorcowe.Rows
                        ' FS EN: a type 1 template named TabNazw(4) gets a rule with wze_TypW 101,
                        ' unless some existing rule already has 101.
                        If MyKrotka("htm_TypW") = 1 AndAlso StrComp(MyKrotka("htm_nazwa"), TabNazw(4)) = 0 Then ' FS EN reguła
                            CzyJestReguła = False
                            ' Any rule with this wze_TypW blocks the install, whatever template it
                            ' points to. The loop has no early exit, so it scans the whole rule
                            ' table.
                            For Each MyReguła As DataRow In MyRegulyWzorcowe.Rows
                                If MyReguła("wze_TypW") = 101 Then CzyJestReguła = True
                            Next
                            If Not CzyJestReguła Then
                                ' Only the template id comes from the row; the other column values
                                ' are literals. Each statement ends with NewLine(1), so the batch
                                ' holds one statement per line.
                                MySql = MySql + "INSERT INTO [dbo].[ralsaza_EmailFSWzr] (wze_TypW, wze_IdWz, wze_MagId, wze_KhCecha, wze_KatId, wze_Waluta, wze_htmId, wze_KrajId, wze_DokDefiniowalnyId) VALUES (101,-1,-1,-1,-1,''," & MyKrotka("htm_id").ToString() & ",0,0) " & NewLine(1)
                                WgrajRegFSEN = 1
                            Else
                                ' Adds a report line only; nothing is queued for this rule.
                                Nagtyt = Nagtyt & "Występują już reguły wyboru wzorców dla Faktur Sprzedaży.<cr>" & _
                                              "       Nie można zainstalować reguł domyślnych dla FS EN" & NewLine(1)
                                WgrajRegFSEN = 2
                            End If
                        End If
                        ' KFS PL and KFS EN both test wze_TypW 107 against the snapshot taken
                        ' before either insert. With no earlier 107 rules, both are queued in the
                        ' same run. They differ only in wze_KrajId: 1 here and 0 for the English
                        ' one.
                        If MyKrotka("htm_TypW") = 1 AndAlso StrComp(MyKrotka("htm_nazwa"), TabNazw(0)) = 0 Then  'KFS PL reguła
                            CzyJestReguła = False
                            For Each MyReguła As DataRow In MyRegulyWzorcowe.Rows
                                If MyReguła("wze_TypW") = 107 Then CzyJestReguła = True
                            Next
                            If Not CzyJestReguła Then
                                MySql = MySql + "INSERT INTO [dbo].[ralsaza_EmailFSWzr] (wze_TypW, wze_IdWz, wze_MagId, wze_KhCecha, wze_KatId, wze_Waluta, wze_htmId, wze_KrajId, wze_DokDefiniowalnyId) VALUES (107,-1,-1,-1,-1,''," & MyKrotka("htm_id").ToString() & ",1,0) " & NewLine(1)
                                WgrajRegKFSPL = 1
                            Else
                                Nagtyt = Nagtyt & "Występują już reguły wyboru wzorców dla Korekt Sprzedaży.<cr>" & _
                                              "       Nie można zainstalować reguł domyślnych dla KFS PL" & NewLine(1)
                                WgrajRegKFSPL = 2
                            End If
                        End If
                        ' Same rule type as KFS PL, so when 107 rules already exist, both KFS
                        ' branches report and set status 2.
                        If MyKrotka("htm_TypW") = 1 AndAlso StrComp(MyKrotka("htm_nazwa"), TabNazw(1)) = 0 Then 'KFS EN
                            CzyJestReguła = False
                            For Each MyReguła As DataRow In MyRegulyWzorcowe.Rows
                                If MyReguła("wze_TypW") = 107 Then CzyJestReguła = True
                            Next
                            If Not CzyJestReguła Then
                                MySql = MySql + "INSERT INTO [dbo].[ralsaza_EmailFSWzr] (wze_TypW, wze_IdWz, wze_MagId, wze_KhCecha, wze_KatId, wze_Waluta, wze_htmId, wze_KrajId, wze_DokDefiniowalnyId) VALUES (107,-1,-1,-1,-1,''," & MyKrotka("htm_id").ToString() & ",0,0) " & NewLine(1)
                                WgrajRegKFSEN = 1
                            Else
                                Nagtyt = Nagtyt & "Występują już reguły wyboru wzorców dla Korekt Sprzedaży.<cr>" & _
                                              "       Nie można zainstalować reguł domyślnych dla KFS Angielskie" & NewLine(1)
                                WgrajRegKFSEN = 2
                            End If
                        End If
                        ' Template type 2 maps to rule type -2, and template type 3 (below) maps
                        ' to -3. Type 1 templates use the positive 101 and 107 instead.
                        If MyKrotka("htm_TypW") = 2 AndAlso StrComp(MyKrotka("htm_nazwa"), TabNazw(2)) = 0 Then ''IN EN
                            CzyJestReguła = False
                            For Each MyReguła As DataRow In MyRegulyWzorcowe.Rows
                                If MyReguła("wze_TypW") = -2 Then CzyJestReguła = True
                            Next
                            If Not CzyJestReguła Then
                                MySql = MySql + "INSERT INTO [dbo].[ralsaza_EmailFSWzr] (wze_TypW, wze_IdWz, wze_MagId, wze_KhCecha, wze_KatId, wze_Waluta, wze_htmId, wze_KrajId, wze_DokDefiniowalnyId) VALUES (-2,-1,-1,-1,-1,''," & MyKrotka("htm_id").ToString() & ",0,0) " & NewLine(1)
                                WgrajRegINEN = 1
                            Else
                                Nagtyt = Nagtyt & "Występują już reguły wyboru wzorców dla Wysyłki Informacji o Należnościach.<cr>" & _
                                             "       Nie można zainstalować reguł domyślnych dla wysyłki informacji o należnościach po angliesku" & NewLine(1)
                                WgrajRegINEN = 2
                            End If
                        End If
                        ' WEZ EN: a type 3 template named TabNazw(3) gets a -3 rule when no -3
                        ' rule exists.
                        If MyKrotka("htm_TypW") = 3 AndAlso StrComp(MyKrotka("htm_nazwa"), TabNazw(3)) = 0 Then '' WEZ EN
                            CzyJestReguła = False
                            For Each MyReguła As DataRow In MyRegulyWzorcowe.Rows
                                If MyReguła("wze_TypW") = -3 Then CzyJestReguła = True
                            Next
                            If Not CzyJestReguła Then
                                MySql = MySql + "INSERT INTO [dbo].[ralsaza_EmailFSWzr] (wze_TypW, wze_IdWz, wze_MagId, wze_KhCecha, wze_KatId, wze_Waluta, wze_htmId, wze_KrajId, wze_DokDefiniowalnyId) VALUES (-3,-1,-1,-1,-1,''," & MyKrotka("htm_id").ToString() & ",0,0) " & NewLine(1)
                                WgrajRegWEN = 1
                            Else
                                Nagtyt = Nagtyt & "Występują już reguły wyboru wzorców dla Wezwań do zapłaty.<cr>" & _
                                             "       Nie można zainstalować reguł domyślnych dla wysyłki wezwań do zapłaty po angliesku" & NewLine(1)
                                WgrajRegWEN = 2
                            End If
                        End If
                    Next

                    ' Only a status still at 0 yields a 'not found' line. Status 2 already added
                    ' its own message inside the loop, and status 1 adds none. Example: if only
                    ' the English dunning template is missing, WgrajRegWEN stays 0 and just the
                    ' last of these lines is added.
                    If WgrajRegFSEN = 0 Then Nagtyt = Nagtyt & "Nie znaleziono domyślnego wzorca Faktury sprzedaży po angielsku. Nie zainstalowano reguł<cr>"
                    If WgrajRegKFSPL = 0 Then Nagtyt = Nagtyt & "Nie znaleziono domyślnego wzorca Korekty sprzedaży. Nie zainstalowano reguł<cr>"
                    If WgrajRegKFSEN = 0 Then Nagtyt = Nagtyt & "Nie znaleziono domyślnego wzorca Korekty sprzedaży po angielsku. Nie zainstalowano reguł<cr>"
                    If WgrajRegINEN = 0 Then Nagtyt = Nagtyt & "Nie znaleziono domyślnego wzorca Informacji o Należnościach po angielsku. Nie zainstalowano reguł<cr>"
                    If WgrajRegWEN = 0 Then Nagtyt = Nagtyt & "Nie znaleziono domyślnego wzorca Wezwania do zapłaty po angielsku. Nie zainstalowano reguł<cr>"

                    ' All queued inserts run as one sql_Exec call, and AndAlso skips the call when
                    ' MySql is empty. A failure adds one error line but leaves the return value
                    ' True.
                    If Not String.IsNullOrEmpty(MySql) AndAlso Not sql_Exec(Myconn.SqlConn, True, MySql, Nothing, Nothing, Nothing, 1500) Then
                        Nagtyt = Nagtyt & "<cr><b>Wystąpił błąd dodawania reguł domyślnych</b><cr>"
                    End If

                    ' The second dialog appears only when something was skipped, missing or
                    ' failed; a full success shows nothing more.
                    If Not String.IsNullOrEmpty(Nagtyt) Then
                        JR.Utils.GUI.Forms.FlexibleMessageBox.Show(Nagtyt, "Reguły wysyłki", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                    ' Runs whenever both selects succeeded, even if nothing was queued or the
                    ' batch failed.
                    PrzeliczKolejnosc(True, Nothing)
                End If
            End If

        Catch ex As Exception
            ' Any exception lands here, including one from a message box or from reading a row
            ' value, and no message is shown.
            ZwrocWartosc = False
        End Try
        Return ZwrocWartosc
    End Function

    ''' <summary>
    ''' Seeds the default e-mail templates into ralsaza_EmailHTMLNal from the HTML files in the
    ''' WzoryEmaili folder. Each template is loaded only when no matching row exists, its file
    ''' exists and its body is not empty, so repeated runs do not duplicate templates. Returns False
    ''' only when an exception is caught.
    ''' </summary>
    Private Function WgrajPlikiWzorcowEmail() As Boolean
        ' Only the Catch sets False; failed selects, missing files and empty bodies all leave it
        ' True.
        Dim ZwrocWartosc As Boolean = True
        Try
            Dim sciezka, sciezkaT, PlikTresci, PlikTemat As String
            ' Rekordy is reused by every select below. Each Rows.Count = 0 test relies on
            ' sql_Select leaving only that query's rows in it.
            Dim Rekordy As New DataTable
            ' Every template file is looked up in the WzoryEmaili subfolder of StartowyDir.
            ' Combine is Path.Combine, brought in by the System.IO.Path import.
            sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaFS.html")
            ' The base Polish templates are guarded by type alone. Any existing row with htm_TypW
            ' 1 blocks this insert whatever its name, so a user-made template of that type also
            ' prevents seeding.
            If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 1.ToString, Nothing, Nothing, 1500, Nothing) Then
                ' An insert needs three things: no row found, the file present and, on the next
                ' check, a non-empty body. A failed select, a missing file or an empty read is
                ' skipped without any message.
                If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                    PlikTresci = ReadFiletxt(sciezka)
                    If Not String.IsNullOrEmpty(PlikTresci) Then
                        ' The existence check prevents duplicates only if the type that
                        ' UpdateTrescWiadomosci writes for IdWiadomosciEnum.InfoFS equals the
                        ' htm_TypW tested above. The same pairing holds for InfoNal with 2,
                        ' Mailing with 5 and WezwanieEmail with 3 below.
                        UpdateTrescWiadomosci(IdWiadomosciEnum.InfoFS, "Informacja o wystawionych dokumentach sprzedaży dla firmy {FirmaNazwa} o nr {DokNr}", _
                                              PlikTresci, "", False, "Wzorzec domyślny", -1, True, -1, 0, -1, 0, 0, 0, -1)
                    End If

                End If
            End If
            sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaNaleznosci.html")
            If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 2.ToString, Nothing, Nothing, 1500, Nothing) Then
                If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                    PlikTresci = ReadFiletxt(sciezka)
                    If Not String.IsNullOrEmpty(PlikTresci) Then
                        UpdateTrescWiadomosci(IdWiadomosciEnum.InfoNal, "Informacja o zobowiązaniach firmy {FirmaNazwa}", _
                                              PlikTresci, "", False, "Wzorzec domyślny", -1, True, -1, 0, -1, 0, 0, 0, -1)
                    End If
                End If
            End If

            sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaRodoPrzetwarzanieDanych.html")
            ' The RODO template is tested by htm_TypW 5 and saved through
            ' IdWiadomosciEnum.Mailing. Its ninth argument is 104, where the base InfoFS and
            ' InfoNal templates pass -1.
            If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 5.ToString, Nothing, Nothing, 1500, Nothing) Then
                If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                    PlikTresci = ReadFiletxt(sciezka)
                    If Not String.IsNullOrEmpty(PlikTresci) Then
                        UpdateTrescWiadomosci(IdWiadomosciEnum.Mailing, "Informacja o przetwarzaniu danych osobowych przez {PodmiotNazwa}", _
                                              PlikTresci, "", True, "Informacja RODO przetwarzanie danych osobowych", -1, True, 104, 0, -1, 0, 0, 0, -1)
                    End If
                End If
            End If

            sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_Email_1.html")
            sciezkaT = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_TrescDokumentu_1.html")
            ' Dunning templates are guarded per level by htm_WezwanieTyp together with htm_TypW 3,
            ' so levels 1, 2 and 3 are seeded independently of each other.
            If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_WezwanieTyp]=1 AND [htm_TypW]=" & 3.ToString, Nothing, Nothing, 1500, Nothing) Then
                ' A dunning level needs both the e-mail file and the document-body file; if either
                ' is missing, that level is skipped.
                If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) AndAlso File.Exists(sciezkaT) Then
                    PlikTresci = "" : PlikTemat = ""
                    ' The blanking on the previous line is overwritten at once. PlikTemat may
                    ' still come back empty, because only PlikTresci is tested.
                    PlikTresci = ReadFiletxt(sciezka) : PlikTemat = ReadFiletxt(sciezkaT)
                    If Not String.IsNullOrEmpty(PlikTresci) Then
                        ' The ninth argument repeats the level from the WHERE clause (1 here, 2
                        ' and 3 in the next two blocks). The tenth goes 21, 40 and 60 across those
                        ' levels.
                        UpdateTrescWiadomosci(IdWiadomosciEnum.WezwanieEmail, "Wezwanie do zapłaty dla firmy {FirmaNazwa}", _
                                              PlikTresci, PlikTemat, True, "Wzorzec domyślny (poziom 1)", -1, True, 1, 21, -1, 0, 0, 0, -1)
                    End If
                End If
            End If

            sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_Email_2.html")
            sciezkaT = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_TrescDokumentu_2.html")
            ' Level 2 passes False as the eighth argument where level 1 passed True; otherwise it
            ' follows the level 1 pattern.
            If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_WezwanieTyp]=2 AND [htm_TypW]=" & 3.ToString, Nothing, Nothing, 1500, Nothing) Then
                If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) AndAlso File.Exists(sciezkaT) Then
                    PlikTresci = "" : PlikTemat = ""
                    PlikTresci = ReadFiletxt(sciezka) : PlikTemat = ReadFiletxt(sciezkaT)
                    If Not String.IsNullOrEmpty(PlikTresci) Then
                        UpdateTrescWiadomosci(IdWiadomosciEnum.WezwanieEmail, "Wezwanie do zapłaty dla firmy {FirmaNazwa}", _
                                              PlikTresci, PlikTemat, True, "Wezwanie do zapłaty (poziom 2)", -1, False, 2, 40, -1, 0, 0, 0, -1)
                    End If
                End If
            End If

            sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_Email_3.html")
            sciezkaT = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_TrescDokumentu_3.html")
            If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_WezwanieTyp]=3 AND [htm_TypW]=" & 3.ToString, Nothing, Nothing, 1500, Nothing) Then
                If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) AndAlso File.Exists(sciezkaT) Then
                    PlikTresci = "" : PlikTemat = ""
                    PlikTresci = ReadFiletxt(sciezka) : PlikTemat = ReadFiletxt(sciezkaT)
                    If Not String.IsNullOrEmpty(PlikTresci) Then
                        UpdateTrescWiadomosci(IdWiadomosciEnum.WezwanieEmail, "Przedsądowe wezwanie do zapłaty dla firmy {FirmaNazwa}", _
                                              PlikTresci, PlikTemat, True, "Wezwanie do zapłaty (poziom 3), przedsądowe", -1, False, 3, 60, -1, 0, 0, 0, -1)
                    End If
                End If
            End If


            ' konfFS.VBool5 gates a block that runs once. Inside it, each English template is
            ' guarded by type plus exact name, quoted through str2sqlQuot, so it can sit beside
            ' the Polish template of the same type.
            If Not konfFS.VBool5 Then
                'Dodanie wzorca EN dla Informacji o FS
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaFS_EN.html")
                ' The name 'Wzorzec ogólny Angielski' must match TabNazw(4) in
                ' WgrajPlikiWzorcowEmail20_Reguly, which finds this template by that string to
                ' build the FS EN rule.
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 1.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Wzorzec ogólny Angielski", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                        PlikTresci = ReadFiletxt(sciezka)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.InfoFS, "Information about issued documents To {FirmaNazwa} nr {DokNr}", _
                                                  PlikTresci, "", True, "Wzorzec ogólny Angielski", -1, False, -1, 0, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If

                'Dodanie wzorca EN dla Informacji o Należnościach 
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaNaleznosci_EN.html")
                ' The name must match TabNazw(2), which the IN EN rule uses to find this template.
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 2.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Wzorzec domyślny Angielski", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                        PlikTresci = ReadFiletxt(sciezka)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.InfoNal, "Information about outstanding invoices company {FirmaNazwa}", _
                                                  PlikTresci, "", True, "Wzorzec domyślny Angielski", -1, False, -1, 0, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If


                'Dodanie wezwań poziomu 1 po angielsku
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_Email_1EN.html")
                sciezkaT = Combine(Combine(StartowyDir, "WzoryEmaili"), "WezwanieDoZaplaty_TrescDokumentu_1EN.html")
                ' The name must match TabNazw(3) for the WEZ EN rule. Because the name is added to
                ' the level 1 filter, the Polish level 1 template does not block this insert.
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_WezwanieTyp]=1 And [htm_TypW]=" & 3.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Wzorzec domyślny - Ponaglenie 1 Angielski", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) AndAlso File.Exists(sciezkaT) Then
                        PlikTresci = "" : PlikTemat = ""
                        PlikTresci = ReadFiletxt(sciezka) : PlikTemat = ReadFiletxt(sciezkaT)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.WezwanieEmail, "Request for payment to {FirmaNazwa}", _
                                                  PlikTresci, PlikTemat, True, "Wzorzec domyślny - Ponaglenie 1 Angielski", -1, False, 1, 21, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If
                ' The flag is set and saved even when files were missing or bodies empty, so
                ' templates skipped on this run are never retried by this block. An exception
                ' before this line leaves the flag unset, and the next call repeats the block; the
                ' name checks then stop duplicates.
                konfFS.VBool5 = True
                konfFS.WriteConfig(Nothing, Nothing)
            End If

            ' The rule installer called in this block also looks for the English templates seeded
            ' in the konfFS block, whether on this run or an earlier one.
            If Not konf.VBool5 Then
                'Dodanie wzorca Korektyt sprzedazy zwykła i angielską
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaKFS.html")
                ' The names here and in the next select must match TabNazw(0) and TabNazw(1),
                ' which the KFS PL and KFS EN rules use.
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 1.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Wzorzec ogólny Korekty Sprzedaży", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                        PlikTresci = ReadFiletxt(sciezka)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.InfoFS, "Informacja o wystawionych korektach sprzedaży dla firmy {FirmaNazwa} o nr {DokNr}", _
                                                  PlikTresci, "", True, "Wzorzec ogólny Korekty Sprzedaży", -1, False, -1, 0, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaKFS_EN.html")
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 1.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Wzorzec ogólny Korekty Sprzedaży Angielski", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                        PlikTresci = ReadFiletxt(sciezka)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.InfoFS, "Information about issued Invoice Correction documents To {FirmaNazwa} nr {DokNr}", _
                                                  PlikTresci, "", True, "Wzorzec ogólny Korekty Sprzedaży Angielski", -1, False, -1, 0, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If
                ' Called after both correction templates are inserted, so their ids can be found.
                ' Its result is ignored, and konf.VBool5 is set next even if the user answered No,
                ' so the prompt is not offered again.
                WgrajPlikiWzorcowEmail20_Reguly()
                konf.VBool5 = True
                konf.WriteConfig(Nothing, Nothing)
            End If
            ' A third independent one-time block. It seeds two InfoNal reminder templates guarded
            ' by name, so they coexist with the base InfoNal template that was guarded by type.
            If Not konfMailing.VBool5 Then
                'Dodanie Przypomnień o nadchodzących płatnościach
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaNalPrzypomnienie.html")
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 2.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Informacja o nadchodzących płatnościach", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                        PlikTresci = ReadFiletxt(sciezka)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.InfoNal, "Przypomnienie o zbliżających się płatnościach dla {PodmiotNazwa}", _
                                                  PlikTresci, "", True, "Informacja o nadchodzących płatnościach", -1, False, -1, 0, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If
                sciezka = Combine(Combine(StartowyDir, "WzoryEmaili"), "InformacjaNalPrzypomnienie_EN.html")
                If sql_Select(Myconn.SqlConn, True, Rekordy, "SELECT * FROM dbo.ralsaza_EmailHTMLNal WHERE [htm_TypW]=" & 2.ToString & " AND [htm_Nazwa]=" & str2sqlQuot("Informacja o nadchodzących płatnościach Angielski", False), Nothing, Nothing, 1500, Nothing) Then
                    If Rekordy.Rows.Count = 0 AndAlso File.Exists(sciezka) Then
                        PlikTresci = ReadFiletxt(sciezka)
                        If Not String.IsNullOrEmpty(PlikTresci) Then
                            UpdateTrescWiadomosci(IdWiadomosciEnum.InfoNal, "Information about upcoming payments for {PodmiotNazwa}", _
                                                  PlikTresci, "", True, "Informacja o nadchodzących płatnościach Angielski", -1, False, -1, 0, -1, 0, 0, 0, -1)
                        End If
                    End If
                End If
                ' Same pattern as the other two flags: set and saved whether or not the inserts
                ' happened.
                konfMailing.VBool5 = True
                konfMailing.WriteConfig(Nothing, Nothing)
            End If

        Catch ex As Exception
            ZwrocWartosc = False
        End Try
        Return ZwrocWartosc
    End Function
End Class
