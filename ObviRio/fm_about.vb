''' <summary>
''' An about box that also serves as a splash screen. The caller sets SplashTime, then calls init,
''' which builds the controls and shows the form modally. On load, the splash mode only shrinks the
''' program name to fit. The full mode fills the NIP, licence-holder and licence-number labels from
''' Form1's shared licence fields, shrinking each to fit. After the form is shown, the splash mode
''' closes itself once SplashTime has passed.
''' </summary>
Public Class fm_about
    Public SplashScreen As Boolean = True
    Public SplashTime As Integer = 0
    Public LicenseLoaded As Boolean = False
    Dim LPokazWersjaUprawnien As Boolean = False
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Public InitOK As Boolean = False

    Private Sub Form_Load(ByVal sendes As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim tip As ToolTip = New ToolTip
        Dim Wersja_Invariant As String
        If SplashScreen Then
            ' InitOK is set by init, so components built there are not built a second time here.
            If Not InitOK Then InitializeComponent()
            Dim font As Single = 9.75
            ' Shrinks the font in 0.25-point steps until the label is at most 295 wide. It stops
            ' at 5.0 at the latest, after 19 steps from 9.75.
            Do While (lb_program_nazwa.Width > 295) And (font > 5)
                font = font - 0.25
                lb_program_nazwa.Font = New Font("Microsoft Sans Serif", font, FontStyle.Bold)
            Loop

            Application.DoEvents()
            Threading.Thread.Sleep(500)
        Else
            Dim font As Single = 9.75
            Do While (lb_program_nazwa.Width > 295) And (font > 5)
                font = font - 0.25
                lb_program_nazwa.Font = New Font("Microsoft Sans Serif", font, FontStyle.Bold)
            Loop

            tip.IsBalloon = True
            Dim liNip = Form1.okNip.Trim.Split(",")
            If liNip.Length > 4 Then
                Wersja_Invariant = "Wiele NIPów (" & liNip.Length.ToString & ")"
                Dim tooltipText As String = "Licencja dla NIP:"
                For Each ni In liNip
                    tooltipText = tooltipText & Environment.NewLine & ni
                Next
                tip.SetToolTip(Me.lb_nip, tooltipText)
                tip.SetToolTip(Me.lic_numer, tooltipText)
                tip.SetToolTip(Me.lb_nazwa, tooltipText)
                tip.SetToolTip(Me.lictxt, tooltipText)
            Else
                Wersja_Invariant = "NIP: " & Form1.okNip.Trim
            End If
            If Form1.licNazwa.Length = 0 Then
                lictxt.Visible = False
                lb_nazwa.Visible = False
            Else
                ' Line breaks become spaces, so the holder name stays on a single line for the
                ' width check below.
                lb_nazwa.Text = Form1.licNazwa.Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, " ")
                lb_nazwa.Visible = True
                lictxt.Visible = True
            End If
            If Form1.Licencja_Numer > 0 Then
                lic_numer.Visible = True
                ' When LicencjaOpcje equals 99999, the label shows DataWaznosci as a Polish-format
                ' date instead of the licence number.
                If Form1.LicencjaOpcje = 99999 Then
                    lic_numer.Text = "Licencja czasowa do dnia: " & dt2str(Form1.DataWaznosci, Daty2StrEnum.Dt2StrPolska)
                Else
                    lic_numer.Text = "Numer Licencji: " & Form1.Licencja_Numer.ToString & If(LPokazWersjaUprawnien, " (Poziom uprawnień: " & Form1.WersjaUprawenien.ToString & ")", "")
                End If
            Else
                lic_numer.Visible = False
            End If
            font = 8.25
            If Not String.IsNullOrEmpty(Wersja_Invariant) Then
                lb_nip.Text = Wersja_Invariant
                lb_nip.Visible = Form1.okNip.Trim.Length > 0
                Application.DoEvents()
                Do While (lb_nip.Width > 295) And (font > 5)
                    font = font - 0.25
                    lb_nip.Font = New Font("Microsoft Sans Serif", font, FontStyle.Regular)
                Loop
                Me.Refresh()
                Application.DoEvents()

                font = 8.25
                ' The holder-name label gets its own shrink loop, reset to 8.25 and using the
                ' default style, not the NIP label's size.
                Do While (lb_nazwa.Width > 295) And (font > 5)
                    font = font - 0.25
                    lb_nazwa.Font = New Font("Microsoft Sans Serif", font)
                Loop
            End If
            Me.Refresh()
            Application.DoEvents()
        End If
    End Sub
    Private Sub Form_Load_s(ByVal sendes As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Runs only after the form is visible. A SplashTime of 0 leaves a splash form open until
        ' it is closed some other way.
        If SplashScreen And SplashTime > 0 Then
            Dim CZEKAWKA As Byte
            ' The milliseconds become a count of 100 ms waits stored in a Byte. For example, 1500
            ' gives 15 waits of about 1.5 s in total.
            CZEKAWKA = SplashTime / 100
            For I As Byte = 1 To CZEKAWKA
                ' Pumping messages between the short sleeps keeps the splash painted while it
                ' waits.
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next
            Me.Close()
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Change the color of the link text by setting LinkVisited
        ' to True.
        LinkLabel1.LinkVisited = True
        'Call the Process.Start method to open the default browser 
        'with a URL:
        System.Diagnostics.Process.Start("https://www.firma.example")
    End Sub

    ''' <summary>
    ''' SplashScreen is set before the controls are built, because Form_Load reads it. ShowDialog
    ''' blocks the caller until the form closes.
    ''' </summary>
    Sub init(Optional FormSplashScreen As Boolean = False, Optional PokazWersjeUprawnien As Boolean = False)
        Me.SplashScreen = FormSplashScreen
        InitializeComponent()
        InitOK = True
        LPokazWersjaUprawnien = PokazWersjeUprawnien
        If Form1.okNip.Trim.Length = 0 Then Me.lb_nip.Visible = False
        ' Removing the control box leaves OK_Button, or the timed close, as the way to dismiss the
        ' form.
        Me.ControlBox = False
        Me.ShowDialog()
    End Sub
End Class
