' Stand-in for ZestManLib, the host's add-in interfaces that Subiekt GT hands to its add-ins.
Namespace ZestManLib
    Public Interface IZestawienieWlasne
        ReadOnly Property Nazwa As String
        ReadOnly Property Opis As String
        ReadOnly Property Programy As Integer
        Sub Wykonaj(pZestawienieComDane As IZestawienieComDane)
    End Interface
    Public Interface IZestawienieComDane
        ReadOnly Property MagazynId As Integer
    End Interface
End Namespace
