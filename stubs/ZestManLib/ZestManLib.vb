' Stand-in for ZestManLib, the host's add-in interfaces that Subiekt GT hands to its add-ins.
' IZestawienieComDane carries what the add-in reads: the warehouse chosen in the host, the SQL
' connection of the open company and the logged-in operator (password in the stored form of
' pd_Uzytkownik.uz_Haslo). The real host hands its own object; stubs/SubiektHost fills one.
Namespace ZestManLib
    Public Interface IZestawienieWlasne
        ReadOnly Property Nazwa As String
        ReadOnly Property Opis As String
        ReadOnly Property Programy As Integer
        Sub Wykonaj(pZestawienieComDane As IZestawienieComDane)
    End Interface
    Public Interface IZestawienieComDane
        ReadOnly Property MagazynId As Integer
        ReadOnly Property Serwer As String
        ReadOnly Property Baza As String
        ReadOnly Property AutentykacjaWindows As Boolean
        ReadOnly Property Login As String
        ReadOnly Property Haslo As String
        ReadOnly Property UzytkownikId As Integer
        ReadOnly Property UzytkownikNazwa As String
        ReadOnly Property UzytkownikHaslo As String
    End Interface
End Namespace
