Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The configuration window and its template editors, driven through their own handlers with the
''' form shown non-modally. Friend/Private members are reached by reflection.
''' </summary>
Public Class ConfigTests
    Private Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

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
        Throw New MissingMemberException(Nazwa)
    End Function

    Private Shared Function Wywolaj(o As Object, Nazwa As String, ParamArray Arg() As Object) As Object
        Dim t As Type = If(TypeOf o Is Type, DirectCast(o, Type), o.GetType)
        While t.GetMethod(Nazwa, F Or BindingFlags.DeclaredOnly) Is Nothing
            t = t.BaseType
        End While
        Return t.GetMethod(Nazwa, F Or BindingFlags.DeclaredOnly).Invoke(If(TypeOf o Is Type, Nothing, o), Arg)
    End Function

    ''' <summary>The start path of Form1 that the window relies on: tables, settings, dictionaries.</summary>
    Private Shared Sub Przygotuj()
        TestDb.Polacz()
        Dim f1 As Type = GetType(Form1)
        Wywolaj(Runtime.Serialization.FormatterServices.GetUninitializedObject(f1), "TworzTabele")
        Dim Nazwy() As String = {"konf", "konfFS", "konfNal", "konfMailing", "konfKsef"}
        For i As Integer = 0 To 4
            f1.GetField(Nazwy(i), F).SetValue(Nothing, New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, i, 42, Nothing))
        Next
        Assert.True(sql_Select(Form1.Myconn.SqlConn, True, Pole(f1, "DTPersonel"), "SELECT uz_id, LTRIM(RTRIM(uz_Nazwisko+' '+uz_Imie)) as uz_Login FROM dbo.pd_Uzytkownik WHERE uz_Status=1"))
        Assert.True(CBool(Wywolaj(f1, "Init_Form")))
    End Sub

    Private Shared Function Konto(Domyslne As Boolean) As Integer
        Dim k As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42)
        Assert.True(k.DodajPowrawKonfiguracjeEmail(-1, Domyslne, "biuro@example.com", "127.0.0.1", "", "", 2525, KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, False, "potw@example.com"))
        Dim Id As Integer = -1
        sql_Select_Value(Form1.Myconn.SqlConn, True, Id, "SELECT MAX(konf_konfId) AS Id FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=42 AND konf_int1=1974", "Id")
        Return Id
    End Function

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
        Assert.NotEmpty(CType(Pole(GetType(fm_konfiguracja), "TagLista"), IList))
        Pole(fm, "OpcMagFS").ZaznaczID(-1) : Pole(fm, "OpcMagNal").ZaznaczID(-1) : Pole(fm, "OpcMagWez").ZaznaczID(-1)
        Pole(fm, "OpcDok").ZaznaczID("2")
        Pole(fm, "OpcUzUruchom").ZaznaczID(-1) : Pole(fm, "OpcUzKonfig").ZaznaczID(-1)
        For Each c In {"CmbFSEmail", "CmbNalEmail", "CmbWezEmail", "CmbMailEmail"}
            Pole(fm, c).WybierzDowolny()
        Next
        Pole(fm, "cmb_Wez_Dokumenty").SelectedIndex = 0
        Pole(fm, "ch_FS_Kopia_email").Checked = True
        Pole(fm, "tx_FS_Kopia_email").Text = "kopia@example.com"
        Pole(fm, "tx_email_alert").Text = "alert@example.com"
        Wywolaj(fm, "bt_zapisz_Click", Nothing, EventArgs.Empty)
        Application.DoEvents()
        Assert.True(fm.IsDisposed)
        Assert.Equal("kopia@example.com", New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, 1, 42, Nothing).VStr2)

        fm = Otworz()
        Assert.True(Pole(fm, "tx_FS_Kopia_email").Enabled)
        Assert.Equal("kopia@example.com", Pole(fm, "tx_FS_Kopia_email").Text)
        Assert.Equal(New Integer() {2}, Pole(fm, "OpcDok").ZaznaczoneID)
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Konfiguracja_PustePoleWymaganeBlokujeZapis()
        Przygotuj()
        Konto(True)
        Pole(GetType(Form1), "konfFS").VStr2 = ""
        Dim fm = Otworz()
        Assert.False(Pole(fm, "tx_FS_Kopia_email").Enabled)
        Pole(fm, "ch_FS_Kopia_email").Checked = True
        Assert.True(Pole(fm, "tx_FS_Kopia_email").Enabled)
        Pole(fm, "ch_Ogolne_PoleWlasneKh_Brak_Zgody").Checked = True
        Assert.True(Pole(fm, "cmb_Ogolne_PoleWlasneKh_Brak_Zgody").Enabled)
        Wywolaj(fm, "bt_zapisz_Click", Nothing, EventArgs.Empty)
        Assert.False(fm.IsDisposed)
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub ZgodaDlaWszystkich_UstawiaZgodeEmail()
        Przygotuj()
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
        Dim Wiersz = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("konf_konfId").Value) = Id)
        Wiersz.Selected = True
        Wywolaj(fm, "bt_EmailUsun_Click", Nothing, EventArgs.Empty)
        Assert.DoesNotContain(Id, CType(Pole(fm, "DTEmailKonfg"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("konf_konfId"))))
        fm.Close()
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub EdytorWzorow_DodajePoprawiaWzorzec()
        Przygotuj()
        Dim fm As New fm_EdytorWzorow With {.IdWzorca = -1, .TypWzorca = Form1.IdWiadomosciEnum.Mailing}
        fm.Show()
        Pole(fm, "tx_Nazwa").Text = "Test edytora"
        Pole(fm, "tx_Temat").Text = "Informacja dla {FirmaNazwa}"
        Pole(fm, "tx_Tresc").Text = "<p>Dzień dobry {FirmaPowitanie}</p>"
        Pole(fm, "ch_WszystkieEmaile").Checked = True
        Assert.True(CBool(Wywolaj(fm, "Zapisz")))
        fm.Close()
        Dim Id As Integer = -1
        sql_Select_Value(Form1.Myconn.SqlConn, True, Id, "SELECT MAX(htm_Id) AS Id FROM dbo.ralsaza_EmailHTMLNal WHERE htm_Nazwa='Test edytora' AND htm_TypW=5", "Id")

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
        Dim fm As New fm_konfiguracja
        Dim Ile As Integer = -1
        Dim Sql As String = "SELECT COUNT(*) AS Ile FROM sysobjects WHERE id = object_id('[dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS]') AND xtype = 'TR'"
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
        Dim fm As New fm_EdytorWzorow With {.IdWzorca = -1, .TypWzorca = Form1.IdWiadomosciEnum.InfoFS}
        Pole(fm, "tx_Temat").Text = "Temat"
        Pole(fm, "tx_Tresc").Text = "<p>x</p>"
        Assert.False(CBool(Wywolaj(fm, "Zapisz")))
        fm.Dispose()
    End Sub

    <Fact>
    Public Sub MailingClassKonfig_FlagaWszystkichAdresow()
        Dim mc As New fm_EdytorWzorow.MailingClassKonfig
        mc.Init(104)
        Assert.True(mc.WszystkieEmaileFirmy)
        mc.Init(100)
        Assert.False(mc.WszystkieEmaileFirmy)
        mc.Init(3)
        Assert.False(mc.WszystkieEmaileFirmy)
    End Sub

    <Fact>
    Public Sub PodgladHTML_OtwieraSieBezWyjatku()
        Dim fm As New fm_PodgladHTML With {.sOpis = "<p>Podgląd</p>"}
        fm.Show()
        Application.DoEvents()
        Assert.True(fm.Visible)
        fm.Close()
    End Sub
End Class
