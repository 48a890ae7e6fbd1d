Imports ObviRio.Wspolne_RALSAZA

Partial Public Class fm_konfiguracja
    ''' <summary>A {…} tag that the e-mail templates may use, with its Polish description.</summary>
    Public Structure STag
        ''' <summary>
        ''' Holds the tag with its braces, for example "{PodmiotNazwa}", exactly as LoadTags adds
        ''' it.
        ''' </summary>
        Public Nazwa As String
        Public Opis As String
    End Structure

    ''' <summary>
    ''' Fills TagLista with the tags that Form1.PodmienPodmiot and Form1.PodmienFirma replace. The
    ''' list is cleared first, so every call leaves one copy of each tag.
    ''' </summary>
    Private Sub LoadTags()
        TagLista.Clear()
        ' The sending-company tags come first, then the date tags, the logged-in user and the
        ' recipient tags, and TagLista keeps this order of adding.
        TagLista.Add(NewTag("{PodmiotNazwa}", "Pełna nazwa firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotAdres}", "Adres firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotMiasto}", "Miejscowość firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotKodP}", "Kod pocztowy firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotNIP}", "NIP firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotREGON}", "REGON firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotTel}", "Telefon firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotEmail}", "E-mail firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotWWW}", "Strona WWW firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotNumerRejestrowy}", "Numer rejestrowy (KRS) firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotOrganRejestrowy}", "Organ rejestrowy firmy wysyłającej"))
        TagLista.Add(NewTag("{PodmiotNrRachunku}", "Numer rachunku bankowego"))
        TagLista.Add(NewTag("{PodmiotBank}", "Nazwa banku"))
        ' Each date has a whole-value tag plus separate day, month and year tags, so
        ' {DataWysylkiYYYY} carries only the year part.
        TagLista.Add(NewTag("{DataWysylki}", "Data wysyłki"))
        TagLista.Add(NewTag("{DataWysylkiDD}", "Dzień wysyłki"))
        TagLista.Add(NewTag("{DataWysylkiMM}", "Miesiąc wysyłki"))
        TagLista.Add(NewTag("{DataWysylkiYYYY}", "Rok wysyłki"))
        ' Unlike the sending and issue dates, the current date has no day, month or year variants.
        TagLista.Add(NewTag("{AktualnaData}", "Bieżąca data"))
        TagLista.Add(NewTag("{DataWystawienia}", "Data wystawienia"))
        TagLista.Add(NewTag("{DataWystawieniaDD}", "Dzień wystawienia"))
        TagLista.Add(NewTag("{DataWystawieniaMM}", "Miesiąc wystawienia"))
        TagLista.Add(NewTag("{DataWystawieniaYYYY}", "Rok wystawienia"))
        TagLista.Add(NewTag("{OsobaZalogowana}", "Imię i nazwisko zalogowanego użytkownika"))
        TagLista.Add(NewTag("{FirmaNazwa}", "Nazwa kontrahenta"))
        ' This tag name contains the non-ASCII letter ł, unlike every other name in the list.
        TagLista.Add(NewTag("{FirmaNazwaPełna}", "Pełna nazwa kontrahenta"))
        TagLista.Add(NewTag("{FirmaAdres}", "Adres kontrahenta"))
        TagLista.Add(NewTag("{FirmaMiasto}", "Miejscowość kontrahenta"))
        TagLista.Add(NewTag("{FirmaKodP}", "Kod pocztowy kontrahenta"))
        TagLista.Add(NewTag("{FirmaNIP}", "NIP kontrahenta"))
        TagLista.Add(NewTag("{FirmaPowitanie}", "Powitanie kontrahenta"))
        TagLista.Add(NewTag("{FirmaKredyt}", "Limit kredytu kupieckiego kontrahenta"))
        TagLista.Add(NewTag("{FirmaPozostalyKredyt}", "Pozostały kredyt kupiecki kontrahenta"))
    End Sub

    ''' <summary>
    ''' Reloads the e-mail accounts (rows of ralsaza_konfiguracja with id above 99 and the marker
    ''' 1974) into dgvEmail and offers them in the account links of each tab. A link that already
    ''' has a choice keeps it; otherwise the saved account is chosen. "(konto domyślne)" is the
    ''' default account (-1).
    ''' </summary>
    Private Sub ReloadKontaEmail()
        Dim dt As New DataTable
        ' On a failed read the method leaves, so the grid, DTEmailKonfg and the combos keep their
        ' old contents. ISNULL turns a missing address into an empty string rather than DBNull.
        ' The aliases become the column names that the code below refers to, so renaming one
        ' breaks those lines.
        If Not sql_Select(Form1.Myconn.SqlConn, True, dt, "SELECT konf_id, konf_konfId, konf_bool1 AS Domyslne, ISNULL(konf_str1,'') AS Email, konf_str4 AS Serwer, konf_int2 AS Port, konf_str2 AS Login FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=@prgId AND konf_konfId>99 AND konf_int1=1974 ORDER BY konf_konfId", "Błąd odczytu kont E-mail", Nothing, 1500, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@prgId", CInt(KontoEmailKonfiguracja.Grupa.WysylkaZakupy))}) Then Exit Sub
        ' bt_zapisz_Click reads this field and refuses to save when it has no rows.
        DTEmailKonfg = dt
        dgvEmail.DataSource = DTEmailKonfg
        ' The column lookups run only when binding produced columns. Login keeps its default
        ' header and visibility.
        If dgvEmail.Columns.Count > 0 Then
            dgvEmail.Columns("konf_id").Visible = False
            dgvEmail.Columns("konf_konfId").Visible = False
            dgvEmail.Columns("Domyslne").HeaderText = "Domyślne"
            dgvEmail.Columns("Domyslne").FillWeight = 40
            dgvEmail.Columns("Email").HeaderText = "Adres E-mail"
            dgvEmail.Columns("Serwer").HeaderText = "Serwer SMTP"
            dgvEmail.Columns("Port").FillWeight = 30
        End If

        ' These three arrays are parallel, so index i must name the same tab's link, combo and
        ' saved slot in each one.
        Dim Linki() As LinkLabel = {lk_FS_Email, lk_Nal_Email, lk_Wez_Email, lk_Mail_Email}
        Dim Cmb() As ComboMenuBox = {CmbFSEmail, CmbNalEmail, CmbWezEmail, CmbMailEmail}
        ' These are the slots that bt_zapisz_Click fills from the same combos: konf.VInt1,
        ' konfNal.VInt3, konf.VInt6 and konfMailing.VInt1.
        Dim Zapisane() As Integer = {Form1.konf.VInt1, Form1.konfNal.VInt3, Form1.konf.VInt6, Form1.konfMailing.VInt1}
        For i As Integer = 0 To Cmb.Length - 1
            ' The choice is read before CzyscWybor wipes it. If the user has picked account 101,
            ' 101 stays chosen. If the combo is still waiting for a choice, the saved id is used
            ' instead.
            Dim Wybor As Integer = If(Cmb(i).CzekaNaWybor, Zapisane(i), Cmb(i).WybraneId)
            Cmb(i).CzyscWybor()
            ' Accounts are offered only when Init returns True, with konf_konfId as the id and
            ' Email as the shown text.
            If Cmb(i).Init(Linki(i), True, "(konto domyślne)", False, "(brak)", False) Then Cmb(i).Dodaj(DTEmailKonfg, "konf_konfId", "Email", Wybor)
        Next
    End Sub
End Class
