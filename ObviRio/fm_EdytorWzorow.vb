Imports System.Data.SqlClient

''' <summary>
''' Editor of one e-mail template (a row of ralsaza_EmailHTMLNal). IdWzorca -1 adds a template of
''' type TypWzorca; any other id edits that row and takes its type from it. DtEmail holds the
''' e-mail accounts of the configuration window (konf_konfId, Email). The HTML body is edited as
''' text; the preview shows it through fm_PodgladHTML with the company's data filled in.
''' </summary>
Public Class fm_EdytorWzorow
    Inherits Form
    Public IdWzorca As Integer = -1
    Public TypWzorca As Form1.IdWiadomosciEnum
    Public DtEmail As DataTable

    ' Columns that this editor shows only for some types, or not at all, keep the loaded value.
    Protected WezwanieTyp As Integer = -1
    Protected WezwanieDni As Integer = 0
    Protected TrescPDF As String = ""
    Private NieWysylajZalDane As Integer = 0
    Private NieWysylajEmail As Integer = 0
    Private SzablonSMSid As Integer = -1
    Private ReadOnly KontaId As New List(Of Integer)
    Private ReadOnly LMnuTagPoz As New List(Of ToolStripMenuItem)

    ''' <summary>
    ''' Settings of a mailing template, kept in its htm_WezwanieTyp: KodMailingu plus the option
    ''' flags (FlagaWszystkieEmaile: send to every e-mail address of the company).
    ''' </summary>
    Public Class MailingClassKonfig
        Public Const KodMailingu As Integer = 100
        Public Const FlagaWszystkieEmaile As Integer = 4
        Public Sub Init(WezwanieTyp As Integer)
            _WszystkieEmaileFirmy = WezwanieTyp >= KodMailingu AndAlso ((WezwanieTyp - KodMailingu) And FlagaWszystkieEmaile) <> 0
        End Sub
        Public ReadOnly Property WszystkieEmaileFirmy As Boolean
    End Class

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub fm_EdytorWzorow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not Wczytaj() Then Close()
    End Sub

    ''' <summary>Fills the controls; False when the template to edit cannot be read.</summary>
    Friend Function Wczytaj() As Boolean
        Dim Konto As Integer = -1
        cmb_Konto.Items.Clear()
        KontaId.Clear()
        cmb_Konto.Items.Add("(konto domyślne)")
        KontaId.Add(-1)
        If DtEmail IsNot Nothing AndAlso DtEmail.Columns.Contains("konf_konfId") Then
            For Each rw As DataRow In DtEmail.Rows
                cmb_Konto.Items.Add(rw("Email").ToString)
                KontaId.Add(CInt(rw("konf_konfId")))
            Next
        End If
        fm_konfiguracja.LoadTagMnu(MnuTag, LMnuTagPoz)

        If IdWzorca >= 0 Then
            Dim dt As New DataTable
            If Not Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, dt, "SELECT htm_TypW, htm_Nazwa, htm_Temat, htm_Dane, htm_Dane2, ISNULL(htm_Domyslny,0) AS htm_Domyslny, ISNULL(htm_WezwanieTyp,-1) AS htm_WezwanieTyp, htm_WezwanieDni, ISNULL(htm_KontoId,-1) AS htm_KontoId, ISNULL(htm_NieLaczDokumentow,0) AS htm_NieLaczDokumentow, ISNULL(htm_NieWysylajZalDane,0) AS htm_NieWysylajZalDane, ISNULL(htm_NieWysylajEmail,0) AS htm_NieWysylajEmail, ISNULL(htm_SzablonSMSid,-1) AS htm_SzablonSMSid FROM dbo.ralsaza_EmailHTMLNal WHERE htm_Id=@id", "Błąd odczytu wzorca", Nothing, 1500, New SqlParameter() {New SqlParameter("@id", IdWzorca)}) OrElse dt.Rows.Count = 0 Then
                Return False
            End If
            Dim rw As DataRow = dt.Rows(0)
            TypWzorca = CType(CInt(rw("htm_TypW")), Form1.IdWiadomosciEnum)
            tx_Nazwa.Text = rw("htm_Nazwa").ToString
            tx_Temat.Text = rw("htm_Temat").ToString
            tx_Tresc.Text = rw("htm_Dane").ToString
            TrescPDF = rw("htm_Dane2").ToString
            ch_Domyslny.Checked = CBool(rw("htm_Domyslny"))
            ' A type keeps one default template: another one is made default instead.
            ch_Domyslny.Enabled = Not ch_Domyslny.Checked
            WezwanieTyp = CInt(rw("htm_WezwanieTyp"))
            WezwanieDni = CInt(rw("htm_WezwanieDni"))
            Konto = CInt(rw("htm_KontoId"))
            ch_NieLaczDokumentow.Checked = CInt(rw("htm_NieLaczDokumentow")) <> 0
            NieWysylajZalDane = CInt(rw("htm_NieWysylajZalDane"))
            NieWysylajEmail = CInt(rw("htm_NieWysylajEmail"))
            SzablonSMSid = CInt(rw("htm_SzablonSMSid"))
        End If
        ' An account that no longer exists falls back to the default account.
        cmb_Konto.SelectedIndex = Math.Max(0, KontaId.IndexOf(Konto))

        ch_WszystkieEmaile.Visible = (TypWzorca = Form1.IdWiadomosciEnum.Mailing)
        ch_NieLaczDokumentow.Visible = Not ch_WszystkieEmaile.Visible
        If ch_WszystkieEmaile.Visible Then
            Dim mc As New MailingClassKonfig
            mc.Init(WezwanieTyp)
            ch_WszystkieEmaile.Checked = mc.WszystkieEmaileFirmy
        End If
        Text = If(IdWzorca < 0, "Nowy wzorzec", "Edycja wzorca") & " wiadomości E-mail - " & OpisTypu(TypWzorca)
        PokazDodatkowe()
        Return True
    End Function

    Private Shared Function OpisTypu(Typ As Form1.IdWiadomosciEnum) As String
        Select Case Typ
            Case Form1.IdWiadomosciEnum.InfoFS : Return "dokumenty sprzedaży"
            Case Form1.IdWiadomosciEnum.InfoNal : Return "należności"
            Case Form1.IdWiadomosciEnum.WezwanieEmail : Return "wezwania do zapłaty"
            Case Form1.IdWiadomosciEnum.Mailing : Return "informacje do klientów"
            Case Else : Return Typ.ToString
        End Select
    End Function

    ''' <summary>Shows the type-specific fields of a derived editor.</summary>
    Protected Overridable Sub PokazDodatkowe()
    End Sub

    ''' <summary>Checks and takes the type-specific fields of a derived editor.</summary>
    Protected Overridable Function PobierzDodatkowe() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Checks the fields and writes the template through Form1.UpdateTrescWiadomosci (INSERT for
    ''' a new one, UPDATE otherwise). Returns False when a field is missing or the write fails.
    ''' </summary>
    Friend Function Zapisz() As Boolean
        If tx_Nazwa.Text.Trim.Length = 0 Then
            Wspolne_RALSAZA.TipShowUni(tx_Nazwa, ToolTip1, "Podaj nazwę wzorca", True, 1.5D)
            Return False
        End If
        If tx_Temat.Text.Trim.Length = 0 Then
            Wspolne_RALSAZA.TipShowUni(tx_Temat, ToolTip1, "Podaj temat wiadomości", True, 1.5D)
            Return False
        End If
        If tx_Tresc.Text.Trim.Length = 0 Then
            tbc_Tresc.SelectedTab = tb_Tresc
            Wspolne_RALSAZA.TipShowUni(tx_Tresc, ToolTip1, "Wpisz treść wiadomości", True, 1.5D)
            Return False
        End If
        If Not PobierzDodatkowe() Then Return False
        If TypWzorca = Form1.IdWiadomosciEnum.Mailing Then
            WezwanieTyp = MailingClassKonfig.KodMailingu + If(ch_WszystkieEmaile.Checked, MailingClassKonfig.FlagaWszystkieEmaile, 0)
        End If
        Return Form1.UpdateTrescWiadomosci(TypWzorca, tx_Temat.Text.Trim, tx_Tresc.Text, TrescPDF, IdWzorca < 0, tx_Nazwa.Text.Trim, IdWzorca, ch_Domyslny.Checked,
                                           WezwanieTyp, WezwanieDni, KontaId(Math.Max(0, cmb_Konto.SelectedIndex)), If(ch_NieLaczDokumentow.Checked, 1, 0),
                                           NieWysylajZalDane, NieWysylajEmail, SzablonSMSid)
    End Function

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        If Zapisz() Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub bt_Podglad_Click(sender As Object, e As EventArgs) Handles bt_Podglad.Click
        fm_konfiguracja.PodgladDokum(tx_Tresc.Text)
    End Sub
End Class
