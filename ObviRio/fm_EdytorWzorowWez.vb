''' <summary>
''' Editor of a payment-demand template (htm_TypW 3): the fields of fm_EdytorWzorow plus the
''' demand level (htm_WezwanieTyp 1 to 3), the days after the due date (htm_WezwanieDni) and the
''' body of the demand document sent as PDF (htm_Dane2).
''' </summary>
Public Class fm_EdytorWzorowWez
    Inherits fm_EdytorWzorow

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        TypWzorca = Form1.IdWiadomosciEnum.WezwanieEmail
    End Sub

    Protected Overrides Sub PokazDodatkowe()
        tx_TrescPDF.Text = TrescPDF
        cmb_WezwanieTyp.SelectedIndex = If(WezwanieTyp >= 1 AndAlso WezwanieTyp <= 3, WezwanieTyp - 1, -1)
        num_WezwanieDni.Value = Math.Min(Math.Max(WezwanieDni, 0), num_WezwanieDni.Maximum)
    End Sub

    Protected Overrides Function PobierzDodatkowe() As Boolean
        If cmb_WezwanieTyp.SelectedIndex < 0 Then
            Wspolne_RALSAZA.TipShowUni(cmb_WezwanieTyp, ToolTip1, "Wybierz rodzaj wezwania", True, 1.5D)
            Return False
        End If
        WezwanieTyp = cmb_WezwanieTyp.SelectedIndex + 1
        WezwanieDni = CInt(num_WezwanieDni.Value)
        TrescPDF = tx_TrescPDF.Text
        Return True
    End Function

    Private Sub bt_PodgladPDF_Click(sender As Object, e As EventArgs) Handles bt_PodgladPDF.Click
        fm_konfiguracja.PodgladDokum(tx_TrescPDF.Text)
    End Sub
End Class
