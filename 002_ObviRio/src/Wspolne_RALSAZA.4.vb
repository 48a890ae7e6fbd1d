Imports System.Data.SqlClient

Partial Public Class Wspolne_RALSAZA
    Public Structure StructBazaSQL_NonCOM
        Public SqlConn As SqlConnection
        Public SqlSrv As String
        Public SqlBaza As String
        Public SqlLogin As String
        Public SqlHaslo As String
        Public WinAuth As Boolean
        Public GTUserId As Integer
        Public GTUserNazwiskoImie As String
        Public GTUserHaslo As String
        Public GTUserHasloOdkodowane As String
        Public GTUserHasloOdkodowaneOK As Boolean
        Public GTMagazynId As Integer
        Public GTKasaId As Integer
        Public GTNazwaPodmiotu As String
        Public GTWersja As Integer
        Public Navireo As Boolean
    End Structure

    Public Structure PolaWlasne
        Public IDPola As Integer
        Public NazwaPola As String
        Public PoleSQL As String
        Public TypPola As Integer
        Public Sub New(IDPola As Integer, NazwaPola As String, PoleSQL As String, TypPola As Integer, Optional PwSelect As String = "", Optional PwSortSelect As Boolean = True)
            Me.IDPola = IDPola : Me.NazwaPola = NazwaPola : Me.PoleSQL = PoleSQL : Me.TypPola = TypPola
        End Sub
    End Structure

    Public Enum Daty2StrEnum
        Dt2StrPolska
        Dt2StrPolskaCzas
        Dt2StrSQL
        Dt2StrSQLCast
        Dt2StrSQLCzas
        Dt2StrSQLCzasCast
    End Enum

    Public Enum TypyPol
        Tak_Nie = 7
    End Enum

    Public Enum TypKontaEmail
        Systemowy = 42
    End Enum

    Public Shared Function dt2str(Data As Date, Optional Rodzaj As Daty2StrEnum = Daty2StrEnum.Dt2StrPolska) As String
        Return ""
    End Function
    Public Shared Function sql_Select(SqlConn As SqlConnection, Kontynuuj As Boolean, ByRef Wynik As DataTable, Zapytanie As String,
                                      Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                      Optional TimeoutSek As Integer = 1500, Optional Parametry As SqlParameter() = Nothing) As Boolean
        Return True
    End Function
    Public Shared Function sql_Select_Value(SqlConn As SqlConnection, Kontynuuj As Boolean, ByRef Wartosc As Object, Zapytanie As String, NazwaKolumny As String,
                                            Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                            Optional TimeoutSek As Integer = 1500, Optional Parametry As SqlParameter() = Nothing) As Boolean
        Return True
    End Function
    Public Shared Function sql_Exec(SqlConn As SqlConnection, Kontynuuj As Boolean, Polecenie As String,
                                    Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                    Optional Parametry As SqlParameter() = Nothing, Optional TimeoutSek As Integer = 1500) As Boolean
        Return True
    End Function
    Public Shared Function sql_Exec(SqlConn As SqlConnection, Kontynuuj As Boolean, Polecenia As String(),
                                    Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                    Optional Parametry As SqlParameter() = Nothing, Optional TimeoutSek As Integer = 1500) As Boolean
        Return True
    End Function
    Public Shared Function sql_ListaPolDoSQLaDB(SqlConn As SqlConnection, Tabela As String, Baza As String, Schemat As String, Trans As SqlTransaction, p6 As Boolean) As String
        Return ""
    End Function
    Public Shared Function str2sql(Tekst As String) As String
        Return Tekst
    End Function
    Public Shared Function str2sqlQuot(Tekst As String, Optional p2 As Boolean = True) As String
        Return Tekst
    End Function
    Public Shared Function tbl_insIdent_max_id(SqlConn As SqlConnection, NazwaTabeli As String, Ilosc As Integer, Trans As SqlTransaction) As Integer
        Return 0
    End Function
    Public Shared Function PassCode(Tekst As String) As String
        Return Tekst
    End Function
    Public Shared Function PassDeCode(Tekst As String) As String
        Return Tekst
    End Function
    Public Shared Function PassDeCodeLic(Tekst As String) As String
        Return Tekst
    End Function
    Public Shared Function Hex2Str(Hex As String) As String
        Return Hex
    End Function
    Public Shared Function Str2Hex(Tekst As String, p2 As Integer) As String
        Return Tekst
    End Function
    Public Shared Function SprawdzNip(SqlConn As SqlConnection, Nip As String, Optional p3 As Boolean = False, Optional p4 As SqlTransaction = Nothing) As Boolean
        Return True
    End Function
    Public Shared Sub TipShowUni(Kontrolka As Control, Tip As ToolTip, Tekst As String, p4 As Boolean, Optional CzasSek As Decimal = 1.5D)
    End Sub
    Public Shared Sub MeTopMost(Okno As Form)
    End Sub
    Public Shared Sub WybierzKatalog(Pole As TextBox)
    End Sub
    Public Shared Function UnikalnaNazwaPliku(Sciezka As String) As String
        Return Sciezka
    End Function
    Public Shared Function UnikalnaNazwaPlikuZIP(NazwaPliku As String, Archiwum As IO.Compression.ZipArchive) As String
        Return NazwaPliku
    End Function
    Public Shared Function ReplaceCharFileName(Nazwa As String) As String
        Return Nazwa
    End Function
    Public Shared Function KodujZnakiTekstuHTML(Tekst As String) As String
        Return Tekst
    End Function
    Public Shared Function EncryptAES(Tekst As String, Klucz As String) As String
        Return Tekst
    End Function
    Public Shared Function DecryptAES(Szyfr As String, Klucz As String) As String
        Return Szyfr
    End Function
    Public Shared Function kopiuj_grid_do_schowka(Grid As DataGridView, p2 As Boolean) As Boolean
        Return True
    End Function
    Public Shared Function PodzielStringSlowazTrim(Tekst As String, ByRef Czesc1 As String, ByRef Czesc2 As String, MaxDlugosc As Integer) As Integer
        Return 0
    End Function
    Private Shared Function blad_opis(Opis As String, ex As Exception, SqlConn As SqlConnection, Baza As String, WysylkaMaila As Boolean, p6 As Boolean) As String
        Return Opis
    End Function
    Public Shared Function CzyIstniejePoleWlase(SqlConn As SqlConnection, Rodzaj As PolaWlasneTypEnum, Nazwa As String, TypObiektu As Integer()) As Boolean
        Return False
    End Function
    Public Shared Function WersjaGT(Wersja As String) As Integer
        Return 0
    End Function
