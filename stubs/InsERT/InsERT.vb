' Stand-in for InsERT Sfera, the COM automation of the host program Subiekt GT / Navireo,
' which is not on this machine. Plain stand-in: only the members ObviRio calls.
Namespace InsERT
    Public Class GT                                   ' New InsERT.GT With {...}  Form1.2.vb:366
        Public Property Produkt As ProduktEnum
        Public Property Serwer As String
        Public Property Baza As String
        Public Property [Operator] As String
        Public Property OperatorHaslo As String
        Public Property Autentykacja As AutentykacjaEnum
        Public Property Uzytkownik As String
        Public Property UzytkownikHaslo As String
        Public Function Uruchom(a As Integer, b As Integer) As Subiekt   ' oSGT = oGT.Uruchom(0, 22)
            Return Nothing
        End Function
    End Class
    Public Class Okno                                  ' unnamed in code: oSGT.Okno.Widoczne = False
        Public Property Widoczne As Boolean
    End Class
    Public Class KontrahenciManager                    ' unnamed in code
        Public Function WczytajKontrahentaWg(Wartosc As Object, Wg As KontrahentParamWyszukEnum) As Kontrahent
            Return Nothing
        End Function
    End Class
    Public Class TowaryManager                         ' unnamed in code
        Public Function WczytajTowarWg(Wartosc As Object, Wg As TowarParamWyszukEnum) As Towar
            Return Nothing
        End Function
    End Class
    Public Class Subiekt
        Public ReadOnly Property Okno As Okno
        Public ReadOnly Property SuDokumentyManager As SuDokumentyManager
        Public ReadOnly Property KontrahenciManager As KontrahenciManager
        Public ReadOnly Property TowaryManager As TowaryManager
        Public ReadOnly Property EFakturyKSeFManager As EFakturyKSeFManager
        Public Sub Zakoncz()
        End Sub
    End Class
    Public Class Navireo                               ' New InsERT.Navireo  Form1.2.vb:343
        Public Sub Zaloguj(Serwer As String, AutentykacjaSQL As AutentykacjaEnum, LoginSQL As String, HasloSQL As String, Baza As String,
                           p6 As String, p7 As String, AutentykacjaGT As AutentykacjaEnum, OperatorId As Integer, OperatorHaslo As String)
        End Sub
        Public ReadOnly Property SuDokumentyManager As SuDokumentyManager
        Public ReadOnly Property KontrahenciManager As KontrahenciManager
        Public ReadOnly Property TowaryManager As TowaryManager
        Public ReadOnly Property EFakturyKSeFManager As EFakturyKSeFManager
        Public Sub Zakoncz()
        End Sub
    End Class
    Public Enum ProduktEnum
        gtaProduktSubiekt = 1
        gtaProduktRachmistrz
        gtaProduktRewizor
        gtaProduktGratyfikant
        gtaProduktGestor
    End Enum
    Public Enum AutentykacjaEnum : gtaAutentykacjaWindows : gtaAutentykacjaMieszana : End Enum
    Public Enum StatusKSeFEnum : gtaStatusKSeFDoWyslania : End Enum
    Public Enum TrybOczekiwaniaNaNrKSeFEnum : gtaTrybOczekiwaniaNaNrKSeFCzekaj : End Enum
    Public Enum KontrahentParamWyszukEnum : gtaKontrahentWgIdentyfikatora : End Enum
    Public Enum TowarParamWyszukEnum : gtaTowarWgIdentyfikatora : End Enum
    Public Enum TypPlikuEnum : gtaTypPlikuPDF : End Enum
    Public Class SuPozycje                             ' unnamed in code: oDok.Pozycje
        Public ReadOnly Property Liczba As Integer
        Public Function Element(Indeks As Integer) As SuPozycja
            Return Nothing
        End Function
    End Class
    Public Class SuPozycjeVat                          ' unnamed in code: oDok.PozycjeVat (For Each ... As SuVat)
        Implements IEnumerable
        Public ReadOnly Property Liczba As Integer
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Nothing
        End Function
    End Class
    Public Class SuDokument
        Public ReadOnly Property Identyfikator As Object
        Public ReadOnly Property KontrahentId As Object
        Public ReadOnly Property NumerPelny As Object
        Public ReadOnly Property DataWystawienia As Object
        Public ReadOnly Property DataZakonczeniaDostawy As Object
        Public ReadOnly Property WalutaSymbol As Object
        Public ReadOnly Property Pozycje As SuPozycje
        Public ReadOnly Property PozycjeVat As SuPozycjeVat
        Public ReadOnly Property Wystawil As Object
        Public ReadOnly Property WartoscNetto As Object
        Public ReadOnly Property WartoscVat As Object
        Public ReadOnly Property WartoscBrutto As Object
        Public ReadOnly Property KwotaDoZaplaty As Object
        Public ReadOnly Property PlatnoscKredytKwota As Object
        Public ReadOnly Property PlatnoscKredytTermin As Object
        Public ReadOnly Property Uwagi As Object
        Public ReadOnly Property DokumentDefiniowalnyId As Object
        Public ReadOnly Property KategoriaId As Object
        Public ReadOnly Property Typ As Object
        Public ReadOnly Property Podtyp As Object
        Public ReadOnly Property StatusKSeF As StatusKSeFEnum
        Public Sub Zamknij()
        End Sub
        Public Sub DrukujDoPliku(Plik As String, Typ As TypPlikuEnum)
        End Sub
        Public Sub DrukujDoPlikuWgWzorca(WzorzecId As Integer, Plik As String, Typ As TypPlikuEnum)
        End Sub
    End Class
    Public Class SuDokumentyManager
        Public Function WczytajDokument(Id As Object) As SuDokument
            Return Nothing
        End Function
    End Class
    Public Class EFakturyKSeFManager
        Public Sub SprawdzPoprawnoscEFakturyKSeF(DokId As Integer)
        End Sub
        Public Sub GenerujEFaktureKSeF(DokId As Integer)
        End Sub
        Public Function WyslijEFakturyKSeF(DokIds As Integer(), Tryb As TrybOczekiwaniaNaNrKSeFEnum) As OperacjaWTle
            Return Nothing
        End Function
    End Class
    Public Class OperacjaWTle
        Public ReadOnly Property Zakonczona As Boolean
        Public ReadOnly Property Opis As String
        Public ReadOnly Property Status As String
        Public ReadOnly Property Blad As String
        Public Sub Przerwij()
        End Sub
    End Class
    Public Class SuPozycja
        Public ReadOnly Property Lp As Object
        Public ReadOnly Property UslugaJednorazowa As Boolean
        Public ReadOnly Property TowarId As Object
        Public ReadOnly Property UslJednNazwa As Object
        Public ReadOnly Property UslJednPKWiU As Object
        Public ReadOnly Property Opis As Object
        Public ReadOnly Property TowarNazwa As Object
        Public ReadOnly Property TowarOpis As Object
        Public ReadOnly Property TowarPKWiU As Object
        Public ReadOnly Property Jm As Object
        Public ReadOnly Property IloscJm As Object
        Public ReadOnly Property CenaNettoPrzedRabatem As Object
        Public ReadOnly Property RabatProcent As Object
        Public ReadOnly Property CenaNettoPoRabacie As Object
        Public ReadOnly Property VatProcent As Object
        Public ReadOnly Property WartoscNettoPoRabacie As Object
        Public ReadOnly Property WartoscVatPoRabacie As Object
        Public ReadOnly Property WartoscBruttoPoRabacie As Object
    End Class
    Public Class SuVat
        Public ReadOnly Property VatProcent As Object
        Public ReadOnly Property WartoscNetto As Object
        Public ReadOnly Property WartoscVat As Object
        Public ReadOnly Property WartoscBrutto As Object
    End Class
    Public Class Kontrahent
        Public ReadOnly Property Item(Nazwa As String) As Object   ' oKntr.Item("1.KOD ODBIORCY SAP TORVADOR")
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Symbol As Object
        Public ReadOnly Property NazwaPelna As Object
        Public ReadOnly Property KodPocztowy As Object
        Public ReadOnly Property Miejscowosc As Object
        Public ReadOnly Property NIP As Object
        Public Sub Zamknij()
        End Sub
    End Class
    Public Class Towar
        Public ReadOnly Property Item(Nazwa As String) As Object   ' oTw.Item("OPIS JM TORVADOR")
            Get
                Return Nothing
            End Get
        End Property
        Public Sub Zamknij()
        End Sub
    End Class
    Public Class SuDokumentyLista                      ' only declared: Form1.vb:81 (field PoDokLista, never used)
    End Class
End Namespace

