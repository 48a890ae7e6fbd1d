' Displays a small progress window with an optional bar and message, centred on a caller form. The
' window runs on a BackgroundWorker thread that has its own message loop. PgStart launches the
' worker and waits for the window. ProgressInfo and ProgressPercent then marshal changes to that
' thread with Invoke, and PgStop closes the window the same way. LbgwLogResult_work gates these
' calls: it is True from PgStart until the worker's loop ends.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class ProgresInfoBar
    Private WithEvents LbgwLogResult As System.ComponentModel.BackgroundWorker
    Private LbgwLogResult_work As Boolean = False
    Private Lffm As ProgresInfoBar_fm = Nothing
    Private LPGVisible As Boolean = False
    Private LTXVisible As Boolean = False
    Private LTXInfo As String = ""
    ''' <summary>
    ''' Holds the last percentage sent, so a repeated value skips the cross-thread Invoke.
    ''' </summary>
    Private LPrc As Integer = 0
    Private LForm As Form
    ''' <summary>
    ''' Holds the caller form's TopMost as found at PgStart; PgStop restores it.
    ''' </summary>
    Private LFormTopMost As Boolean

    Public ReadOnly Property ProgressWork() As Boolean
        Get
            Return LbgwLogResult_work
        End Get
    End Property

    ''' <summary>
    ''' The progress form is created and run on the worker thread. This call blocks, polling every
    ''' 500 ms, until that thread has assigned Lffm and its window exists (PgStop invokes on it).
    ''' </summary>
    Public Sub PgStart(ByVal ProgressBarVisible As Boolean, ByVal TextInfoVisible As Boolean, ByVal MeForm As Form, Optional ByVal TextInfo As String = "")
        LPGVisible = ProgressBarVisible
        LTXVisible = TextInfoVisible
        LTXInfo = TextInfo
        LForm = MeForm
        LFormTopMost = MeForm.TopMost
        LbgwLogResult = New System.ComponentModel.BackgroundWorker With {
                        .WorkerSupportsCancellation = True
                     }
        ' Set before the worker starts, so ProgressWork and the update methods see the session as
        ' running at once.
        LbgwLogResult_work = True
        LbgwLogResult.RunWorkerAsync()

        Application.DoEvents()

        While Lffm Is Nothing OrElse Not Lffm.IsHandleCreated
            Threading.Thread.Sleep(500)
        End While

    End Sub

    Private Sub bw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles LbgwLogResult.DoWork
        Dim work_screen As Rectangle

        LbgwLogResult_work = True
        Lffm = New ProgresInfoBar_fm
        Lffm.InitializeComponent()
        ' If the caller form is smaller than the progress form in either dimension, the window is
        ' centred in the working area of the caller's screen; otherwise it is centred over the
        ' caller. Example: a caller at (100, 50) sized 800x600 and a 300x100 window give (350,
        ' 300).
        If LForm.Width < Lffm.Width Or LForm.Height < Lffm.Height Then
            work_screen = Screen.GetWorkingArea(LForm.Location)
            Lffm.StartPoint = New Point(CInt((work_screen.Width - Lffm.Width) / 2), CInt((work_screen.Height - Lffm.Height) / 2))
        Else
            Lffm.StartPoint = New Point(CInt(LForm.Location.X + (LForm.Width - Lffm.Width) / 2), CInt(LForm.Location.Y + (LForm.Height - Lffm.Height) / 2))
        End If
        Lffm.pg_info.Visible = LPGVisible
        Lffm.pg_info.Value = 0

        Lffm.lb_info.Text = LTXInfo
        If Not (String.IsNullOrEmpty(LTXInfo)) Then
            ' Called directly, not through Invoke, because the form was created on this thread and
            ' its loop is not running yet.
            SetLog_TS(LTXInfo)
        End If
        Lffm.lb_info.Visible = LTXVisible

        ' With only the bar shown, the window ends at the bar's bottom. With only text, the label
        ' moves up to the bar's position and the window ends at the label's bottom. Other
        ' combinations keep the designed size.
        If LPGVisible = True AndAlso LTXVisible = False Then
            Lffm.Size = New System.Drawing.Size(Lffm.Width, Lffm.pg_info.Height + Lffm.pg_info.Location.Y)
        End If
        If LPGVisible = False AndAlso LTXVisible = True Then
            Lffm.lb_info.Location = New System.Drawing.Point(Lffm.lb_info.Location.X, Lffm.pg_info.Location.Y)
            Lffm.Size = New System.Drawing.Size(Lffm.Width, Lffm.lb_info.Height + Lffm.lb_info.Location.Y)
        End If
        Lffm.TopMost = True
        ' Application.Run runs a message loop on this worker thread. Every later change to the
        ' form must therefore go through Lffm.Invoke. (A modal loop here would disable every other
        ' open form under Mono.)
        Application.Run(Lffm)
        Lffm.Close()
        Lffm.Dispose()
        Lffm = Nothing
        LbgwLogResult_work = False
        LbgwLogResult.CancelAsync()
    End Sub

    Private Sub bw_Complete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles LbgwLogResult.RunWorkerCompleted
        ' Cleans up here too if DoWork stopped before its own cleanup, because this event is
        ' raised even when DoWork throws.
        If Not (Lffm Is Nothing) Then
            Lffm.Close()
            Lffm.Dispose()
            Lffm = Nothing
        End If
        LbgwLogResult_work = False
    End Sub

    Public Sub ProgressInfo(ByVal opis As String)
        If LbgwLogResult_work = True Then
            Try
                Dim ds As New DelegateSetLog(AddressOf SetLog_TS)
                If Lffm IsNot Nothing Then
                    ' Invoke blocks until SetLog_TS has run on the form's thread. Exceptions, such
                    ' as the form closing between the check and the call, are swallowed so that
                    ' reporting progress never fails the caller.
                    Lffm.Invoke(ds, New Object() {opis})
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub ProgressPercent(ByVal prc As Integer)
        If LbgwLogResult_work = True Then
            If prc <> LPrc Then
                Try
                    LPrc = prc
                    Dim ds As New DelegateSetProcent(AddressOf SetProcent_TS)
                    If Lffm IsNot Nothing Then
                        Lffm.Invoke(ds, New Object() {prc})
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub SetClose_TS()
        Lffm.TopMost = False
        Lffm.Refresh()
        Application.DoEvents()
        Lffm.Close()
    End Sub

    Private Sub SetProcent_TS(ByVal prc As Integer)
        ' Clamped to the bar's range: 150 shows 100, and -5 shows 0.
        Lffm.pg_info.Value = If(prc >= 100, 100, If(prc <= 0, 0, prc))
        Lffm.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub SetLog_TS(ByVal opis As String)
        Lffm.lb_info.Text = opis
        Lffm.Refresh()
        Application.DoEvents()
        ' A label narrower than the bar is centred under it; a wider label keeps its position.
        If Lffm.pg_info.Width > Lffm.lb_info.Width Then
            Lffm.lb_info.Location = New Point(CInt(Lffm.pg_info.Location.X + Int((Lffm.pg_info.Width - Lffm.lb_info.Width) / 2)), Lffm.lb_info.Location.Y)
        End If
    End Sub

    ''' <summary>
    ''' Invoke returns once SetClose_TS has run, but the worker's cleanup may still be in progress,
    ''' so ProgressWork can stay True briefly.
    ''' </summary>
    Public Sub PgStop()
        If LbgwLogResult_work = True Then
            Dim ds As New DelegateClose(AddressOf SetClose_TS)
            If Lffm IsNot Nothing Then
                ' Closing the form ends Application.Run on the worker thread, which then disposes
                ' the form and clears the work flag.
                Lffm.Invoke(ds)
            End If

            ' The caller form is raised and made topmost for a moment to regain the foreground,
            ' and then its saved TopMost is restored.
            LForm.BringToFront()
            LForm.TopMost = True
            Application.DoEvents()
            LForm.TopMost = LFormTopMost
        End If
    End Sub

    Delegate Sub DelegateSetProcent(ByVal prc As Integer)
    Delegate Sub DelegateSetLog(ByVal opis As String)
    Delegate Sub DelegateClose()
End Class
