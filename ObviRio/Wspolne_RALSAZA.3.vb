' Shared helpers that read and extend custom-field and dictionary data in a SQL Server database.
' PodajGTSlownik finds a dictionary entry by name. It builds a SELECT for the chosen dictionary,
' compares upper-cased, space-stripped names on both sides, and copies the first row into a
' SlownikRezultat. ListaPolPolWlasnych lists up to eight labelled standard fields plus extended
' field definitions from dbo.pw_Pole. ZalozPoleWlasne creates a field: it checks the database
' version and whether the field exists, asks ZnajdzWolnePoleWlasne for a free slot, then writes an
' UPDATE or INSERTs inside one transaction it begins on the given connection. All reads and writes
' go through sql_Select and sql_Exec, with literals passed through str2sqlQuot.
Imports System.Data.SqlClient

Partial Public Class Wspolne_RALSAZA


    ''' <summary>
    ''' Looks up Nazwa in the dictionary chosen by CoSzukac and returns ID, Nazwa and any extra
    ''' attributes of the first match. ID stays -1 and Nazwa stays empty when the query fails or
    ''' finds no row.
    ''' </summary>
    Public Shared Function PodajGTSlownik(Nazwa As String, CoSzukac As EnumSlownikGT, SqlDstCon As SqlConnection) As SlownikRezultat
        Dim Rez As New SlownikRezultat
        Dim d As New DataTable
        Dim Zapytanie As String
        ' These defaults are what the caller gets on failure or no match, so they must be set
        ' before any early return.
        Rez.ID = -1
        Rez.Nazwa = ""
        Select Case CoSzukac
            Case EnumSlownikGT.CechaKh
                Zapytanie = "SELECT ckh_Id as ID, ckh_nazwa as Nazwa FROM dbo.sl_CechaKh WHERE REPLACE (UPPER (LTRIM (RTRIM (ckh_nazwa))),' ','')="
            Case EnumSlownikGT.CechaTw
                Zapytanie = "SELECT ctw_Id as ID, ctw_nazwa as Nazwa FROM dbo.sl_CechaTw WHERE REPLACE (UPPER (LTRIM (RTRIM (ctw_nazwa))),' ','')="
            Case EnumSlownikGT.GrupaKh
                Zapytanie = "SELECT grk_Id as ID, grk_nazwa as Nazwa FROM dbo.sl_GrupaKh WHERE REPLACE (UPPER (LTRIM (RTRIM (grk_nazwa))),' ','')="
            Case EnumSlownikGT.GrupaTw
                Zapytanie = "SELECT grt_Id as ID, grt_nazwa as Nazwa FROM dbo.sl_GrupaTw WHERE REPLACE (UPPER (LTRIM (RTRIM (grt_nazwa))),' ','')="
            Case EnumSlownikGT.Kategoria
                Zapytanie = "SELECT kat_Id as ID, kat_nazwa as Nazwa FROM dbo.sl_Kategoria WHERE REPLACE (UPPER (LTRIM (RTRIM (kat_nazwa))),' ','')="
            Case EnumSlownikGT.FormaPlatnosci
                Zapytanie = "SELECT fp_Id as ID, fp_nazwa as Nazwa, fp_Typ as AtrI FROM dbo.sl_FormaPlatnosci WHERE REPLACE (UPPER (LTRIM (RTRIM (fp_nazwa))),' ','')="
            Case EnumSlownikGT.Rabat
                Zapytanie = "SELECT rt_Id as ID, rt_nazwa as Nazwa FROM dbo.sl_Rabat WHERE REPLACE (UPPER (LTRIM (RTRIM (rt_nazwa))),' ','')="
            Case EnumSlownikGT.Personel
                Zapytanie = "SELECT uz_Id as ID, LTRIM (RTRIM (uz_Nazwisko+' '+uz_Imie)) as Nazwa, uz_Status as AtrB FROM dbo.pd_uzytkownik WHERE REPLACE (UPPER (uz_Nazwisko+uz_Imie),' ','')=" & str2sqlQuot(Nazwa.ToUpper.Trim.Replace(" ", ""), False) & " OR REPLACE (UPPER (uz_Imie+uz_Nazwisko),' ','')="
            Case EnumSlownikGT.Panstwo
                Zapytanie = "SELECT pa_Id As ID, pa_nazwa As Nazwa, pa_CzlonekUE as AtrB, pa_KodPanstwaUE as AtrS FROM dbo.sl_Panstwo WHERE REPLACE (UPPER (LTRIM (RTRIM (pa_nazwa))),' ','')="
            Case EnumSlownikGT.Region
                Zapytanie = "SELECT reg_id as ID, reg_Nazwa as Nazwa FROM dbo.sl_CrmRegion WHERE REPLACE (UPPER (LTRIM (RTRIM (reg_nazwa))),' ','')="
            Case EnumSlownikGT.Branza
                Zapytanie = "SELECT bra_id as ID, bra_Nazwa as Nazwa FROM dbo.sl_CrmBranza WHERE REPLACE (UPPER (LTRIM (RTRIM (bra_nazwa))),' ','')="
            Case EnumSlownikGT.CechaPr
                Zapytanie = "SELECT cpr_Id as ID, cpr_nazwa as Nazwa FROM dbo.sl_CechaPr   WHERE REPLACE (UPPER (LTRIM (RTRIM (cpr_nazwa))),' ','')="
            Case EnumSlownikGT.GrupaPr
                Zapytanie = "SELECT grp_Id as ID, grp_nazwa as Nazwa FROM dbo.sl_GrupaPrac WHERE REPLACE (UPPER (LTRIM (RTRIM (grp_nazwa))),' ','')="
            Case EnumSlownikGT.Wojewodztwo
                Zapytanie = "SELECT woj_Id as ID, woj_nazwa as Nazwa FROM dbo.sl_Wojewodztwo WHERE REPLACE (UPPER (LTRIM (RTRIM (woj_nazwa))),' ','')="
            Case EnumSlownikGT.Gimna
                Zapytanie = "SELECT gm_Id as ID, gm_nazwa as Nazwa FROM dbo.sl_Gmina WHERE REPLACE (UPPER (LTRIM (RTRIM (gm_nazwa))),' ','')="
            Case EnumSlownikGT.UrzadSkarbowy
                ' Tax offices come from the address table, filtered by adr_TypAdresu=5, and the
                ' returned ID is adr_IdObiektu rather than a dictionary key.
                Zapytanie = "SELECT adr_IdObiektu as ID, adr_Nazwa as Nazwa FROM dbo.adr__Ewid WHERE adr_TypAdresu=5 AND REPLACE (UPPER (LTRIM (RTRIM (adr_nazwa))),' ','')="
            Case EnumSlownikGT.DzialPr
                Zapytanie = "SELECT dzi_Id as ID, dzi_Nazwa as Nazwa FROM dbo.sl_Dzial WHERE REPLACE (UPPER (LTRIM (RTRIM (dzi_nazwa))),' ','')="
            Case EnumSlownikGT.StanowiskoPr
                Zapytanie = "SELECT stn_Id as ID, stn_Nazwa as Nazwa FROM dbo.sl_Stanowisko WHERE REPLACE (UPPER (LTRIM (RTRIM (stn_nazwa))),' ','')="
            Case EnumSlownikGT.ZestawPlacowy
                Zapytanie = "SELECT zpl_Id as ID, zpl_Nazwa as Nazwa FROM dbo.plb_SzablonZP WHERE REPLACE (UPPER (LTRIM (RTRIM (zpl_nazwa))),' ','')="
            Case EnumSlownikGT.CenaSprzedazy
                Zapytanie = "SELECT IDENT as ID, NAZWA as Nazwa, WALUTA as AtrS FROM dbo.vwPoziomyCenWaluty WHERE REPLACE (UPPER (LTRIM (RTRIM (NAZWA))),' ','')="
            Case EnumSlownikGT.KodKrajuPochodzeniaIntrastat
                Zapytanie = "SELECT krp_Id as ID, krp_Nazwa as Nazwa, krp_Kod as AtrS FROM dbo.sl_KrajPochodzenia WHERE REPLACE (UPPER (LTRIM (RTRIM (krp_Nazwa))),' ','')=" & str2sqlQuot(Nazwa.ToUpper.Trim.Replace(" ", ""), False) & " OR REPLACE (UPPER (LTRIM (RTRIM (krp_Kod))),' ','')="
            Case EnumSlownikGT.PrzyczynaKorekty
                Zapytanie = "SELECT pkr_Id as ID, pkr_Nazwa as Nazwa FROM dbo.sl_PrzyczynaKorekty WHERE REPLACE (UPPER (LTRIM (RTRIM (pkr_nazwa))),' ','')="
            Case Else
                ' For an unhandled enum value this query can return only the constant row with ID
                ' -1, so the result looks like a no-match.
                Zapytanie = "SELECT -1 as ID, '' as Nazwa WHERE ''="
        End Select
        ' The .NET side mirrors the SQL side (ToUpper, Trim, remove spaces), so " ab c " and "ABC"
        ' compare equal.
        Zapytanie &= str2sqlQuot(Nazwa.ToUpper.Trim.Replace(" ", ""), False)
        If Not sql_Select(SqlDstCon, True, d, Zapytanie, "Błąd sprawdzania danych") Then Return Rez
        ' When several rows share the normalized name, only the first returned row is used.
        If d.Rows.Count > 0 Then
            Rez.ID = d.Rows(0)("ID")
            Rez.Nazwa = d.Rows(0)("Nazwa")
            Rez.AtribBool = False
            Rez.AtribStr = ""
            ' -1999999999 is the marker for "no integer attribute"; it stays in place unless the
            ' query supplies a non-null AtrI.
            Rez.AtribInt = -1999999999
            ' Most queries have no AtrB, AtrS or AtrI column, so reading one throws. The empty
            ' Catch blocks keep the defaults in that case, and also when a value cannot be
            ' converted.
            Try
                If Not IsDBNull(d.Rows(0)("AtrB")) Then Rez.AtribBool = d.Rows(0)("AtrB")
            Catch ex As Exception
            End Try
            Try
                If Not IsDBNull(d.Rows(0)("AtrS")) Then Rez.AtribStr = d.Rows(0)("AtrS")
            Catch ex As Exception
            End Try
            Try
                If Not IsDBNull(d.Rows(0)("AtrI")) Then Rez.AtribInt = d.Rows(0)("AtrI")
            Catch ex As Exception
            End Try
        End If

        Return Rez
    End Function

    'Wywołania z typem dla kontahentów i towarów
    Public Shared Function ListaPolPolWlasnych(SQLConnection As SqlConnection, RodzajPolaWlasnegoStandardowego As PolaWlasneTypEnum, RodzajPolaWlasnegoRozszerzonego As PolaWlasneTypEnum, TypObiektu As Integer, Optional NazwaBrakObslugi As String = "", Optional trans As SqlTransaction = Nothing) As List(Of PolaWlasne)
        Return ListaPolPolWlasnych(SQLConnection, RodzajPolaWlasnegoStandardowego, {RodzajPolaWlasnegoRozszerzonego}, TypObiektu, NazwaBrakObslugi, trans)
    End Function

    ''' <summary>
    ''' Builds the list in a fixed order: the optional placeholder, then labelled standard slots 1
    ''' to 8, then extended fields sorted by name. Any query failure simply leaves that section out.
    ''' </summary>
    Public Shared Function ListaPolPolWlasnych(SQLConnection As SqlConnection, RodzajPolaWlasnegoStandardowego As PolaWlasneTypEnum, RodzajPolaWlasnegoRozszerzonego As PolaWlasneTypEnum(), TypObiektu As Integer, Optional NazwaBrakObslugi As String = "", Optional trans As SqlTransaction = Nothing) As List(Of PolaWlasne)
        Dim Wynik As New List(Of PolaWlasne)

        Dim SqlListPolWlasnyTypyStr As String = "", SqlQuery As String, PoleNazwa As String, PoleTStd As String, d As New DataTable

        If Not String.IsNullOrEmpty(NazwaBrakObslugi) Then
            ' The placeholder has id 0 and field expression "''", so a caller can offer a "not
            ' handled" choice ahead of the real fields.
            Wynik.Add(New PolaWlasne(0, NazwaBrakObslugi, "''", 0, "", True))
        End If
        ' Only these two kinds keep their labels in a one-row parameter table with eight label
        ' columns.
        If RodzajPolaWlasnegoStandardowego = PolaWlasneTypEnum.StandardoweKontrahenci Or
                RodzajPolaWlasnegoStandardowego = PolaWlasneTypEnum.StandardoweTowary Then
            Select Case RodzajPolaWlasnegoStandardowego
                Case PolaWlasneTypEnum.StandardoweKontrahenci
                    PoleNazwa = "khp_Nazwa"
                    PoleTStd = "kh_Pole"
                    SqlQuery = "SELECT khp_Nazwa1, khp_Nazwa2, khp_Nazwa3, khp_Nazwa4, khp_Nazwa5, khp_Nazwa6, khp_Nazwa7, khp_Nazwa8 FROM kh_parametrG"
                Case PolaWlasneTypEnum.StandardoweTowary
                    SqlQuery = "SELECT twp_Nazwa1, twp_Nazwa2, twp_Nazwa3, twp_Nazwa4, twp_Nazwa5, twp_Nazwa6, twp_Nazwa7, twp_Nazwa8 FROM tw_parametr"
                    PoleNazwa = "twp_Nazwa"
                    PoleTStd = "tw_Pole"
                Case Else
                    SqlQuery = ""
                    PoleNazwa = ""
                    PoleTStd = ""
            End Select
            If SqlQuery.Length > 0 AndAlso sql_Select(SQLConnection, True, d, SqlQuery, "Błąd sprawdzania wolnych pól własnych", trans) Then
                If d.Rows.Count > 0 Then
                    ' Column names are built from prefix and index: for contractors i=3 reads
                    ' khp_Nazwa3 and produces field name kh_Pole3.
                    For i As Integer = 1 To 8
                        ' A null or blank label means the slot is unused, so it is skipped.
                        If Not IsDBNull(d.Rows(0)(PoleNazwa & i.ToString)) AndAlso d.Rows(0)(PoleNazwa & i.ToString).ToString.Trim.Length > 0 AndAlso
                                Not String.IsNullOrEmpty(d.Rows(0)(PoleNazwa & i.ToString).ToString.Trim) Then
                            Wynik.Add(New PolaWlasne(i, d.Rows(0)(PoleNazwa & i.ToString), PoleTStd & i.ToString, RodzajPolaWlasnegoStandardowego))
                        End If
                    Next
                End If
            End If
        End If

        ' Extended fields are read only when TypObiektu is negative. Only type values above zero
        ' are joined into the IN list; values 2 and 5, for example, give "2,5".
        If RodzajPolaWlasnegoRozszerzonego.Length > 0 AndAlso TypObiektu < 0 Then
            For Each i In RodzajPolaWlasnegoRozszerzonego
                If i > 0 Then SqlListPolWlasnyTypyStr &= (If(SqlListPolWlasnyTypyStr.Length > 0, ",", "")) & CInt(i).ToString
            Next
            ' If no type survived the filter there is nothing to ask for, so the query is skipped.
            If SqlListPolWlasnyTypyStr.Length > 0 Then
                ' Ids are negated so extended entries get negative ids, apart from 0 and 1 to 8
                ' used above. In pwp_Select, @ID is replaced with -1 and the WHERE fragment is
                ' appended. A null pwp_SortSelect becomes true.
                SqlQuery = "SELECT pwp_id*-1 as pwp_id, pwp_Pole, pwp_Nazwa, LTRIM (RTRIM (REPLACE (ISNULL (pwp_Select,''),'@ID','-1')+' '+ISNULL (pwp_SelectWhere,''))) as pwp_Select, ISNULL (pwp_SortSelect,CAST (1 as bit)) as pwp_SortSelect, pwp_Typ FROM dbo.pw_Pole WHERE pwp_TypObiektu=" & TypObiektu.ToString & " AND pwp_Typ IN (" & SqlListPolWlasnyTypyStr & ") ORDER BY pwp_Nazwa"
                If sql_Select(SQLConnection, True, d, SqlQuery, "Błąd odczytu pól własnych rozszerzonych", trans) AndAlso d.Rows.Count > 0 Then
                    For Each dr As DataRow In d.Rows
                        Wynik.Add(New PolaWlasne(dr("pwp_id"), dr("pwp_Nazwa"), dr("pwp_Pole"), dr("pwp_Typ"), dr("pwp_Select"), dr("pwp_SortSelect")))
                    Next
                End If
            End If
        End If

        Return Wynik
    End Function

    ''' <summary>
    ''' Returns the name of the first free slot for the field kind, or an empty string when none is
    ''' free, the kind is not handled, or a read fails. Standard kinds return a label column such as
    ''' "khp_Nazwa4"; extended kinds return a value column such as "pwd_Tekst03".
    ''' </summary>
    Public Shared Function ZnajdzWolnePoleWlasne(SQLConnection As SqlConnection, RodzajPolaWlasnego As PolaWlasneTypEnum, TypObiektu As Integer(), Optional trans As SqlTransaction = Nothing) As String
        Dim Wynik As String = "", Transakcja As Boolean, d As New DataTable
        If RodzajPolaWlasnego = PolaWlasneTypEnum.StandardoweKontrahenci Or
                RodzajPolaWlasnego = PolaWlasneTypEnum.StandardoweTowary Then
            Dim SqlQuery As String, PoleNazwa As String
            Select Case RodzajPolaWlasnego
                Case PolaWlasneTypEnum.StandardoweKontrahenci
                    PoleNazwa = "khp_Nazwa"
                    SqlQuery = "SELECT khp_Nazwa1, khp_Nazwa2, khp_Nazwa3, khp_Nazwa4, khp_Nazwa5, khp_Nazwa6, khp_Nazwa7, khp_Nazwa8 FROM dbo.kh_parametrG"
                Case PolaWlasneTypEnum.StandardoweTowary
                    SqlQuery = "SELECT twp_Nazwa1, twp_Nazwa2, twp_Nazwa3, twp_Nazwa4, twp_Nazwa5, twp_Nazwa6, twp_Nazwa7, twp_Nazwa8 FROm dbo.tw_parametr"
                    PoleNazwa = "twp_Nazwa"
                Case Else
                    SqlQuery = ""
                    PoleNazwa = ""
            End Select
            If SqlQuery.Length > 0 AndAlso sql_Select(SQLConnection, True, d, SqlQuery, "Błąd sprawdzania wolnych pól własnych", trans) Then
                If d.Rows.Count > 0 Then
                    For i As Integer = 1 To 8
                        ' A slot counts as free when its label is null or blank, the opposite of
                        ' the test used when listing fields.
                        If IsDBNull(d.Rows(0)(PoleNazwa & i.ToString)) OrElse d.Rows(0)(PoleNazwa & i.ToString).ToString.Trim.Length = 0 OrElse
                                String.IsNullOrEmpty(d.Rows(0)(PoleNazwa & i.ToString).ToString.Trim) Then
                            Return PoleNazwa & i.ToString
                        End If
                    Next
                End If
            End If
        Else
            ' Typ holds the enum's numeric value for the pwp_Typ filter; SQL and Slownik both map
            ' to pwd_Fk.
            Dim Typ As Integer = RodzajPolaWlasnego, PoleTStd As String
            Select Case RodzajPolaWlasnego
                Case PolaWlasneTypEnum.SQL : PoleTStd = "pwd_Fk"
                Case PolaWlasneTypEnum.Slownik : PoleTStd = "pwd_Fk"
                Case PolaWlasneTypEnum.Tekst : PoleTStd = "pwd_Tekst"
                Case PolaWlasneTypEnum.Data : PoleTStd = "pwd_Data"
                Case PolaWlasneTypEnum.Flaga : PoleTStd = "pwd_Flaga"
                Case PolaWlasneTypEnum.Kwota : PoleTStd = "pwd_Kwota"
                Case PolaWlasneTypEnum.Liczba : PoleTStd = "pwd_Liczba"
                Case Else : PoleTStd = ""
            End Select
            If PoleTStd.Length > 0 Then
                ' Object types are joined for the IN clause, so {10, 12} gives "10,12".
                Dim TypyObiektu As String = ""
                For Each j In TypObiektu
                    TypyObiektu &= (If(TypyObiektu.Length > 0, ",", "")) & j.ToString
                Next
                ' Each query's success flag is passed as the second argument of the next
                ' sql_Select. A slot is returned only after a query that reported success and
                ' found no rows.
                Transakcja = True
                ' Each column kind has slots 01 to 10. A slot is free when no field of this type
                ' on any of the given object types uses it. SQL and Slownik share pwd_Fk, so both
                ' types are checked for it.
                For i As Integer = 1 To 10
                    ' The two-digit format gives names like pwd_Data07 and pwd_Liczba10.
                    Dim PoleTStdNr As String = PoleTStd & i.ToString("00")
                    Transakcja = sql_Select(SQLConnection, Transakcja, d, "SELECT * FROM dbo.pw_Pole WHERE pwp_Pole=" & str2sqlQuot(PoleTStdNr, False) & " AND pwp_TypObiektu IN (" & TypyObiektu & ") AND pwp_Typ IN (" & If(PoleTStd = "pwd_Fk", CInt(PolaWlasneTypEnum.SQL).ToString & "," & CInt(PolaWlasneTypEnum.Slownik).ToString, Typ.ToString) & ")", "Błąd odczytu danych pola własnego", trans)
                    If Transakcja AndAlso d.Rows.Count = 0 Then
                        Return PoleTStdNr
                    End If
                Next
            End If
        End If
        Return Wynik
    End Function

    ''' <summary>
    ''' Creates a custom field and returns a code. It returns -1 on error, refusal or no free slot;
    ''' 0 when the database version is below 1000; and -2 when the field already exists. Otherwise
    ''' it returns the new id: the slot digit for standard kinds, or the first new pw_Pole id for
    ''' extended kinds.
    ''' </summary>
    Public Shared Function ZalozPoleWlasne(SQLConnection As SqlConnection, RodzajPolaWlasnego As PolaWlasneTypEnum, NazwaPolaWlasnego As String, DlaTypuDokumentowNazwa As String, TypObiektu As Integer(),
                                           PoleWymagane As Boolean, Optional PominacPytanie As Boolean = False, Optional DomyslneSortowanie As Boolean = True,
                                           Optional FormatPola As Integer = 0, Optional IdSlownika As Integer = -1, Optional PwSQLSelect As String = "", Optional WartoscDomyslna As Object = Nothing) As Integer
        Dim dst As SqlConnection = SQLConnection
        Dim WsKorekta As SqlTransaction = Nothing, Wynik As Integer = -1, OK, NowyId, NowyIdItem As Integer, SqlQuery As String, SqlQueryTab() As String, PoleWlasneTStd As String, WartoscDomyslnaSQL As String
        Dim PoleWlasneTypNazwaSqlParam As String = "", PwTyp As Integer
        Dim WersjaGT As String = ""
        ' The version is read from the database extended property 'wer' and converted to a number
        ' by WersjaGT.
        If Not sql_Select_Value(SQLConnection, True, WersjaGT, "select LTRIM (RTRIM (CONVERT (sysname,value))) as WERSJA from sys.extended_properties where class_desc = 'DATABASE' and name = 'wer'", "WERSJA", "Błąd sprawdzenia wersji Insert GT") Then Return -1
        Dim Wersja As Integer
        If Not String.IsNullOrEmpty(WersjaGT) Then
            Wersja = Wspolne_RALSAZA.WersjaGT(WersjaGT)
            ' Returning 0 here lets callers tell a database that is too old from a failure, which
            ' returns -1.
            If Wersja < 1000 Then Return 0
        Else
            'bład
            Return -1
        End If

        ' An existing field is reported and left unchanged, and the result is -2.
        If Not CzyIstniejePoleWlase(SQLConnection, RodzajPolaWlasnego, NazwaPolaWlasnego, TypObiektu) Then
            ' PominacPytanie skips the Yes/No prompt. Answering No leaves Wynik at -1 with no
            ' changes.
            If PominacPytanie OrElse MsgBox("Czy założyć pole własne " & If(DlaTypuDokumentowNazwa.Length > 0, "dla " & DlaTypuDokumentowNazwa, "") & " : " & NazwaPolaWlasnego & " ?", MsgBoxStyle.YesNo, "Pytanie pole własne: " & NazwaPolaWlasnego) = vbYes Then

                Try
                    PoleWlasneTStd = ZnajdzWolnePoleWlasne(SQLConnection, RodzajPolaWlasnego, TypObiektu)

                    If PoleWlasneTStd.Length > 0 Then
                        PwTyp = RodzajPolaWlasnego
                        ' A missing default is written as SQL NULL into the type-specific default
                        ' column.
                        If WartoscDomyslna = Nothing Then
                            WartoscDomyslnaSQL = "NULL"
                        Else
                            ' Non-text defaults go in unquoted: flags as 1 or 0, other values as
                            ' invariant-culture text.
                            If TypeOf WartoscDomyslna Is Boolean Then
                                WartoscDomyslnaSQL = If(CBool(WartoscDomyslna), "1", "0")
                            Else
                                WartoscDomyslnaSQL = Convert.ToString(WartoscDomyslna, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                        End If

                        ' Sets the per-kind insert values. Every extended kind except Slownik gets
                        ' the fixed IdSlownika shown, and most also get a NULL select and format
                        ' 0.
                        Select Case RodzajPolaWlasnego   'Data, Flaga, Kwota, Inty, Slownik, Tekst
                            Case PolaWlasneTypEnum.Data
                                IdSlownika = 1059
                                PwSQLSelect = "NULL"
                                FormatPola = 0
                                PoleWlasneTypNazwaSqlParam = "pwp_DefData"
                            Case PolaWlasneTypEnum.Flaga
                                IdSlownika = 1059
                                PwSQLSelect = "NULL"
                                FormatPola = 0
                                PoleWlasneTypNazwaSqlParam = "pwp_DefFlaga"
                            Case PolaWlasneTypEnum.Kwota
                                IdSlownika = 1059
                                PwSQLSelect = "NULL"
                                PoleWlasneTypNazwaSqlParam = "pwp_DefKwota"
                                ' Amounts keep the caller's FormatPola, but only 0 to 8 is
                                ' accepted; anything else aborts before a transaction starts.
                                If FormatPola < 0 OrElse FormatPola > 8 Then
                                    blad("Błędny format pola dla typu kwoty")
                                    Return -1
                                End If
                            Case PolaWlasneTypEnum.Liczba
                                IdSlownika = 1059
                                PwSQLSelect = "NULL"
                                FormatPola = 0
                                PoleWlasneTypNazwaSqlParam = "pwp_DefLiczba"
                            Case PolaWlasneTypEnum.Slownik
                                ' A dictionary field needs both the caller's dictionary id and its
                                ' select text. The text is stored as a quoted literal, whereas the
                                ' other kinds insert a bare NULL.
                                If IdSlownika < 0 OrElse PwSQLSelect.Length = 0 Then
                                    blad("Brak wymaganych danych aby założyć słownik")
                                    Return -1
                                Else
                                    PwSQLSelect = str2sqlQuot(PwSQLSelect, False)
                                End If
                                FormatPola = 0
                                PoleWlasneTypNazwaSqlParam = "pwp_DefFk"
                            Case PolaWlasneTypEnum.SQL
                                If PwSQLSelect.Length = 0 Then
                                    blad("Brak wymaganych danych aby założyć słownik")
                                    Return -1
                                Else
                                    PwSQLSelect = str2sqlQuot(PwSQLSelect, False)
                                End If
                                FormatPola = 0
                                PoleWlasneTypNazwaSqlParam = "pwp_DefFk"
                                IdSlownika = 1059
                            Case PolaWlasneTypEnum.Tekst
                                IdSlownika = 1059
                                PwSQLSelect = "NULL"
                                ' Text fields get format 255, and their default is quoted,
                                ' replacing the unquoted invariant-culture form built above.
                                FormatPola = 255
                                PoleWlasneTypNazwaSqlParam = "pwp_DefTekst"
                                If Not WartoscDomyslna Is Nothing Then WartoscDomyslnaSQL = str2sqlQuot(WartoscDomyslna.ToString, False)
                            Case PolaWlasneTypEnum.StandardoweKontrahenci
                                PwSQLSelect = "kh_parametrG"
                            Case PolaWlasneTypEnum.StandardoweTowary
                                PwSQLSelect = "tw_parametr"
                        End Select

                        If RodzajPolaWlasnego = PolaWlasneTypEnum.StandardoweKontrahenci Or
                                RodzajPolaWlasnego = PolaWlasneTypEnum.StandardoweTowary Then
                            ' Name limits are measured after trimming: 20 characters for standard
                            ' labels and 50 for extended fields.
                            If NazwaPolaWlasnego.Trim.Length > 20 Then
                                blad("Błędna długość pola własnego standardowego: " & NazwaPolaWlasnego)
                                Return -1
                            End If
                        Else
                            If NazwaPolaWlasnego.Trim.Length > 50 Then
                                blad("Błędna długość pola własnego rozszerzonego: " & NazwaPolaWlasnego)
                                Return -1
                            End If
                        End If

                        ' The transaction starts only after all validation, so none of the early
                        ' returns above leaves a transaction open.
                        WsKorekta = SQLConnection.BeginTransaction

                        If RodzajPolaWlasnego = PolaWlasneTypEnum.StandardoweKontrahenci Or
                                RodzajPolaWlasnego = PolaWlasneTypEnum.StandardoweTowary Then
                            ' With slot "khp_Nazwa4" this gives UPDATE dbo.kh_parametrG SET
                            ' khp_Nazwa4=<name>, writing the label into every row of the parameter
                            ' table.
                            SqlQueryTab = {"UPDATE dbo." & PwSQLSelect & " SET " & PoleWlasneTStd & "=" & str2sqlQuot(NazwaPolaWlasnego, False)}
                            ' The id is the slot's last character, so "khp_Nazwa4" gives 4. One
                            ' digit is enough because standard slots run 1 to 8.
                            If Not IsNumeric(Right(PoleWlasneTStd, 1)) OrElse Not Integer.TryParse(Right(PoleWlasneTStd, 1), NowyId) Then
                                NowyId = -1
                            End If
                            OK = sql_Exec(SQLConnection, True, SqlQueryTab, "Błąd dodania pola: " & NazwaPolaWlasnego, WsKorekta)
                        Else
                            ' The id helper is given the number of object types. Rows then use
                            ' consecutive ids NowyId, NowyId+1 and so on, one per object type, and
                            ' a result of zero or less aborts.
                            NowyId = tbl_insIdent_max_id(SQLConnection, "pw_Pole", TypObiektu.Length, WsKorekta)
                            If NowyId > 0 Then
                                NowyIdItem = 0
                                ' The array is resized to hold exactly one statement per object
                                ' type.
                                ReDim SqlQueryTab(-1)
                                ReDim Preserve SqlQueryTab(TypObiektu.Length - 1)
                                For Each i In TypObiektu
                                    ' Column list and value list must stay in the same order.
                                    ' pwp_RodzajSlownika is always 0, and the default goes into
                                    ' the column chosen by kind.
                                    SqlQueryTab(NowyIdItem) = "INSERT INTO dbo.pw_Pole (pwp_Id,pwp_TypObiektu,pwp_Pole,pwp_Typ,pwp_Format,pwp_Nazwa,pwp_RodzajSlownika,pwp_Wymagane,pwp_IdSlownika,pwp_Select,pwp_SortSelect," & PoleWlasneTypNazwaSqlParam & ") VALUES ("
                                    SqlQueryTab(NowyIdItem) &= (NowyId + NowyIdItem).ToString & "," & i.ToString & "," & str2sqlQuot(PoleWlasneTStd, False) & "," & PwTyp.ToString & "," & FormatPola.ToString & "," & str2sqlQuot(NazwaPolaWlasnego, False)
                                    SqlQueryTab(NowyIdItem) &= ",0," & If(PoleWymagane, "1", "0") & "," & IdSlownika.ToString & "," & PwSQLSelect & "," & If(DomyslneSortowanie, "1", "0") & "," & WartoscDomyslnaSQL & ")"
                                    ' From version 4400, each field also gets a pw_RelacjaDokDef
                                    ' row with pwr_IdDokDef 0 and pwr_Dostepne 1. It is appended
                                    ' to the same statement text after NewLine(1), so both run or
                                    ' fail together.
                                    If Wersja >= 4400 Then
                                        SqlQueryTab(NowyIdItem) &= NewLine(1) & "INSERT INTO dbo.pw_RelacjaDokDef (pwr_IdPwp,pwr_IdDokDef,pwr_Dostepne) VALUES (" & (NowyId + NowyIdItem).ToString & ",0,1)"
                                    End If

                                    NowyIdItem += 1
                                Next
                                OK = sql_Exec(SQLConnection, True, SqlQueryTab, "Błąd dodania pola: " & NazwaPolaWlasnego, WsKorekta)
                            Else
                                OK = False
                                blad("Błąd nadania identyfikatora")
                            End If
                        End If

                        ' Wynik is set only after a commit, so a failed write leaves -1 and all
                        ' statements are rolled back together.
                        If OK Then
                            WsKorekta.Commit()
                            Wynik = NowyId
                        Else
                            WsKorekta.Rollback()
                        End If
                    Else
                        ' No free slot means no transaction was opened; only the message is shown
                        ' and -1 is returned.
                        blad("Nie udało się znaleźć wolnego pola własnego dla wszystkich typów dokumentów")
                    End If
                Catch ex As Exception
                    ' The exception is reported and any open transaction is rolled back. A failing
                    ' rollback is ignored, so the method still returns -1 instead of throwing.
                    blad("Błąd dodania pola: " & NazwaPolaWlasnego, ex)
                    Try
                        If Not WsKorekta Is Nothing Then WsKorekta.Rollback()
                    Catch ex2 As Exception
                    End Try
                End Try
            End If
        Else
            blad("Pole własne: " & NazwaPolaWlasnego & " istnieje, więc nie zakładam")
            Wynik = -2
        End If

        Return Wynik
    End Function

End Class