End Class


Public Enum Str2DateEnum
    BrakWyboru
    yyyymmdd
    yymmdd
    ddmmyy
    ddmmyyyy
    mmddyy
    mmddyyyy
End Enum

Public Enum EnumSlownikGT
    CechaKh
    CechaTw
    GrupaKh
    GrupaTw
    Kategoria
    FormaPlatnosci
    Rabat
    Personel
    Panstwo
    Region
    Branza
    CechaPr
    GrupaPr
    Wojewodztwo
    Gimna
    UrzadSkarbowy
    DzialPr
    StanowiskoPr
    ZestawPlacowy
    CenaSprzedazy
    KodKrajuPochodzeniaIntrastat
    PrzyczynaKorekty
End Enum

Public Structure SlownikRezultat
    Public ID As Integer
    Public Nazwa As String
    Public AtribBool As Boolean
    Public AtribStr As String
    Public AtribInt As Integer
End Structure

Public Enum PolaWlasneTypEnum
    StandardoweKontrahenci = -1
    StandardoweTowary = -2
    SQL = 1
    Slownik = 2
    Tekst = 3
    Data = 4
    Flaga = 7
    Kwota = 5
    Liczba = 6
End Enum

Public Enum pdSesjaApplicationId
    Subiekt = 1
End Enum

Public Enum ProduktEnum                                ' NOT in a namespace "InsERT" (would shadow Global.InsERT)
    Navireo = 0
    SubiektGT = InsERT.ProduktEnum.gtaProduktSubiekt
End Enum
