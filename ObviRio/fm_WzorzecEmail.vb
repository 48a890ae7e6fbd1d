''' <summary>
''' Lets the user pick an email template of the type in RodzajWysylki. The caller sets RodzajWysylki
''' before showing the form and, after it closes, reads WybranyWzorzecId and WybranyWzorzecNazwa,
''' where -1 means nothing was chosen.
''' </summary>
Public Class fm_WzorzecEmail
    Public WybranyWzorzecId As Integer = -1, WybranyWzorzecNazwa As String = ""
    Public RodzajWysylki As Integer = -1
    Friend cmbMWzorecz As New ComboMenuBox

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        ' A negative id means no template is selected, so the form stays open with a hint.
        If cmbMWzorecz.WybraneId < 0 Then
            TipShowUni(lk_szablon, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If

        WybranyWzorzecId = cmbMWzorecz.WybraneId
        WybranyWzorzecNazwa = cmbMWzorecz.WybranaNazwa
        Me.Close()
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        ' Resetting both values tells the caller the dialog was cancelled.
        WybranyWzorzecId = -1
        WybranyWzorzecNazwa = ""
        Me.Close()
    End Sub

    Private Sub fm_WzorzecEmail_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not cmbMWzorecz.Init(lk_szablon, False, "", False, "", False) Then Exit Sub

        ' The type filter is the integer RodzajWysylki, so with the default -1 only rows whose
        ' htm_TypW is -1 are loaded.
        cmbMWzorecz.Dodaj(Form1.Myconn.SqlConn, "SELECT TOP 100000 htm_id, htm_nazwa FROM dbo.ralsaza_EmailHTMLNal WHERE htm_TypW=" + RodzajWysylki.ToString() + " ORDER BY htm_nazwa", "htm_id", "htm_Nazwa", WybranyWzorzecId, Nothing, "")
    End Sub
End Class
