Public Class fm_konfiguracja_bazy

    Inherits Form
    Public Enum RodzajUzyciaEnum
        Logowanie
        ZmianaBazy
    End Enum
    Public Enum RodzajBazLoginEnum
        SqlServerLoginWpisywany
    End Enum
    Public Enum ZapiszWybranaBazeEnum
        ZapiszWybranaBaze
        LogowanieDoBazyNawetJakJestJedna
        ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy
    End Enum
    Public Property XMLDirFullAccess As Boolean
    Public Function Init(Wlasciciel As Form, Rodzaj As RodzajUzyciaEnum, RegProj As String, RegProjXml As String, RodzajLogin As RodzajBazLoginEnum,
                         Serwer As String, Login As String, Haslo As String, WinAuth As Boolean, Zapisz As ZapiszWybranaBazeEnum, p11 As String) As Boolean
        Return True
    End Function
    Public ReadOnly Property com_dll As Boolean
    Public ReadOnly Property SQLWybranaBaza As String
    Public ReadOnly Property com_GTUserID As Integer
    Public ReadOnly Property com_GTUserNazwiskoImie As String
    Public ReadOnly Property com_GTUserPasswd As String
    Public ReadOnly Property fmResult As Boolean
    Public Sub UstawSQLDaneBaza(ByRef Baza As Wspolne_RALSAZA.StructBazaSQL_NonCOM)
    End Sub

#Region "Main Functions"

    ''' <summary>
    ''' Explicit empty constructor; creating an instance has no side effects.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

End Class
