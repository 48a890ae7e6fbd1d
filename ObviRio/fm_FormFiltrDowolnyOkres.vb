''' <summary>
''' Formularz do wybierania daty "od" i "do"
''' </summary>
Public Class fm_FormFiltrDowolnyOkres
    ''' <summary>
    ''' Flaga określająca czy formularz jest przeznaczony do wyboru tylko dnia
    ''' </summary>
    Public TylkoWyborDnia As Boolean = False
    ''' <summary>
    ''' Czy naciśnięto OK
    ''' </summary>
    Public Property CzyOK As Boolean = False
    ''' <summary>
    ''' etykieta przycisku
    ''' </summary>
    Public Property NazwaLink As String = ""
    Public Property DataOd As Date = Date.Today
    Public Property DataDo As Date = Date.Today
    ''' <summary>
    ''' inicjacja formularza
    ''' </summary>
    Public Sub InitForm()
        InitializeComponent()
        ' Dates outside 1900–2099 are not copied, so the picker keeps its default value.
        If Me.DataOd >= #1/1/1900# AndAlso Me.DataOd <= #12/31/2099# Then Me.dtOd.Value = Me.DataOd
        ' Single-day mode reuses dtOd and hides the second picker and its label.
        If TylkoWyborDnia Then
            Me.lk_dt1.Text = "Wybierz dzień:"
            Me.lk_dt2.Visible = False
            Me.dtDo.Visible = False
        Else
            If Me.DataDo >= #1/1/1900# AndAlso Me.DataDo <= #12/31/2099# Then Me.dtDo.Value = Me.DataDo
        End If
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        Me.CzyOK = False
        Me.Close()
    End Sub

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        If TylkoWyborDnia Then
            Me.DataOd = Me.dtOd.Value
            ' Both ends get the same date, so callers can treat a single day as a one-day range.
            Me.DataDo = Me.dtOd.Value
            Me.NazwaLink = dt2str(Me.DataOd, Daty2StrEnum.Dt2StrPolska)
        Else
            ' A reversed range keeps the form open. Focus returns to the start date, a warning
            ' sound plays, and CzyOK is not set.
            If Me.dtDo.Value < Me.dtOd.Value Then
                Me.dtOd.Focus()
                System.Media.SystemSounds.Exclamation.Play()
                Exit Sub
            Else
                Me.DataOd = Me.dtOd.Value
                Me.DataDo = Me.dtDo.Value
            End If
            ' The label joins both dates in the Dt2StrPolska format with a dash between them.
            Me.NazwaLink = dt2str(Me.DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(Me.DataDo, Daty2StrEnum.Dt2StrPolska)
        End If
        ' This is reached only with accepted dates, so CzyOK true means DataOd and DataDo hold the
        ' user's choice.
        Me.CzyOK = True
        Me.Close()
    End Sub

End Class
