' Stand-in for InsERT Sfera, the COM automation of the host program Subiekt GT / Navireo,
' which is not on this machine. Plain stand-in: only the members ObviRio calls. Logging in opens
' an own SqlConnection to the Subiekt database; documents, contractors, products and their custom
' fields (pw_Pole/pw_Dane) are read from it, and a document "prints" to a plain PDF of its own
' data through iTextSharp.LGPLv2.Core (no print templates are rendered).
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace InsERT
    ''' <summary>The open connection of a logged-in Sfera object and the reads the members share.</summary>
    Public Class SesjaSfery
        Friend ReadOnly Polaczenie As SqlConnection
        Friend Sub New(Serwer As String, Baza As String, WinAuth As Boolean, Login As String, Haslo As String)
            Polaczenie = New SqlConnection("server=" & Serwer & ";database=" & Baza & ";" & If(WinAuth, "Integrated Security=SSPI", "uid=" & Login & ";pwd=" & Haslo) & ";Application Name=InsERT Sfera")
            Polaczenie.Open()
        End Sub
        Friend Function Wybierz(Zapytanie As String, ParamArray Wartosci As Object()) As DataTable
            Dim DT As New DataTable
            Using Cmd As New SqlCommand(Zapytanie, Polaczenie)
                For i As Integer = 0 To Wartosci.Length - 1
                    Cmd.Parameters.AddWithValue("@P" & (i + 1).ToString, Wartosci(i))
                Next
                Using Da As New SqlDataAdapter(Cmd)
                    Da.Fill(DT)
                End Using
            End Using
            Return DT
        End Function
        ''' <summary>A custom field by name (pw_Pole) of an object of the given kind, from pw_Dane.</summary>
        Friend Function PoleWlasne(TypObiektu As Integer, IdObiektu As Integer, Nazwa As String) As Object
            Dim Pole As DataTable = Wybierz("SELECT pwp_Pole FROM dbo.pw_Pole WHERE pwp_TypObiektu=@P1 AND pwp_Nazwa=@P2", TypObiektu, Nazwa)
            If Pole.Rows.Count = 0 Then Throw New ArgumentException("Brak pola własnego: " & Nazwa)
            Dim Kolumna As String = Pole.Rows(0)(0).ToString
            If Not Regex.IsMatch(Kolumna, "^pwd_[A-Za-z]+[0-9]{2}$") Then Throw New ArgumentException("Błędne pole własne: " & Nazwa)
            Dim Dane As DataTable = Wybierz("SELECT " & Kolumna & " FROM dbo.pw_Dane WHERE pwd_TypObiektu=@P1 AND pwd_IdObiektu=@P2", TypObiektu, IdObiektu)
            Return If(Dane.Rows.Count = 0, DBNull.Value, Dane.Rows(0)(0))
        End Function
        Friend Sub Zamknij()
            Polaczenie.Close()
        End Sub
    End Class

    Friend Module Pola
        ''' <summary>A column of the row, or DBNull when the database has no such column.</summary>
        Friend Function Pole(Rw As DataRow, Kolumna As String) As Object
            If Rw Is Nothing OrElse Not Rw.Table.Columns.Contains(Kolumna) Then Return DBNull.Value
            Return Rw(Kolumna)
        End Function
        Friend Function Liczba(Wartosc As Object) As Decimal
            Return If(IsDBNull(Wartosc) OrElse Wartosc Is Nothing, 0D, CDec(Wartosc))
        End Function
    End Module

    Public Class GT                                   ' New InsERT.GT With {...}  Form1.2.vb:366
        Public Property Produkt As ProduktEnum
        Public Property Serwer As String
        Public Property Baza As String
        Public Property [Operator] As String
        Public Property OperatorHaslo As String
        Public Property Autentykacja As AutentykacjaEnum
        Public Property Uzytkownik As String
        Public Property UzytkownikHaslo As String
        ''' <summary>Starts Subiekt on the same database (oSGT = oGT.Uruchom(0, 22)).</summary>
        Public Function Uruchom(a As Integer, b As Integer) As Subiekt
            ' Both arguments and Produkt are ignored, and no operator is logged in: the stub only
            ' opens the SQL connection with Uzytkownik and UzytkownikHaslo and never reads
            ' Operator or OperatorHaslo. Sfera's Uruchom starts the host under the given operator
            ' and fails on a wrong operator password.
            Return New Subiekt(New SesjaSfery(Serwer, Baza, Autentykacja = AutentykacjaEnum.gtaAutentykacjaWindows, Uzytkownik, UzytkownikHaslo))
        End Function
    End Class
    Public Class Okno                                  ' unnamed in code: oSGT.Okno.Widoczne = False
        ''' <summary>
        ''' Setting Widoczne has no effect here, because no window exists. In Sfera it shows or
        ''' hides the running host window.
        ''' </summary>
        Public Property Widoczne As Boolean = True
    End Class
    Public Class KontrahenciManager                    ' unnamed in code
        Private ReadOnly Sesja As SesjaSfery
        Friend Sub New(S As SesjaSfery)
            Sesja = S
        End Sub
        Public Function WczytajKontrahentaWg(Wartosc As Object, Wg As KontrahentParamWyszukEnum) As Kontrahent
            Dim DT As DataTable = Sesja.Wybierz("SELECT K.kh_Id, K.kh_Symbol, A.adr_NazwaPelna, A.adr_Kod, A.adr_Miejscowosc, A.adr_NIP FROM dbo.kh__Kontrahent K LEFT JOIN dbo.adr__Ewid A ON A.adr_IdObiektu=K.kh_Id AND A.adr_TypAdresu=1 WHERE K.kh_Id=@P1", CInt(Wartosc))
            If DT.Rows.Count = 0 Then Throw New Runtime.InteropServices.COMException("Nie znaleziono kontrahenta o identyfikatorze " & Wartosc.ToString)
            Return New Kontrahent(Sesja, DT.Rows(0))
        End Function
    End Class
    Public Class TowaryManager                         ' unnamed in code
        Private ReadOnly Sesja As SesjaSfery
        Friend Sub New(S As SesjaSfery)
            Sesja = S
        End Sub
        Public Function WczytajTowarWg(Wartosc As Object, Wg As TowarParamWyszukEnum) As Towar
            If Sesja.Wybierz("SELECT tw_Id FROM dbo.tw__Towar WHERE tw_Id=@P1", CInt(Wartosc)).Rows.Count = 0 Then Throw New Runtime.InteropServices.COMException("Nie znaleziono towaru o identyfikatorze " & Wartosc.ToString)
            Return New Towar(Sesja, CInt(Wartosc))
        End Function
    End Class
    Public Class Subiekt
        Private ReadOnly Sesja As SesjaSfery
        Friend Sub New(S As SesjaSfery)
            Sesja = S
            SuDokumentyManager = New SuDokumentyManager(S)
            KontrahenciManager = New KontrahenciManager(S)
            TowaryManager = New TowaryManager(S)
        End Sub
        Public ReadOnly Property Okno As New Okno
        Public ReadOnly Property SuDokumentyManager As SuDokumentyManager
        Public ReadOnly Property KontrahenciManager As KontrahenciManager
        Public ReadOnly Property TowaryManager As TowaryManager
        Public Sub Zakoncz()
            Sesja.Zamknij()
        End Sub
    End Class
    Public Class Navireo                               ' New InsERT.Navireo  Form1.2.vb:343
        Private Sesja As SesjaSfery
        Public Sub Zaloguj(Serwer As String, AutentykacjaSQL As AutentykacjaEnum, LoginSQL As String, HasloSQL As String, Baza As String,
                           p6 As String, p7 As String, AutentykacjaGT As AutentykacjaEnum, OperatorId As Integer, OperatorHaslo As String)
            ' p6, p7, AutentykacjaGT, OperatorId and OperatorHaslo are ignored, so only the SQL
            ' connection is opened. Navireo's Zaloguj also logs the operator in and fails on a
            ' wrong operator password.
            Sesja = New SesjaSfery(Serwer, Baza, AutentykacjaSQL = AutentykacjaEnum.gtaAutentykacjaWindows, LoginSQL, HasloSQL)
            _SuDokumentyManager = New SuDokumentyManager(Sesja)
            _KontrahenciManager = New KontrahenciManager(Sesja)
            _TowaryManager = New TowaryManager(Sesja)
        End Sub
        Public ReadOnly Property SuDokumentyManager As SuDokumentyManager
        Public ReadOnly Property KontrahenciManager As KontrahenciManager
        Public ReadOnly Property TowaryManager As TowaryManager
        Public Sub Zakoncz()
            If Sesja IsNot Nothing Then Sesja.Zamknij()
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
    Public Enum KontrahentParamWyszukEnum : gtaKontrahentWgIdentyfikatora : End Enum
    Public Enum TowarParamWyszukEnum : gtaTowarWgIdentyfikatora : End Enum
    Public Enum TypPlikuEnum : gtaTypPlikuPDF : End Enum
    Public Class SuPozycje                             ' unnamed in code: oDok.Pozycje
        Friend ReadOnly Lista As New List(Of SuPozycja)
        Public ReadOnly Property Liczba As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        ''' <summary>Positions are numbered from 1.</summary>
        Public Function Element(Indeks As Integer) As SuPozycja
            Return Lista(Indeks - 1)
        End Function
    End Class
    Public Class SuPozycjeVat                          ' unnamed in code: oDok.PozycjeVat (For Each ... As SuVat)
        Implements IEnumerable
        Friend ReadOnly Lista As New List(Of SuVat)
        Public ReadOnly Property Liczba As Integer
            Get
                Return Lista.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class
    Public Class SuDokument
        Private ReadOnly Sesja As SesjaSfery
        Private ReadOnly Rw As DataRow
        Friend Sub New(S As SesjaSfery, Wiersz As DataRow)
            Sesja = S : Rw = Wiersz
            For Each P As DataRow In S.Wybierz("SELECT P.*, T.* FROM dbo.dok_Pozycja P LEFT JOIN dbo.tw__Towar T ON T.tw_Id=P.ob_TowId WHERE P.ob_DokHanId=@P1 ORDER BY P.ob_Id", Identyfikator).Rows
                Pozycje.Lista.Add(New SuPozycja(P, Pozycje.Lista.Count + 1))
            Next
            For Each Grupa In Pozycje.Lista.GroupBy(Function(x) Liczba(x.VatProcent))
                PozycjeVat.Lista.Add(New SuVat With {.VatProcent = Grupa.Key, .WartoscNetto = Grupa.Sum(Function(x) Liczba(x.WartoscNettoPoRabacie)),
                                                     .WartoscBrutto = Grupa.Sum(Function(x) Liczba(x.WartoscBruttoPoRabacie)), .WartoscVat = Grupa.Sum(Function(x) Liczba(x.WartoscVatPoRabacie))})
            Next
        End Sub
        Public ReadOnly Property Identyfikator As Object
            Get
                Return Rw("dok_Id")
            End Get
        End Property
        Public ReadOnly Property KontrahentId As Object
            Get
                Return Rw("dok_PlatnikId")
            End Get
        End Property
        Public ReadOnly Property NumerPelny As Object
            Get
                Return Pole(Rw, "dok_NrPelny")
            End Get
        End Property
        Public ReadOnly Property DataWystawienia As Object
            Get
                Return Pole(Rw, "dok_DataWyst")
            End Get
        End Property
        Public ReadOnly Property DataZakonczeniaDostawy As Object
            Get
                Return If(IsDBNull(Pole(Rw, "dok_DataZakonczenia")), Pole(Rw, "dok_DataWyst"), Pole(Rw, "dok_DataZakonczenia"))
            End Get
        End Property
        Public ReadOnly Property WalutaSymbol As Object
            Get
                Return If(IsDBNull(Pole(Rw, "dok_Waluta")), "PLN", Pole(Rw, "dok_Waluta"))
            End Get
        End Property
        Public ReadOnly Property Pozycje As New SuPozycje
        Public ReadOnly Property PozycjeVat As New SuPozycjeVat
        Public ReadOnly Property Wystawil As Object
            Get
                Return Pole(Rw, "dok_Wystawil")
            End Get
        End Property
        Public ReadOnly Property WartoscNetto As Object
            Get
                Return Liczba(Pole(Rw, "dok_WartNetto"))
            End Get
        End Property
        Public ReadOnly Property WartoscVat As Object
            Get
                Return Liczba(Pole(Rw, "dok_WartBrutto")) - Liczba(Pole(Rw, "dok_WartNetto"))
            End Get
        End Property
        Public ReadOnly Property WartoscBrutto As Object
            Get
                Return Liczba(Pole(Rw, "dok_WartBrutto"))
            End Get
        End Property
        Public ReadOnly Property KwotaDoZaplaty As Object
            Get
                Return If(IsDBNull(Pole(Rw, "dok_KwDoZaplaty")), WartoscBrutto, Pole(Rw, "dok_KwDoZaplaty"))
            End Get
        End Property
        Public ReadOnly Property PlatnoscKredytKwota As Object
            Get
                Return If(IsDBNull(Pole(Rw, "dok_PlatnoscKredytKwota")), KwotaDoZaplaty, Pole(Rw, "dok_PlatnoscKredytKwota"))
            End Get
        End Property
        Public ReadOnly Property PlatnoscKredytTermin As Object
            Get
                Return Pole(Rw, "dok_PlatTermin")
            End Get
        End Property
        Public ReadOnly Property Uwagi As Object
            Get
                Return Pole(Rw, "dok_Uwagi")
            End Get
        End Property
        Public ReadOnly Property DokumentDefiniowalnyId As Object
            Get
                Return Pole(Rw, "dok_DefiniowalnyId")
            End Get
        End Property
        Public ReadOnly Property KategoriaId As Object
            Get
                Return Pole(Rw, "dok_KatId")
            End Get
        End Property
        Public ReadOnly Property Typ As Object
            Get
                Return Pole(Rw, "dok_Typ")
            End Get
        End Property
        Public ReadOnly Property Podtyp As Object
            Get
                Return Pole(Rw, "dok_Podtyp")
            End Get
        End Property
        Public ReadOnly Property StatusKSeF As StatusKSeFEnum
            Get
                Return CType(CInt(Liczba(Pole(Rw, "dok_StatusKSeF"))), StatusKSeFEnum)
            End Get
        End Property
        Public Sub Zamknij()
        End Sub
        Public Sub DrukujDoPliku(Plik As String, Typ As TypPlikuEnum)
            ' Typ is ignored and no print template is applied: the output is always the same plain
            ' PDF. Sfera prints the document with its default template.
            Drukuj(Plik, "")
        End Sub
        ''' <summary>The template is only named on the print; its layout is not rendered.</summary>
        Public Sub DrukujDoPlikuWgWzorca(WzorzecId As Integer, Plik As String, Typ As TypPlikuEnum)
            Dim Wz As DataTable = Sesja.Wybierz("SELECT wzw_Nazwa FROM dbo.wy_Wzorzec WHERE wzw_Id=@P1", WzorzecId)
            If Wz.Rows.Count = 0 Then Throw New Runtime.InteropServices.COMException("Nie znaleziono wzorca wydruku o identyfikatorze " & WzorzecId.ToString)
            Drukuj(Plik, Wz.Rows(0)(0).ToString)
        End Sub

        ''' <summary>A plain PDF of the document's own data: heading, seller, buyer, positions, VAT and totals.</summary>
        Private Sub Drukuj(Plik As String, Wzorzec As String)
            Dim Sprzedawca As DataTable = Sesja.Wybierz("SELECT adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, adr_NIP FROM dbo.adr__Ewid WHERE adr_TypAdresu=8")
            Dim Nabywca As DataTable = Sesja.Wybierz("SELECT adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, adr_NIP FROM dbo.adr__Ewid WHERE adr_TypAdresu=1 AND adr_IdObiektu=@P1", Liczba(KontrahentId))
            Dim Doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 40, 40, 40, 40)
            Using fs As New IO.FileStream(Plik, IO.FileMode.Create)
                iTextSharp.text.pdf.PdfWriter.GetInstance(Doc, fs)
                Doc.AddTitle(NumerPelny.ToString)
                Doc.Open()
                Dim Bf = iTextSharp.text.pdf.BaseFont.CreateFont(iTextSharp.text.pdf.BaseFont.HELVETICA, "Cp1250", False)
                Dim F As New iTextSharp.text.Font(Bf, 10), FN As New iTextSharp.text.Font(Bf, 14)
                Doc.Add(New iTextSharp.text.Paragraph(NumerPelny.ToString, FN))
                Doc.Add(New iTextSharp.text.Paragraph("Data wystawienia: " & If(IsDBNull(DataWystawienia), "", CDate(DataWystawienia).ToString("dd.MM.yyyy")) & If(Wzorzec.Length > 0, "   Wzorzec: " & Wzorzec, ""), F))
                For Each Strona In {New KeyValuePair(Of String, DataTable)("Sprzedawca", Sprzedawca), New KeyValuePair(Of String, DataTable)("Nabywca", Nabywca)}
                    If Strona.Value.Rows.Count > 0 Then
                        Dim A As DataRow = Strona.Value.Rows(0)
                        Doc.Add(New iTextSharp.text.Paragraph(Strona.Key & ": " & A("adr_NazwaPelna").ToString & ", " & A("adr_Adres").ToString & ", " & A("adr_Kod").ToString & " " & A("adr_Miejscowosc").ToString & ", NIP: " & A("adr_NIP").ToString, F))
                    End If
                Next
                Dim Tab As New iTextSharp.text.pdf.PdfPTable(5) With {.WidthPercentage = 100}
                For Each Nag As String In {"Lp", "Nazwa", "Ilość", "Netto", "Brutto"}
                    Tab.AddCell(New iTextSharp.text.Phrase(Nag, F))
                Next
                For Each P As SuPozycja In Pozycje.Lista
                    For Each Kom As String In {P.Lp.ToString, P.TowarNazwa.ToString, Liczba(P.IloscJm).ToString("0.####"), Liczba(P.WartoscNettoPoRabacie).ToString("0.00"), Liczba(P.WartoscBruttoPoRabacie).ToString("0.00")}
                        Tab.AddCell(New iTextSharp.text.Phrase(Kom, F))
                    Next
                Next
                Doc.Add(Tab)
                For Each V As SuVat In PozycjeVat.Lista
                    Doc.Add(New iTextSharp.text.Paragraph("VAT " & Liczba(V.VatProcent).ToString("0.##") & "%: netto " & Liczba(V.WartoscNetto).ToString("0.00") & ", VAT " & Liczba(V.WartoscVat).ToString("0.00") & ", brutto " & Liczba(V.WartoscBrutto).ToString("0.00"), F))
                Next
                Doc.Add(New iTextSharp.text.Paragraph("Razem netto: " & Liczba(WartoscNetto).ToString("0.00") & "  VAT: " & Liczba(WartoscVat).ToString("0.00") & "  Brutto: " & Liczba(WartoscBrutto).ToString("0.00") & " " & WalutaSymbol.ToString, FN))
                If Not IsDBNull(Uwagi) Then Doc.Add(New iTextSharp.text.Paragraph("Uwagi: " & Uwagi.ToString, F))
                Doc.Close()
            End Using
        End Sub
    End Class
    Public Class SuDokumentyManager
        Private ReadOnly Sesja As SesjaSfery
        Friend Sub New(S As SesjaSfery)
            Sesja = S
        End Sub
        Public Function WczytajDokument(Id As Object) As SuDokument
            Dim DT As DataTable = Sesja.Wybierz("SELECT * FROM dbo.dok__Dokument WHERE dok_Id=@P1", CInt(Id))
            If DT.Rows.Count = 0 Then Throw New Runtime.InteropServices.COMException("Nie znaleziono dokumentu o identyfikatorze " & Id.ToString)
            Return New SuDokument(Sesja, DT.Rows(0))
        End Function
    End Class
    Public Class SuPozycja
        Private ReadOnly Rw As DataRow
        Friend Sub New(Wiersz As DataRow, Numer As Integer)
            Rw = Wiersz : Lp = Numer
        End Sub
        Public ReadOnly Property Lp As Object
        Public ReadOnly Property UslugaJednorazowa As Boolean
            Get
                Return IsDBNull(Pole(Rw, "ob_TowId"))
            End Get
        End Property
        Public ReadOnly Property TowarId As Object
            Get
                Return Pole(Rw, "ob_TowId")
            End Get
        End Property
        Public ReadOnly Property UslJednNazwa As Object
            Get
                Return Pole(Rw, "ob_Opis")
            End Get
        End Property
        Public ReadOnly Property UslJednPKWiU As Object
            Get
                Return Pole(Rw, "ob_PKWiU")
            End Get
        End Property
        Public ReadOnly Property Opis As Object
            Get
                Return Pole(Rw, "ob_Opis")
            End Get
        End Property
        Public ReadOnly Property TowarNazwa As Object
            Get
                Return If(IsDBNull(Pole(Rw, "tw_Nazwa")), Pole(Rw, "ob_Opis"), Pole(Rw, "tw_Nazwa"))
            End Get
        End Property
        Public ReadOnly Property TowarOpis As Object
            Get
                Return Pole(Rw, "tw_Opis")
            End Get
        End Property
        Public ReadOnly Property TowarPKWiU As Object
            Get
                Return Pole(Rw, "tw_PKWiU")
            End Get
        End Property
        Public ReadOnly Property Jm As Object
            Get
                Return If(IsDBNull(Pole(Rw, "ob_Jm")), "szt.", Pole(Rw, "ob_Jm"))
            End Get
        End Property
        Public ReadOnly Property IloscJm As Object
            Get
                Return If(IsDBNull(Pole(Rw, "ob_IloscMag")), 1D, Pole(Rw, "ob_IloscMag"))
            End Get
        End Property
        Public ReadOnly Property CenaNettoPrzedRabatem As Object
            Get
                Return If(IsDBNull(Pole(Rw, "ob_CenaNetto")), CenaNettoPoRabacie, Pole(Rw, "ob_CenaNetto"))
            End Get
        End Property
        Public ReadOnly Property RabatProcent As Object
            Get
                Return Liczba(Pole(Rw, "ob_Rabat"))
            End Get
        End Property
        Public ReadOnly Property CenaNettoPoRabacie As Object
            Get
                Return If(Liczba(IloscJm) = 0, 0D, Math.Round(Liczba(WartoscNettoPoRabacie) / Liczba(IloscJm), 2))
            End Get
        End Property
        ''' <summary>From the rate column when there is one, else from the values.</summary>
        Public ReadOnly Property VatProcent As Object
            Get
                If Not IsDBNull(Pole(Rw, "ob_VatProc")) Then Return Liczba(Pole(Rw, "ob_VatProc"))
                Return If(Liczba(WartoscNettoPoRabacie) = 0, 0D, Math.Round(Liczba(WartoscVatPoRabacie) * 100D / Liczba(WartoscNettoPoRabacie)))
            End Get
        End Property
        Public ReadOnly Property WartoscNettoPoRabacie As Object
            Get
                Return Liczba(Pole(Rw, "ob_WartNetto"))
            End Get
        End Property
        Public ReadOnly Property WartoscVatPoRabacie As Object
            Get
                Return Liczba(Pole(Rw, "ob_WartBrutto")) - Liczba(Pole(Rw, "ob_WartNetto"))
            End Get
        End Property
        Public ReadOnly Property WartoscBruttoPoRabacie As Object
            Get
                Return Liczba(Pole(Rw, "ob_WartBrutto"))
            End Get
        End Property
    End Class
    Public Class SuVat
        Public Property VatProcent As Object
        Public Property WartoscNetto As Object
        Public Property WartoscVat As Object
        Public Property WartoscBrutto As Object
    End Class
    Public Class Kontrahent
        Private ReadOnly Sesja As SesjaSfery
        Private ReadOnly Rw As DataRow
        Friend Sub New(S As SesjaSfery, Wiersz As DataRow)
            Sesja = S : Rw = Wiersz
        End Sub
        ''' <summary>A custom field of the contractor by its name: oKntr.Item("1.KOD ODBIORCY SAP TORVADOR").</summary>
        Public ReadOnly Property Item(Nazwa As String) As Object
            Get
                Return Sesja.PoleWlasne(-12, CInt(Rw("kh_Id")), Nazwa)
            End Get
        End Property
        Public ReadOnly Property Symbol As Object
            Get
                Return Rw("kh_Symbol")
            End Get
        End Property
        Public ReadOnly Property NazwaPelna As Object
            Get
                Return Rw("adr_NazwaPelna")
            End Get
        End Property
        Public ReadOnly Property KodPocztowy As Object
            Get
                Return Rw("adr_Kod")
            End Get
        End Property
        Public ReadOnly Property Miejscowosc As Object
            Get
                Return Rw("adr_Miejscowosc")
            End Get
        End Property
        Public ReadOnly Property NIP As Object
            Get
                Return Rw("adr_NIP")
            End Get
        End Property
        Public Sub Zamknij()
        End Sub
    End Class
    Public Class Towar
        Private ReadOnly Sesja As SesjaSfery
        Private ReadOnly Id As Integer
        Friend Sub New(S As SesjaSfery, TowarId As Integer)
            Sesja = S : Id = TowarId
        End Sub
        ''' <summary>A custom field of the product by its name: oTw.Item("OPIS JM TORVADOR").</summary>
        Public ReadOnly Property Item(Nazwa As String) As Object
            Get
                Return Sesja.PoleWlasne(-14, Id, Nazwa)
            End Get
        End Property
        Public Sub Zamknij()
        End Sub
    End Class
    Public Class SuDokumentyLista                      ' only declared: Form1.vb:81 (field PoDokLista, never used)
    End Class
End Namespace
