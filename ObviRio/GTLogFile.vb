''' <summary>
''' The program's run log. Every entry is kept in memory (LLogInfo, sent by e-mail after an
''' unattended run) and, when ZapisDoPliku is set, appended to the day's file Log_yyyyMMdd.txt in
''' the log folder. ZapiszLog may be called from the sending threads at the same time.
''' </summary>
Public Class GTLogFile
    Public Class LogInfo
        Public DT As Date
        Public Opis As String
        Public IsError As Boolean
    End Class

    Private ReadOnly _Blokada As New Object
    Private ReadOnly _Wpisy As New List(Of LogInfo)
    Private ReadOnly _ZapisDoPliku As Boolean
    Private ReadOnly _TylkoBledyDoPliku As Boolean
    Private ReadOnly _Katalog As String

    ''' <param name="ZapisDoPliku">write entries to the log file as well</param>
    ''' <param name="KatalogLogu">folder of the log file (created when missing)</param>
    ''' <param name="TylkoBledyDoPliku">write only the errors to the file (memory keeps all)</param>
    Public Sub New(ZapisDoPliku As Boolean, KatalogLogu As String, TylkoBledyDoPliku As Boolean)
        _ZapisDoPliku = ZapisDoPliku AndAlso Not String.IsNullOrEmpty(KatalogLogu)
        _Katalog = KatalogLogu
        _TylkoBledyDoPliku = TylkoBledyDoPliku
    End Sub

    ''' <summary>The file today's entries go to ("" when nothing is written to a file).</summary>
    Public ReadOnly Property PlikLogu As String
        Get
            If Not _ZapisDoPliku Then Return ""
            Return IO.Path.Combine(_Katalog, "Log_" & Date.Now.ToString("yyyyMMdd") & ".txt")
        End Get
    End Property

    Public Sub ZapiszLog(Opis As String, CzyBlad As Boolean)
        Dim Wpis As New LogInfo With {.DT = Date.Now, .Opis = If(Opis, ""), .IsError = CzyBlad}
        SyncLock _Blokada
            _Wpisy.Add(Wpis)
            If _ZapisDoPliku AndAlso (CzyBlad OrElse Not _TylkoBledyDoPliku) Then
                ' A log that cannot be written must not stop the run.
                Try
                    IO.Directory.CreateDirectory(_Katalog)
                    IO.File.AppendAllText(PlikLogu, Wpis.DT.ToString("yyyy-MM-dd HH:mm:ss") & If(CzyBlad, " BŁĄD ", " ") & Wpis.Opis & Environment.NewLine, Text.Encoding.UTF8)
                Catch ex As Exception
                End Try
            End If
        End SyncLock
    End Sub

    ''' <summary>A copy of the entries so far, in order, safe to iterate while threads still log.</summary>
    Public ReadOnly Property LLogInfo As List(Of LogInfo)
        Get
            SyncLock _Blokada
                Return New List(Of LogInfo)(_Wpisy)
            End SyncLock
        End Get
    End Property
End Class
