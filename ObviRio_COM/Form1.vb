''' <summary>
''' Holds program-wide shared settings; the values assigned here stay in effect until other code
''' sets them.
''' </summary>
Public Class Form1
    Public Const reg_proj = "Wysyłka Faktur Wezwań Należności"
    Public Shared reg_proj_Wersja As String = "1.0 11.06.2021"
    Public Shared oknip As String = "111-11-11-111"
    Public Shared licnazwa As String = "Wersja Demonstracyjna"
    Public Shared demo As Boolean = False
    Public Shared demodata As DateTime = CDate("2011/09/30")
    Public Shared Licencja_Numer As Integer = 0
    Public Shared WersjaUprawenien As Integer = 100 'NOWA WERSJA
    Public Shared SerwisInsert As Boolean = False
    Public Shared Login_Serwis As String = ""
    Public Shared Haslo_Serwis As String
    Public Shared Data_Waznosci_Hasla As Date
    Public Shared Master_Haslo_Serwis As String
    Public Shared Liczba_Stanowisk As Integer
    Public Shared ProgramNumer As Byte = 7 'zestawienia magazynu
End Class
