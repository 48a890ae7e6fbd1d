Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The configuration window and its template editors, driven through their own handlers with the
''' form shown non-modally. Friend/Private members are reached by reflection.
''' </summary>
Public Class ConfigTests
    ''' <summary>
    ''' Covers public and non-public, instance and shared members, so the helpers reach Friend and
    ''' Private controls and fields of the forms as well as Shared members of Form1 and
    ''' fm_konfiguracja.
    ''' </summary>
    Private Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>
    ''' Reads a property or field by name. Given a Type, it reads a Shared member with no instance;
    ''' given an object, it reads that object's member. Each class is searched from the most derived
    ''' upward, so a member declared on a base form is still found, and a property wins over a field
    ''' of the same name in the same class. The result is Object, so callers use it late-bound
    ''' (.ZaznaczID, .Text, .Checked).
    ''' </summary>
    Private Shared Function Pole(o As Object, Nazwa As String) As Object
        Dim t As Type = If(TypeOf o Is Type, DirectCast(o, Type), o.GetType)
        Dim inst As Object = If(TypeOf o Is Type, Nothing, o)
        While t IsNot Nothing
            Dim p = t.GetProperty(Nazwa, F Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(inst)
            Dim fl = t.GetField(Nazwa, F Or BindingFlags.DeclaredOnly)
            If fl IsNot Nothing Then Return fl.GetValue(inst)
            t = t.BaseType
        End While
        ' Reached only when no class in the chain declares the name.
        Throw New MissingMemberException(Nazwa)
    End Function

    ''' <summary>
    ''' Invokes a method by name, with the same Type-or-instance convention as Pole. It walks up to
    ''' the first class that declares the name and passes Arg unchanged, so handlers get (Nothing,
    ''' EventArgs.Empty). It returns the method's result, or Nothing for a Sub.
    ''' </summary>
    Private Shared Function Wywolaj(o As Object, Nazwa As String, ParamArray Arg() As Object) As Object
        Dim t As Type = If(TypeOf o Is Type, DirectCast(o, Type), o.GetType)
        While t.GetMethod(Nazwa, F Or BindingFlags.DeclaredOnly) Is Nothing
            t = t.BaseType
        End While
        Return t.GetMethod(Nazwa, F Or BindingFlags.DeclaredOnly).Invoke(If(TypeOf o Is Type, Nothing, o), Arg)
    End Function

    Private Shared Sub Przygotuj()
        ' Every database test calls this before touching forms or tables.
        TestDb.Przygotuj()
    End Sub

    Private Shared ReadOnly PortSmtp As Integer = CInt(If(Environment.GetEnvironmentVariable("OBVIRIO_SMTP_PORT"), "2525"))

    ''' <summary>
    ''' Drives a dialog that a job shows modally: once an open form of type T has been seen shown
    ''' on two ticks of a timer inside a modal loop, Akcja runs on it there. Load, showing and
    ''' activating the dialog let the timer tick too (DoEvents, a progress window), before the
    ''' dialog's loop has started.
    ''' </summary>
    Friend Shared Sub GdyOtwarty(Of T As Form)(Akcja As Action(Of T))
        ' Counts consecutive ticks that found a qualifying dialog. Any tick without one resets it
        ' to 0, so a form that flashes up during Load or DoEvents does not trigger Akcja.
        Dim Widziany As Integer = 0
        ' A Windows Forms timer ticks on the UI thread through whichever message loop is pumping,
        ' including the modal loop of the dialog being waited for. The stack trace below tells
        ' those loops apart.
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                ' Only a visible form of type T shown modally qualifies; forms
                                ' opened with Show are ignored.
                                Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                ' Frame 0 is this lambda, so IndexOf finds the innermost RunLoop
                                ' on the call stack.
                                Dim Stos As List(Of String) = New Diagnostics.StackTrace().GetFrames().Select(Function(r) r.GetMethod().Name).ToList
                                Dim Petla As Integer = Stos.IndexOf("RunLoop")
                                ' The tick counts only if the frame just inside that RunLoop is
                                ' GetMessage, meaning the loop itself was fetching messages. A
                                ' missing RunLoop (-1) or a tick pumped some other way clears f,
                                ' and the next line resets the count.
                                If Petla < 1 OrElse Stos(Petla - 1) <> "GetMessage" Then f = Nothing
                                Widziany = If(f Is Nothing, 0, Widziany + 1)
                                ' Two qualifying ticks in a row are required, about 300 ms of the
                                ' dialog sitting in its own loop.
                                If Widziany < 2 Then Return
                                ' The timer is stopped and disposed before Akcja runs. Akcja then
                                ' runs at most once, even when it pumps messages itself, for
                                ' example by clicking a button that closes the dialog.
                                tm.Stop() : tm.Dispose()
                                Akcja(f)
                            End Sub
        ' Returns at once. The caller must register this before the call that opens the dialog,
        ' because that call blocks in the modal loop until Akcja closes it.
        tm.Start()
    End Sub

    ''' <summary>
    ''' Answers every message box the job shows (MsgBox, FlexibleMessageBox) with the button of
    ''' that text until the returned timer is stopped; the texts of the boxes go to Teksty.
    ''' </summary>
    Friend Shared Function Odpowiadaj(Przycisk As String, Teksty As List(Of String)) As Timer
        ' Keeps answering until the caller stops the returned timer. Two such timers may run at
        ' once, each clicking only boxes that have its own button.
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                ' The list is a snapshot, because clicking a button can close a
                                ' box and change OpenForms during the loop.
                                For Each okno As Form In Application.OpenForms.Cast(Of Form).ToList
                                    ' Message boxes are recognised only by a type name containing
                                    ' "MessageBox".
                                    If Not okno.Visible OrElse Not okno.GetType.Name.Contains("MessageBox") Then Continue For
                                    Dim Wszystkie As New List(Of Control)
                                    ' Zbierz starts as Nothing because a VB lambda cannot refer to
                                    ' itself in its own initializer. Assigned afterwards, it
                                    ' recurses through the nested Controls collections.
                                    Dim Zbierz As Action(Of Control) = Nothing
                                    Zbierz = Sub(c)
                                                 Wszystkie.Add(c)
                                                 For Each d As Control In c.Controls : Zbierz(d) : Next
                                             End Sub
                                    Zbierz(okno)
                                    ' Ampersands are dropped so a mnemonic such as "&Yes" matches
                                    ' "Yes". A box without that button is left for another timer.
                                    Dim bt = Wszystkie.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = Przycisk)
                                    If bt Is Nothing Then Continue For
                                    ' The string fields of the box's class, read from this box,
                                    ' are added to the visible texts. A Nothing value joins as
                                    ' empty.
                                    Dim Napisy = okno.GetType.GetFields(F).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(okno)))
                                    ' One entry per answered box: the texts of all non-button
                                    ' controls, the form's own caption included, then the field
                                    ' strings, joined by spaces. Tests use Contains on these
                                    ' entries and Assert.Single on the count.
                                    Teksty.Add(String.Join(" ", Wszystkie.Where(Function(c) TypeOf c IsNot Button).Select(Function(c) c.Text).Concat(Napisy)))
                                    bt.PerformClick()
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private Shared Function Konto(Domyslne As Boolean) As Integer
        Dim k As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42)
        Assert.True(k.DodajPowrawKonfiguracjeEmail(-1, Domyslne, "biuro@example.com", "127.0.0.1", "", "", PortSmtp, KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, False, "potw@example.com"))
        Dim Id As Integer = -1
        sql_Select_Value(Form1.Myconn.SqlConn, True, Id, "SELECT MAX(konf_konfId) AS Id FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=42 AND konf_int1=1974", "Id")
        Return Id
    End Function

    ''' <summary>
    ''' Shows the form non-modally so the test keeps control. DoEvents lets Load and the queued
    ''' messages run before controls are read.
    ''' </summary>
    Private Shared Function Otworz() As fm_konfiguracja
        Dim fm As New fm_konfiguracja
        fm.Show()
        Application.DoEvents()
        Return fm
    End Function

    <Fact, Trait("Baza", "Tak")>
    Public Sub Konfiguracja_OtworzZapiszOtworzPonownie()
        Przygotuj()
        Konto(True)
        Dim fm = Otworz()
        Assert.True(fm.Visible)
        ' TagLista is Shared, so it is read through the Type.
        Assert.NotEmpty(CType(Pole(GetType(fm_konfiguracja), "TagLista"), IList))
        Pole(fm, "OpcMagFS").ZaznaczID(-1) : Pole(fm, "OpcMagNal").ZaznaczID(-1) : Pole(fm, "OpcMagWez").ZaznaczID(-1)
        Pole(fm, "OpcDok").ZaznaczID("2")
        ' The first personnel row's uz_id serves as the configuring user and as the DicPersonel
        ' choice, so both can be checked after reloading.
        Dim Uzytkownik As Integer = CInt(CType(Pole(GetType(Form1), "DTPersonel"), DataTable).Rows(0)("uz_id"))
        Pole(fm, "OpcUzUruchom").ZaznaczID(-1) : Pole(fm, "OpcUzKonfig").ZaznaczID(Uzytkownik)
        ' Each tab's account link picks an existing account; Konto(True) above guarantees there is
        ' one.
        For Each c In {"CmbFSEmail", "CmbNalEmail", "CmbWezEmail", "CmbMailEmail"}
            Pole(fm, c).WybierzDowolny()
        Next
        Pole(fm, "cmb_Wez_Dokumenty").SelectedIndex = 0
        Pole(fm, "ch_FS_Kopia_email").Checked = True
        Pole(fm, "tx_FS_Kopia_email").Text = "kopia@example.com"
        Pole(fm, "tx_email_alert").Text = "alert@example.com"
        ' One option of each other tab: General, KSeF, receivables, demands, mailing.
        Pole(fm, "num_ilosc_powtorzen").Value = 4
        Pole(fm, "ch_Personel").Checked = True : Pole(fm, "DicPersonel").SetSelectedID(Uzytkownik)
        Pole(fm, "num_KSEF_paczka").Value = 20
        Pole(fm, "ch_Nal_Kopia_email").Checked = True : Pole(fm, "tx_Nal_Kopia_email").Text = "nal@example.com"
        Pole(fm, "ch_Wez_DolaczDokum").Checked = True
        Pole(fm, "ch_Mail_Kopia_email").Checked = True : Pole(fm, "tx_Mail_Kopia_email").Text = "mail@example.com"
        ' A successful save closes and disposes the form. The disposal is checked after DoEvents.
        Wywolaj(fm, "bt_zapisz_Click", Nothing, EventArgs.Empty)
        Application.DoEvents()
        Assert.True(fm.IsDisposed)
        ' A freshly constructed object reads the stored row, so this checks the database, not the
        ' form.
        Assert.Equal("kopia@example.com", New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing).VStr2)

        fm = Otworz()
        ' After reloading, the copy-address box is enabled because its checkbox was saved as
        ' checked.
        Assert.True(Pole(fm, "tx_FS_Kopia_email").Enabled)
        Assert.Equal("kopia@example.com", Pole(fm, "tx_FS_Kopia_email").Text)
        Assert.Equal(New Integer() {2}, Pole(fm, "OpcDok").ZaznaczoneID)
        Assert.Equal(4D, Pole(fm, "num_ilosc_powtorzen").Value)
        Assert.Equal(Uzytkownik, Pole(fm, "DicPersonel").SelectedId)
        ' cmb_Personel shows the trimmed login of the same personnel row.
        Assert.Equal(CType(Pole(GetType(Form1), "DTPersonel"), DataTable).Rows(0)("uz_Login").ToString.Trim, Pole(fm, "cmb_Personel").Text)
        Assert.Equal(20D, Pole(fm, "num_KSEF_paczka").Value)
        Assert.Equal("nal@example.com", Pole(fm, "tx_Nal_Kopia_email").Text)
        Assert.True(Pole(fm, "ch_Wez_DolaczDokum").Checked)
        Assert.Equal("mail@example.com", Pole(fm, "tx_Mail_Kopia_email").Text)
        Assert.Equal(New Integer() {Uzytkownik}, Pole(fm, "OpcUzKonfig").ZaznaczoneID)
        ' The template grid of a tab shown later keeps the headers that Load gave it.
        Dim dgvFS As DataGridView = Pole(fm, "dgv_dok_FS")
        ' Selecting the page forces it to be shown for the first time; DoEvents lets it lay out
        ' before the headers are checked.
        CType(Pole(fm, "tbc"), TabControl).SelectedTab = CType(dgvFS.Parent, TabPage)
        Application.DoEvents()
        Assert.Equal("Nazwa", dgvFS.Columns("htm_Nazwa").HeaderText)
        Assert.False(dgvFS.Columns("htm_Dane").Visible)
        fm.Close()

        ' An empty table of the old format (without the nvarchar(max) slots) is rebuilt at start,
        ' so that a save finds its columns. The table of the tests waits aside meanwhile.
        Dim Wykonaj = Sub(Polecenie As String) Assert.True(Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, Polecenie))
        ' Drops the primary key first, which frees the name PK___gkonf_id, then moves the test
        ' table aside. The Finally block drops whatever table now has the name, renames the
        ' original back and adds the key again.
        Wykonaj("ALTER TABLE dbo.ralsaza_konfiguracja DROP CONSTRAINT PK___gkonf_id; EXEC sp_rename 'dbo.ralsaza_konfiguracja', 'ralsaza_konfiguracja_testy'")
        Dim Teksty As New List(Of String)
        ' Any message box raised while the table is rebuilt is answered and recorded;
        ' Assert.Empty(Teksty) then proves none appeared.
        Dim tm = Odpowiadaj("OK", Teksty)
        Try
            ' The first construction with no table present must end initialised. Pinitialized is
            ' read by reflection.
            Assert.True(CBool(Pole(New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing), "Pinitialized")))
            ' Removing the two columns gives the old-format table that the next construction must
            ' rebuild.
            Wykonaj("ALTER TABLE dbo.ralsaza_konfiguracja DROP COLUMN konf_strSL11, konf_strSL12")
            ' Non-ASCII letters in the address check that the rebuilt column keeps the text
            ' unchanged through a write and a fresh read.
            Dim Stara As New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing) With {.VStr2 = "łódź@example.com"}
            Assert.True(Stara.WriteConfig())
            Assert.Equal("łódź@example.com", New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing).VStr2)
            Assert.Empty(Teksty)
        Finally
            ' Stopped before the restore, so the timer cannot click anything afterwards.
            tm.Stop()
            Wykonaj("DROP TABLE dbo.ralsaza_konfiguracja; EXEC sp_rename 'dbo.ralsaza_konfiguracja_testy', 'ralsaza_konfiguracja'; ALTER TABLE dbo.ralsaza_konfiguracja ADD CONSTRAINT PK___gkonf_id PRIMARY KEY (konf_id)")
        End Try
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Konfiguracja_PustePoleWymaganeBlokujeZapis()
        Przygotuj()
        Konto(True)
        ' Clearing the shared FS configuration's VStr2 makes the form open with the copy-address
        ' box disabled and empty.
        Pole(GetType(Form1), "konfFS").VStr2 = ""
        Dim fm = Otworz()
        Assert.False(Pole(fm, "tx_FS_Kopia_email").Enabled)
        Pole(fm, "ch_FS_Kopia_email").Checked = True
        Assert.True(Pole(fm, "tx_FS_Kopia_email").Enabled)
        ' Two required inputs are left empty: the copy address, now enabled, and the combo this
        ' checkbox enables. Save must then leave the form open.
        Pole(fm, "ch_Ogolne_PoleWlasneKh_Brak_Zgody").Checked = True
        Assert.True(Pole(fm, "cmb_Ogolne_PoleWlasneKh_Brak_Zgody").Enabled)
        Wywolaj(fm, "bt_zapisz_Click", Nothing, EventArgs.Empty)
        Assert.False(fm.IsDisposed)
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub ZgodaDlaWszystkich_UstawiaZgodeEmail()
        Przygotuj()
        ' Every contractor starts without consent, so the count below shows the method set it on
        ' all rows, NULL included through ISNULL.
        sql_Exec(Form1.Myconn.SqlConn, True, "UPDATE dbo.kh__Kontrahent SET kh_ZgodaEMail=0")
        Assert.True(CBool(Wywolaj(GetType(fm_konfiguracja), "NadajZgodeEmailWszystkim")))
        Dim Bez As Integer = -1
        sql_Select_Value(Form1.Myconn.SqlConn, True, Bez, "SELECT COUNT(*) AS Ile FROM dbo.kh__Kontrahent WHERE ISNULL(kh_ZgodaEMail,0)=0", "Ile")
        Assert.Equal(0, Bez)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub KontaEmail_SiatkaPokazujeIUsuwaKonto()
        Przygotuj()
        Dim Id As Integer = Konto(False)
        Dim fm = Otworz()
        Dim dgv As DataGridView = Pole(fm, "dgvEmail")
        ' First throws if the account just added is missing from the grid.
        Dim Wiersz = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("konf_konfId").Value) = Id)
        Wiersz.Selected = True
        Wywolaj(fm, "bt_EmailUsun_Click", Nothing, EventArgs.Empty)
        ' The deleted id must be gone from the table behind the grid.
        Assert.DoesNotContain(Id, CType(Pole(fm, "DTEmailKonfg"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("konf_konfId"))))
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub EdytorWzorow_DodajePoprawiaWzorzec()
        Przygotuj()
        ' IdWzorca -1 makes Zapisz add a new template of the Mailing type.
        Dim fm As New fm_EdytorWzorow With {.IdWzorca = -1, .TypWzorca = Form1.IdWiadomosciEnum.Mailing}
        fm.Show()
        Pole(fm, "tx_Nazwa").Text = "Test edytora"
        Pole(fm, "tx_Temat").Text = "Informacja dla {FirmaNazwa}"
        Pole(fm, "tx_Tresc").Text = "<p>Dzień dobry {FirmaPowitanie}</p>"
        Pole(fm, "ch_WszystkieEmaile").Checked = True
        Assert.True(CBool(Wywolaj(fm, "Zapisz")))
        fm.Close()
        Dim Id As Integer = -1
        ' MAX(htm_Id) picks the newest template with this name if earlier rows share it.
        sql_Select_Value(Form1.Myconn.SqlConn, True, Id, "SELECT MAX(htm_Id) AS Id FROM dbo.ralsaza_EmailHTMLNal WHERE htm_Nazwa='Test edytora' AND htm_TypW=5", "Id")

        ' Opened again by id alone; the subject and the all-addresses flag must load back from the
        ' row.
        fm = New fm_EdytorWzorow With {.IdWzorca = Id}
        fm.Show()
        Assert.Equal("Informacja dla {FirmaNazwa}", Pole(fm, "tx_Temat").Text)
        Assert.True(Pole(fm, "ch_WszystkieEmaile").Checked)
        Pole(fm, "tx_Temat").Text = "Zmieniony temat"
        Assert.True(CBool(Wywolaj(fm, "Zapisz")))
        fm.Close()
        Dim Temat As String = ""
        sql_Select_Value(Form1.Myconn.SqlConn, True, Temat, "SELECT htm_Temat FROM dbo.ralsaza_EmailHTMLNal WHERE htm_Id=" & Id, "htm_Temat")
        Assert.Equal("Zmieniony temat", Temat)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub EdytorWzorowWez_ZapisujePoziomDniITrescPDF()
        Przygotuj()
        Dim fm As New fm_EdytorWzorowWez With {.IdWzorca = -1}
        fm.Show()
        Pole(fm, "tx_Nazwa").Text = "Wezwanie testowe"
        Pole(fm, "tx_Temat").Text = "Wezwanie dla {FirmaNazwa}"
        Pole(fm, "tx_Tresc").Text = "<p>W załączeniu wezwanie</p>"
        Pole(fm, "tx_TrescPDF").Text = "<p>Wzywamy do zapłaty</p>"
        Pole(fm, "num_WezwanieDni").Value = 14
        ' The demand level is required.
        Assert.False(CBool(Wywolaj(fm, "Zapisz")))
        ' Per the assertions below, index 1 of the level combo is stored as htm_WezwanieTyp 2. The
        ' PDF body goes to htm_Dane2.
        Pole(fm, "cmb_WezwanieTyp").SelectedIndex = 1
        Assert.True(CBool(Wywolaj(fm, "Zapisz")))
        fm.Close()
        Dim dt As New DataTable
        sql_Select(Form1.Myconn.SqlConn, True, dt, "SELECT htm_WezwanieTyp, htm_WezwanieDni, htm_Dane2 FROM dbo.ralsaza_EmailHTMLNal WHERE htm_Nazwa='Wezwanie testowe' AND htm_TypW=3")
        Assert.Equal(2, CInt(dt.Rows(0)("htm_WezwanieTyp")))
        Assert.Equal(14, CInt(dt.Rows(0)("htm_WezwanieDni")))
        Assert.Equal("<p>Wzywamy do zapłaty</p>", dt.Rows(0)("htm_Dane2").ToString)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub BlokadaPoprawyDok_TriggerZakladanyIUsuwany()
        Przygotuj()
        ' Never shown, so it is disposed rather than closed. The trigger methods work without
        ' Load.
        Dim fm As New fm_konfiguracja
        Dim Ile As Integer = -1
        Dim Sql As String = "SELECT COUNT(*) AS Ile FROM sysobjects WHERE id = object_id('[dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS]') AND xtype = 'TR'"
        ' The trigger is looked up by name in sysobjects with xtype 'TR': one after creating it,
        ' none after removing it.
        Assert.True(CBool(Wywolaj(fm, "ZapiszTriggerPoprawyDok", "1")))
        sql_Select_Value(Form1.Myconn.SqlConn, True, Ile, Sql, "Ile")
        Assert.Equal(1, Ile)
        Assert.True(CBool(Wywolaj(fm, "UsunTriggerPoprawyDok")))
        sql_Select_Value(Form1.Myconn.SqlConn, True, Ile, Sql, "Ile")
        Assert.Equal(0, Ile)
        fm.Dispose()
    End Sub

    <Fact>
    Public Sub EdytorWzorow_BezNazwyNieZapisuje()
        ' Not marked as a database test: with an empty name, Zapisz must refuse before any data is
        ' written.
        Dim fm As New fm_EdytorWzorow With {.IdWzorca = -1, .TypWzorca = Form1.IdWiadomosciEnum.InfoFS}
        Pole(fm, "tx_Temat").Text = "Temat"
        Pole(fm, "tx_Tresc").Text = "<p>x</p>"
        Assert.False(CBool(Wywolaj(fm, "Zapisz")))
        fm.Dispose()
    End Sub

    <Fact>
    Public Sub MailingClassKonfig_FlagaWszystkichAdresow()
        Dim mc As New fm_EdytorWzorow.MailingClassKonfig
        ' Per these assertions, Init(104) sets WszystkieEmaileFirmy, while Init(100) and Init(3)
        ' clear it again on the same object.
        mc.Init(104)
        Assert.True(mc.WszystkieEmaileFirmy)
        mc.Init(100)
        Assert.False(mc.WszystkieEmaileFirmy)
        mc.Init(3)
        Assert.False(mc.WszystkieEmaileFirmy)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub WzorceWydruku_RegulyDodajPoprawPrzesunUsun()
        Przygotuj()
        ' Removes the existing rules with wze_TypW>0 so the rule grid opens empty.
        sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_EmailFSWzr WHERE wze_TypW>0")
        Dim fm As New fm_WzorceWydruku With {.RodzajWzorca = 1}
        fm.Show()
        Application.DoEvents()
        Dim Reguly As DataTable = Pole(fm, "DtDok")
        Assert.Equal(0, Reguly.Rows.Count)
        ' Two rules for sales invoices with the two layouts of wy_Wzorzec.
        For Each Uklad As Integer In {1, 2}
            GdyOtwarty(Of fm_DodajSchemat)(Sub(d)
                                               Pole(d, "OpcTypWydruku").WybierzOpcjeID(101)
                                               Pole(d, "OpcWzorzecWydruku").WybierzOpcjeID(Uklad)
                                               CType(Pole(d, "bt_Ok"), Button).PerformClick()
                                           End Sub)
            Wywolaj(fm, "bt_dodaj_dok_Click", Nothing, EventArgs.Empty)
        Next
        ' Re-reads DtDok on every call. Row order is the rule order, so moves and deletes show up
        ' directly.
        Dim Uklady = Function() Reguly.Rows.Cast(Of DataRow).Select(Function(r) r("wzw_Nazwa").ToString).ToArray
        Assert.Equal({"Faktura VAT", "Faktura VAT z rabatem"}, Uklady())
        Assert.Equal("Faktura sprzedaży", Reguly.Rows(0)("wtp_Nazwa").ToString)

        Dim dgv As DataGridView = Pole(fm, "dgv_dok")
        dgv.ClearSelection() : dgv.Rows(1).Selected = True
        ' Moving the second row up swaps the two rules; moving the first down swaps them back.
        Wywolaj(fm, "bt_up_Click", Nothing, EventArgs.Empty)
        Assert.Equal({"Faktura VAT z rabatem", "Faktura VAT"}, Uklady())
        dgv.ClearSelection() : dgv.Rows(0).Selected = True
        Wywolaj(fm, "bt_down_Click", Nothing, EventArgs.Empty)
        Assert.Equal({"Faktura VAT", "Faktura VAT z rabatem"}, Uklady())

        ' Edit: a subtitle filter on the first rule.
        dgv.ClearSelection() : dgv.Rows(0).Selected = True
        GdyOtwarty(Of fm_DodajSchemat)(Sub(d)
                                           Pole(d, "OpcUwagiPodtytEmail").WybierzOpcjeID(1)
                                           Pole(d, "tx_UwagiPodtytulEmail").Text = "Eksport"
                                           CType(Pole(d, "bt_Ok"), Button).PerformClick()
                                       End Sub)
        Wywolaj(fm, "bt_popraw_dok_Click", Nothing, EventArgs.Empty)
        ' The edited rule's iPar1_info shows the chosen filter and its text.
        Assert.Equal("Podtytul zawiera: Eksport", Reguly.Rows(0)("iPar1_info").ToString)

        ' Delete the second rule after the question.
        dgv.ClearSelection() : dgv.Rows(1).Selected = True
        Dim Pytania As New List(Of String)
        ' Answers the delete confirmation with Yes. Assert.Single checks that exactly one box was
        ' shown.
        Dim tm = Odpowiadaj("Yes", Pytania)
        Wywolaj(fm, "bt_usun_dok_Click", Nothing, EventArgs.Empty)
        tm.Stop()
        Assert.Single(Pytania)
        Assert.Equal({"Faktura VAT"}, Uklady())
        ' The remaining rule is renumbered to wze_Kolejnosc 1.
        Assert.Equal(1, CInt(Reguly.Rows(0)("wze_Kolejnosc")))
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub DodajSchemat_BezTypuIWzorcaOdmawia()
        Przygotuj()
        Dim d As New fm_DodajSchemat With {.RodzajWzorca = 1}
        d.Show()
        Application.DoEvents()
        Dim Ok As Button = Pole(d, "bt_Ok")
        Ok.PerformClick()
        ' OK with nothing chosen leaves ParamWynikOK False.
        Assert.False(d.ParamWynikOK)
        ' A type alone is not enough: a print layout or an e-mail template is required.
        Pole(d, "OpcTypWydruku").WybierzOpcjeID(101)
        Ok.PerformClick()
        Assert.False(d.ParamWynikOK)
        ' A refused OK keeps the dialog open for correction.
        Assert.False(d.IsDisposed)
        Pole(d, "OpcWzorzecWydruku").WybierzOpcjeID(2)
        Ok.PerformClick()
        Assert.True(d.ParamWynikOK)
        ' The chosen layout id is handed back through ParamWzorzecWydruku.
        Assert.Equal(2, d.ParamWzorzecWydruku)
        d.Dispose()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub PolaDomyslne_ZakladaPolaEmailKontrahenta()
        Przygotuj()
        ' Deletes the contractor fields named "Adres E-mail…" so the button must create them
        ' again.
        sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.pw_Pole WHERE pwp_Nazwa LIKE 'Adres E-mail%'")
        Dim fm = Otworz()
        Dim Pytania As New List(Of String)
        Dim tm = Odpowiadaj("Yes", Pytania)
        Wywolaj(fm, "bt_PolaDomyslne_Click", Nothing, EventArgs.Empty)
        tm.Stop()
        ' The button asks first; the question must name the e-Faktura field.
        Assert.Contains(Pytania, Function(p) p.Contains("Adres E-mail e-Faktura"))
        Dim Pola As New DataTable
        sql_Select(Form1.Myconn.SqlConn, True, Pola, "SELECT pwp_Id, pwp_Nazwa FROM dbo.pw_Pole WHERE pwp_Nazwa LIKE 'Adres E-mail%' ORDER BY pwp_Nazwa")
        Assert.Equal(2, Pola.Rows.Count)
        Dim Faktura As Integer = CInt(Pola.Select("pwp_Nazwa='Adres E-mail e-Faktura'")(0)("pwp_Id"))
        ' The new e-Faktura field's pwp_Id is stored in VInt6 of configuration row 1; row 0 gets
        ' VBool3 set.
        Assert.Equal(Faktura, New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing).VInt6)
        Assert.True(New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 0, 42, Nothing).VBool3)
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub EmailTestowyNal_WiadomoscDochodziDoSerwera()
        Przygotuj()
        Konto(True)
        ' The delivered mail lands as files in the maildir's "new" folder. Counting them first, as
        ' 0 when the folder is missing, shows whether a new one arrived.
        Dim Skrzynka As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("OBVIRIO_MAILDIR"), "/tmp/obvirio_maildir"), "new")
        Dim Przed As Integer = If(IO.Directory.Exists(Skrzynka), IO.Directory.GetFiles(Skrzynka).Length, 0)
        Dim fm = Otworz()
        Pole(fm, "tx_email_alert").Text = "alert-nal@example.com"
        Pole(fm, "CmbNalEmail").WybierzDowolny()
        Dim Komunikaty As New List(Of String)
        Dim tm = Odpowiadaj("OK", Komunikaty)
        Wywolaj(fm, "bt_Nal_email_testowy_Click", Nothing, EventArgs.Empty)
        tm.Stop()
        ' On failure, the message lists every recorded box text separated by "|".
        Assert.True(Komunikaty.Any(Function(k) k.Contains("Wysłano powiadomienie poprawnie")), String.Join("|", Komunikaty))
        Dim Nowe = IO.Directory.GetFiles(Skrzynka).Select(Function(p) IO.File.ReadAllText(p)).Where(Function(t) t.Contains("alert-nal@example.com")).ToList
        Assert.True(IO.Directory.GetFiles(Skrzynka).Length > Przed)
        Assert.NotEmpty(Nowe)
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub WzorceEmail_UsuwaWzorzecAleNieDomyslny()
        Przygotuj()
        Dim Nowy As New fm_EdytorWzorow With {.IdWzorca = -1, .TypWzorca = Form1.IdWiadomosciEnum.InfoFS}
        Nowy.Show()
        Pole(Nowy, "tx_Nazwa").Text = "Do usunięcia"
        Pole(Nowy, "tx_Temat").Text = "Faktura"
        Pole(Nowy, "tx_Tresc").Text = "<p>Faktura</p>"
        Assert.True(CBool(Wywolaj(Nowy, "Zapisz")))
        Nowy.Close()
        ' A template marked default is refused.
        sql_Exec(Form1.Myconn.SqlConn, True, "UPDATE dbo.ralsaza_EmailHTMLNal SET htm_Domyslny=1 WHERE htm_Nazwa='Do usunięcia'")
        Dim fm = Otworz()
        ' The lambda captures the variable fm, not its value, so after fm is reassigned it
        ' searches the new form's grid. FirstOrDefault gives Nothing once the row is gone.
        Dim Wiersz = Function() CType(Pole(fm, "dgv_dok_FS"), DataGridView).Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) r.Cells("htm_Nazwa").Value.ToString = "Do usunięcia")
        Wiersz().Selected = True
        Dim Komunikaty As New List(Of String)
        ' Yes answers the delete confirmation and OK the refusal notice; both record into one
        ' list.
        Dim tmTak = Odpowiadaj("Yes", Komunikaty), tmOk = Odpowiadaj("OK", Komunikaty)
        Wywolaj(fm, "bt_FS_Usun_Click", Nothing, EventArgs.Empty)
        Assert.Contains(Komunikaty, Function(k) k.Contains("Nie można usunąć wzorca domyślnego"))
        Assert.NotNull(Wiersz())
        fm.Close()
        sql_Exec(Form1.Myconn.SqlConn, True, "UPDATE dbo.ralsaza_EmailHTMLNal SET htm_Domyslny=0 WHERE htm_Nazwa='Do usunięcia'")
        fm = Otworz()
        Wiersz().Selected = True
        Wywolaj(fm, "bt_FS_Usun_Click", Nothing, EventArgs.Empty)
        ' Both timers stay on through the second delete, which now succeeds.
        tmTak.Stop() : tmOk.Stop()
        Assert.Null(Wiersz())
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub KontaEmail_DodajePoprawiaPrzezOkno()
        Przygotuj()
        Dim fm = Otworz()
        Dim Konta As DataTable = Nothing
        ' The first dialog adds the account; the second edits it. Each is registered just before
        ' the click that opens it.
        GdyOtwarty(Of fm_KonfigEmail)(Sub(d)
                                          Pole(d, "tx_email_od").Text = "sklep@example.com"
                                          Pole(d, "tx_smtp_server").Text = "127.0.0.1"
                                          Pole(d, "tx_smtp_port").Text = PortSmtp.ToString
                                          Pole(d, "tx_smtp_login").Text = "sklep"
                                          Pole(d, "tx_smtp_haslo").Text = "tajne"
                                          CType(Pole(d, "bt_OK"), Button).PerformClick()
                                      End Sub)
        Wywolaj(fm, "bt_EmailDodaj_Click", Nothing, EventArgs.Empty)
        Dim dgv As DataGridView = Pole(fm, "dgvEmail")
        ' Last takes the lowest grid row holding the address in any cell, which is the account
        ' just added.
        Dim Wiersz = dgv.Rows.Cast(Of DataGridViewRow).Last(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "sklep@example.com".Equals(c.Value)))
        Dim Id As Integer = CInt(Wiersz.Cells("konf_konfId").Value)
        dgv.ClearSelection() : Wiersz.Selected = True
        GdyOtwarty(Of fm_KonfigEmail)(Sub(d)
                                          ' The password entered earlier must load back into the
                                          ' edit dialog.
                                          Assert.Equal("tajne", Pole(d, "tx_smtp_haslo").Text)
                                          Pole(d, "tx_smtp_server").Text = "localhost"
                                          CType(Pole(d, "bt_OK"), Button).PerformClick()
                                      End Sub)
        Wywolaj(fm, "bt_EmailPopraw_Click", Nothing, EventArgs.Empty)
        ' The edited server is stored in VStr4 of the account's configuration row.
        Assert.Equal("localhost", New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, Id, 42, Nothing).VStr4)
        ' each tab's account link, its menu built anew at every change, offers the accounts that exist
        Dim Istniejace = CType(Pole(fm, "DTEmailKonfg"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("Email").ToString)
        For Each Link As String In {"CmbFSEmail", "CmbNalEmail", "CmbWezEmail", "CmbMailEmail"}
            ' LMnu is the link control's menu. Skipping its first item, the remaining items must
            ' equal the Email column, in table order.
            Dim Menu As ContextMenuStrip = Pole(Pole(fm, Link), "LMnu")
            Assert.Equal(Istniejace, Menu.Items.OfType(Of ToolStripMenuItem).Skip(1).Select(Function(m) m.Text))
        Next
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub KonfigEmail_BezSerweraNieZapisuje()
        Przygotuj()
        ' -1 makes the dialog add a new account. An empty server leaves WynikDodawaniaKonta at -1
        ' and the dialog open.
        Dim d As New fm_KonfigEmail With {.KonfiguracjaId = -1}
        d.Show()
        Application.DoEvents()
        Pole(d, "tx_email_od").Text = "sklep@example.com"
        Pole(d, "tx_smtp_server").Text = ""
        CType(Pole(d, "bt_OK"), Button).PerformClick()
        Assert.Equal(-1, d.WynikDodawaniaKonta)
        Assert.False(d.IsDisposed)
        d.Dispose()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub FlagiWlasne_ZakladaFlageWPieciuGrupachPodWybranymNumerem()
        ' Connects first because the flag rows are cleared and seeded before Przygotuj runs.
        TestDb.Polacz()
        sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.fl__Flagi WHERE flg_Text='Wysłany dokument E-mailem' OR flg_Id=9001")
        ' Number 1 is taken in one of the five groups only: it is not offered.
        sql_Exec(Form1.Myconn.SqlConn, True, "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) VALUES (9001,1,'Inna',12,0,'')")
        Przygotuj()
        ' The flag images that the start cuts from its strip; without them the picker's grid fails
        ' to paint and the dialog closes at once.
        Wywolaj(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Form1)), "LoadFlagaKsefStatus")
        Dim fm = Otworz()
        Dim Oferowane As New List(Of Integer)
        GdyOtwarty(Of fm_WybierzFlage)(Sub(d)
                                           Dim dgv As DataGridView = Pole(d, "dgv")
                                           Oferowane.AddRange(dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("ID").Value)))
                                           ' Chooses the second offered number. Its id is appended
                                           ' after the row ids, so Oferowane(1) must equal the
                                           ' last entry.
                                           dgv.CurrentCell = dgv.Rows(1).Cells("flw")
                                           CType(Pole(d, "bt_OK"), Button).PerformClick()
                                           Oferowane.Add(d.WybranaFlagaId)
                                       End Sub)
        Wywolaj(fm, "bt_FlagiWlasne_Click", Nothing, EventArgs.Empty)
        Assert.DoesNotContain(1, Oferowane)
        Assert.Equal(Oferowane(1), Oferowane.Last)
        Dim Grupy As New DataTable
        Assert.True(sql_Select(Form1.Myconn.SqlConn, True, Grupy, "SELECT flg_Id, flg_IdGrupy FROM dbo.fl__Flagi WHERE flg_Text='Wysłany dokument E-mailem' AND flg_Numer=" & Oferowane.Last.ToString & " ORDER BY flg_IdGrupy"))
        ' One flag with the chosen number is created in each of groups 4, 5, 6, 12 and 16. Ordered
        ' by group, the group-4 flag comes first.
        Assert.Equal(New Integer() {4, 5, 6, 12, 16}, Grupy.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("flg_IdGrupy"))).ToArray)
        Dim FS As New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing)
        ' The first flag's id (group 4) is stored in VInt7 of configuration row 1 with VBool3 set,
        ' and the form's DicFSFlaga selects the same id.
        Assert.Equal(CInt(Grupy.Rows(0)("flg_Id")), FS.VInt7)
        Assert.True(FS.VBool3)
        Assert.Equal(FS.VInt7, Pole(fm, "DicFSFlaga").SelectedId)
        fm.Close()
    End Sub
End Class
