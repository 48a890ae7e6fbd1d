Public Class UpdateProgramVersion
    Public Sub New(p1 As String, p2 As String, p3 As Integer)
    End Sub
    Public Sub Init(UrlXml As String, RegProjXml As String, p3 As Integer, p4 As Boolean, MenuPomoc As ToolStripMenuItem, Pasek As ToolStripProgressBar,
                    ObrazekNowaWersja As PictureBox, LabelStatus As ToolStripStatusLabel, WersjaUprawnien As Integer, WersjaProgramuInt As Integer,
                    NazwaProgramuGT As String, Licencja As RALSAZALicense)
    End Sub
    Public Sub HideUpdateMenu()
    End Sub
    Public Sub SetUpPictureNewVersion(p1 As Object)
    End Sub
    Public Function UpdateInfoVersion() As Boolean
        Return False
    End Function
    Public ReadOnly Property NewProgramVersion As Integer
    Public Function DownloadUpdateFiles(p1 As String, p2 As String, Pasek As ToolStripProgressBar) As Boolean
        Return False
    End Function
    Public Function UpdateMainProgram(p1 As String) As Boolean
        Return False
    End Function
End Class
