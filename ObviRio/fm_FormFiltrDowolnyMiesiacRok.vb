''' <summary>
''' Formularz do wybierania miesiąca i roku
''' </summary>
Public Class fm_FormFiltrDowolnyMiesiacRok
    ''' <summary>
    ''' Wybrany miesiąc + rok
    ''' </summary>
    Public Property WybranyMiesiac As Date = Date.Today
    ''' <summary>
    ''' Czy naciśnięto OK?
    ''' </summary>
    Public Property CzyOK As Boolean = False
    ''' <summary>
    ''' na etykietę przycisku
    ''' </summary>
    Public Property NazwaLink As String = ""
    ''' <summary>
    ''' Flaga określająca czy formularz przeznaczony dla wyboru roku czy miesiąca
    ''' </summary>
    Private LCzyMiesiac As Boolean = False
    ''' <summary>
    ''' inicujacja formularza
    ''' </summary>
    ''' <param name="CzyMiesiac">czy miesiac czy rok</param>
    Public Sub InitForm(CzyMiesiac As Boolean)
        InitializeComponent()
        ' The mode flag is kept for the OK handler. InitForm builds the controls itself, so it
        ' must be called before the form is shown.
        LCzyMiesiac = CzyMiesiac
        If CzyMiesiac Then
            Dim DT As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            ' Month names come from the current culture, so combo index i stands for month i+1.
            For i As Integer = 1 To 12
                Me.cmb_mc.Items.Add(DT.GetMonthName(i))
            Next
            ' This preselects the month of WybranyMiesiac, which a caller may set before InitForm.
            ' For example, March gives index 2.
            Me.cmb_mc.SelectedIndex = Me.WybranyMiesiac.Month - 1
        Else
            ' Year mode hides the month combo and moves the remaining controls left to close the
            ' gap.
            Me.cmb_mc.Visible = False
            Me.lk_mc.Text = "Rok:"
            Me.Text = "Dowolny rok"
            Me.num_rok.Location = New Point(Me.num_rok.Location.X - 100, Me.num_rok.Location.Y)
            Me.bt_OK.Location = New Point(Me.lk_mc.Location.X, Me.bt_OK.Location.Y)
            Me.bt_Anuluj.Location = New Size(Me.lk_mc.Location.X + Me.bt_OK.Size.Width + 15, Me.bt_Anuluj.Location.Y)
            Me.lk_mc.Location = New Point(Me.lk_mc.Location.X + 30, Me.lk_mc.Location.Y)
            ' The window narrows by 70 pixels to fit the reduced year-only layout.
            Me.ClientSize = New Point(Me.ClientSize.Width - 70, Me.ClientSize.Height)
        End If
        ' Years outside 1970–2099 are not copied, so the spinner keeps its designer default.
        If WybranyMiesiac.Year >= 1970 AndAlso WybranyMiesiac.Year <= 2099 Then Me.num_rok.Value = WybranyMiesiac.Year
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        Me.CzyOK = False
        Me.Close()
    End Sub

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        ' Both modes need a year from 1970 to 2099. Month mode also needs a month chosen in the
        ' combo.
        If (Me.LCzyMiesiac = True AndAlso Me.cmb_mc.SelectedIndex >= 0 AndAlso Me.num_rok.Value >= 1970 AndAlso Me.num_rok.Value <= 2099) OrElse (Me.LCzyMiesiac = False AndAlso Me.num_rok.Value >= 1970 AndAlso Me.num_rok.Value <= 2099) Then
            Me.CzyOK = True
            If Me.LCzyMiesiac Then
                Me.NazwaLink = Me.cmb_mc.Text & " " & Me.num_rok.Value.ToString
                ' The result is always the first day of the month. For example, index 4 with year
                ' 2024 gives 1 May 2024.
                Me.WybranyMiesiac = New Date(Me.num_rok.Value, Me.cmb_mc.SelectedIndex + 1, 1)
            Else
                Me.NazwaLink = "Rok: " & Me.num_rok.Value.ToString
                ' Year mode stores 1 January of the chosen year.
                Me.WybranyMiesiac = New Date(Me.num_rok.Value, 1, 1)
            End If
            Me.Close()
        Else
            ' Invalid input closes the form as if cancelled and clears the label, so callers must
            ' check CzyOK.
            Me.CzyOK = False
            Me.NazwaLink = ""
            Me.Close()
        End If
    End Sub

End Class
