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

    ''' <summary>
    ''' Date as text. Dt2StrPolska is the stored and shown form (yyyy-MM-dd): Str2Date and
    ''' Date.TryParse read it back in any culture. The SQL kinds return complete literals
    ''' ('yyyy-MM-dd' or 'yyyy-MM-dd HH:mm:ss'), the *Cast kinds wrap them in CAST(... AS datetime).
    ''' </summary>
    Public Shared Function dt2str(Data As Date, Optional Rodzaj As Daty2StrEnum = Daty2StrEnum.Dt2StrPolska) As String
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim Dzien As String = Data.ToString("yyyy-MM-dd", Inv)
        Dim DzienCzas As String = Data.ToString("yyyy-MM-dd HH:mm:ss", Inv)
        Select Case Rodzaj
            Case Daty2StrEnum.Dt2StrPolskaCzas : Return DzienCzas
            Case Daty2StrEnum.Dt2StrSQL : Return "'" & Dzien & "'"
            Case Daty2StrEnum.Dt2StrSQLCast : Return "CAST('" & Dzien & "' AS datetime)"
            Case Daty2StrEnum.Dt2StrSQLCzas : Return "'" & DzienCzas & "'"
            Case Daty2StrEnum.Dt2StrSQLCzasCast : Return "CAST('" & DzienCzas & "' AS datetime)"
            Case Else : Return Dzien
        End Select
    End Function

    ' One command for the helpers below. A closed connection is opened; it is never closed here.
    Private Shared Function NowaKomenda(SqlConn As SqlConnection, Tekst As String, Trans As SqlTransaction, TimeoutSek As Integer, Parametry As SqlParameter()) As SqlCommand
        If SqlConn.State = ConnectionState.Closed Then SqlConn.Open()
        Dim cmd As New SqlCommand(Tekst, SqlConn) With {.Transaction = Trans, .CommandTimeout = Math.Max(TimeoutSek, 0)}
        If Parametry IsNot Nothing Then
            For Each p As SqlParameter In Parametry
                If p IsNot Nothing Then cmd.Parameters.Add(p)
            Next
        End If
        Return cmd
    End Function

    ' Parameters are detached so that callers can pass the same array again.
    Private Shared Sub ZwolnijKomende(cmd As SqlCommand)
        If cmd Is Nothing Then Return
        cmd.Parameters.Clear()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Fills Wynik with the rows of the query (the first result set of the batch). The rows are
    ''' cleared first; existing columns are kept and new ones are added. With Kontynuuj False
    ''' nothing runs and False is returned. An error is shown through blad unless OpisBledu is
    ''' Nothing.
    ''' </summary>
    Public Shared Function sql_Select(SqlConn As SqlConnection, Kontynuuj As Boolean, ByRef Wynik As DataTable, Zapytanie As String,
                                      Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                      Optional TimeoutSek As Integer = 1500, Optional Parametry As SqlParameter() = Nothing) As Boolean
        If Not Kontynuuj Then Return False
        Dim cmd As SqlCommand = Nothing
        Try
            If Wynik Is Nothing Then Wynik = New DataTable
            Wynik.Clear()
            cmd = NowaKomenda(SqlConn, Zapytanie, Trans, TimeoutSek, Parametry)
            Using da As New SqlDataAdapter(cmd)
                da.Fill(Wynik)
            End Using
            Return True
        Catch ex As Exception
            If OpisBledu IsNot Nothing Then blad(OpisBledu, ex, SqlConn, Nothing)
            Return False
        Finally
            ZwolnijKomende(cmd)
        End Try
    End Function

    ''' <summary>
    ''' Reads column NazwaKolumny (any case) of the first row into Wartosc, converted to the type
    ''' Wartosc already holds. No row or NULL leaves Wartosc unchanged and still returns True.
    ''' </summary>
    Public Shared Function sql_Select_Value(SqlConn As SqlConnection, Kontynuuj As Boolean, ByRef Wartosc As Object, Zapytanie As String, NazwaKolumny As String,
                                            Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                            Optional TimeoutSek As Integer = 1500, Optional Parametry As SqlParameter() = Nothing) As Boolean
        If Not Kontynuuj Then Return False
        Dim dt As New DataTable
        If Not sql_Select(SqlConn, True, dt, Zapytanie, OpisBledu, Trans, TimeoutSek, Parametry) Then Return False
        Try
            If dt.Rows.Count = 0 Then Return True
            Dim Kol As DataColumn = Nothing
            For Each c As DataColumn In dt.Columns
                If String.Equals(c.ColumnName, NazwaKolumny, StringComparison.OrdinalIgnoreCase) Then Kol = c : Exit For
            Next
            If Kol Is Nothing Then Throw New ArgumentException("Brak kolumny " & NazwaKolumny & " w wyniku zapytania")
            Dim w As Object = dt.Rows(0)(Kol)
            If IsDBNull(w) Then Return True
            If Wartosc IsNot Nothing AndAlso Not TypeOf Wartosc Is String Then
                w = Convert.ChangeType(w, Wartosc.GetType, Globalization.CultureInfo.InvariantCulture)
            ElseIf TypeOf Wartosc Is String Then
                w = Convert.ToString(w, Globalization.CultureInfo.InvariantCulture)
            End If
            Wartosc = w
            Return True
        Catch ex As Exception
            If OpisBledu IsNot Nothing Then blad(OpisBledu, ex, SqlConn, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>Runs one command (it may hold several statements). Note: parameters come before the timeout.</summary>
    Public Shared Function sql_Exec(SqlConn As SqlConnection, Kontynuuj As Boolean, Polecenie As String,
                                    Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                    Optional Parametry As SqlParameter() = Nothing, Optional TimeoutSek As Integer = 1500) As Boolean
        If Not Kontynuuj Then Return False
        Dim cmd As SqlCommand = Nothing
        Try
            cmd = NowaKomenda(SqlConn, Polecenie, Trans, TimeoutSek, Parametry)
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            If OpisBledu IsNot Nothing Then blad(OpisBledu, ex, SqlConn, Nothing)
            Return False
        Finally
            ZwolnijKomende(cmd)
        End Try
    End Function

    ''' <summary>
    ''' Runs the elements as separate batches, in order, and stops at the first failure (so a
    ''' CREATE TRIGGER can start its own batch and an UPDATE can follow the ALTER that adds its
    ''' column). Empty elements are skipped.
    ''' </summary>
    Public Shared Function sql_Exec(SqlConn As SqlConnection, Kontynuuj As Boolean, Polecenia As String(),
                                    Optional OpisBledu As String = Nothing, Optional Trans As SqlTransaction = Nothing,
                                    Optional Parametry As SqlParameter() = Nothing, Optional TimeoutSek As Integer = 1500) As Boolean
        If Not Kontynuuj OrElse Polecenia Is Nothing Then Return False
        For Each Polecenie As String In Polecenia
            If String.IsNullOrWhiteSpace(Polecenie) Then Continue For
            If Not sql_Exec(SqlConn, True, Polecenie, OpisBledu, Trans, Parametry, TimeoutSek) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Comma-separated column list of a table, in column order (from INFORMATION_SCHEMA.COLUMNS of
    ''' the connection's database; Baza is that database). WNawiasach puts each name in [ ].
    ''' "" on failure.
    ''' </summary>
    Public Shared Function sql_ListaPolDoSQLaDB(SqlConn As SqlConnection, Tabela As String, Baza As String, Schemat As String, Trans As SqlTransaction, WNawiasach As Boolean) As String
        Dim dt As New DataTable
        Dim Par As SqlParameter() = {New SqlParameter("@TAB", SqlDbType.NVarChar, 128) With {.Value = Tabela},
                                     New SqlParameter("@SCH", SqlDbType.NVarChar, 128) With {.Value = If(String.IsNullOrEmpty(Schemat), "dbo", Schemat)}}
        If Not sql_Select(SqlConn, True, dt, "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME=@TAB AND TABLE_SCHEMA=@SCH ORDER BY ORDINAL_POSITION",
                          "~Błąd odczytu listy pól tabeli " & Tabela, Trans, 1500, Par) Then Return ""
        Dim Lista As New List(Of String)
        For Each r As DataRow In dt.Rows
            Lista.Add(If(WNawiasach, "[" & r(0).ToString.Replace("]", "]]") & "]", r(0).ToString))
        Next
        Return String.Join(",", Lista)
    End Function

    ''' <summary>Doubles the quotes for use inside '...'; the caller adds the quotes. Nothing gives "".</summary>
    Public Shared Function str2sql(Tekst As String) As String
        If Tekst Is Nothing Then Return ""
        Return Tekst.Replace("'", "''")
    End Function

    ''' <summary>A complete SQL string literal; Unicode (the default) gives N'...'.</summary>
    Public Shared Function str2sqlQuot(Tekst As String, Optional Unicode As Boolean = True) As String
        Return If(Unicode, "N'", "'") & str2sql(Tekst) & "'"
    End Function

    ''' <summary>
    ''' Reserves Ilosc consecutive ids for a table in the host's counter table ins_ident
    ''' (ido_nazwa = table name, ido_wartosc = last id given out) and returns the first of them.
    ''' Returns -1 on failure, also when the table has no counter row.
    ''' </summary>
    Public Shared Function tbl_insIdent_max_id(SqlConn As SqlConnection, NazwaTabeli As String, Ilosc As Integer, Trans As SqlTransaction) As Integer
        If SqlConn Is Nothing OrElse String.IsNullOrEmpty(NazwaTabeli) OrElse Ilosc < 1 Then Return -1
        Dim WlasnaTrans As SqlTransaction = Nothing
        Dim Ostatni As Integer = -1
        Try
            If Trans Is Nothing Then
                If SqlConn.State = ConnectionState.Closed Then SqlConn.Open()
                WlasnaTrans = SqlConn.BeginTransaction
            End If
            Dim t As SqlTransaction = If(Trans, WlasnaTrans)
            Dim ok As Boolean = sql_Exec(SqlConn, True, "UPDATE dbo.ins_ident SET ido_wartosc=ido_wartosc+@ILE WHERE ido_nazwa=@NAZWA", "~Błąd nadania identyfikatora dla " & NazwaTabeli, t,
                                         {New SqlParameter("@ILE", SqlDbType.Int) With {.Value = Ilosc}, New SqlParameter("@NAZWA", SqlDbType.VarChar, 128) With {.Value = NazwaTabeli}})
            ok = sql_Select_Value(SqlConn, ok, Ostatni, "SELECT ido_wartosc FROM dbo.ins_ident WHERE ido_nazwa=@NAZWA", "ido_wartosc", "~Błąd odczytu identyfikatora dla " & NazwaTabeli, t, 1500,
                                  {New SqlParameter("@NAZWA", SqlDbType.VarChar, 128) With {.Value = NazwaTabeli}})
            If Not ok OrElse Ostatni < Ilosc Then Ostatni = -1
            If WlasnaTrans IsNot Nothing Then
                If Ostatni > 0 Then WlasnaTrans.Commit() Else WlasnaTrans.Rollback()
            End If
        Catch ex As Exception
            blad("~Błąd nadania identyfikatora dla " & NazwaTabeli, ex, SqlConn, Nothing)
            Try
                If WlasnaTrans IsNot Nothing Then WlasnaTrans.Rollback()
            Catch
            End Try
            Return -1
        End Try
        If Ostatni < 0 Then Return -1
        Return Ostatni - Ilosc + 1
    End Function

    ' Key stream of the program's own password encoding (PassCode).
    Private Shared Function PassKlucz(i As Integer) As Integer
        Return (&H6B + 37 * i + (i * i) Mod 11) And &HFF
    End Function

    ''' <summary>
    ''' The program's own reversible encoding of stored passwords, trial records and licence
    ''' lines: the UTF-8 bytes plus a check byte, each mixed with a key stream and the previous
    ''' output byte, written as upper-case hex (safe in varchar columns, the registry and the
    ''' Chr(253)/Chr(254) separated records). "" stays "".
    ''' </summary>
    Public Shared Function PassCode(Tekst As String) As String
        If String.IsNullOrEmpty(Tekst) Then Return ""
        Dim Bajty As New List(Of Byte)(Text.Encoding.UTF8.GetBytes(Tekst))
        Dim Suma As Integer = &H5A
        For Each b In Bajty : Suma = (Suma * 3 + b) And &HFF : Next
        Bajty.Add(CByte(Suma))
        Dim sb As New Text.StringBuilder
        Dim Poprzedni As Integer = &H3C
        For i As Integer = 0 To Bajty.Count - 1
            Dim c As Integer = Bajty(i) Xor PassKlucz(i) Xor Poprzedni
            sb.Append(c.ToString("X2"))
            Poprzedni = c
        Next
        Return sb.ToString
    End Function

    ''' <summary>Reverses PassCode. Text that is not a valid PassCode result gives "".</summary>
    Public Shared Function PassDeCode(Tekst As String) As String
        If String.IsNullOrEmpty(Tekst) Then Return ""
        Dim Kod() As Byte = HexNaBajty(Tekst.Trim)
        If Kod Is Nothing OrElse Kod.Length < 2 Then Return ""
        Dim Bajty(Kod.Length - 2) As Byte
        Dim Poprzedni As Integer = &H3C, Suma As Integer = &H5A, b As Integer
        For i As Integer = 0 To Kod.Length - 1
            b = Kod(i) Xor PassKlucz(i) Xor Poprzedni
            Poprzedni = Kod(i)
            If i < Kod.Length - 1 Then
                Bajty(i) = CByte(b)
                Suma = (Suma * 3 + b) And &HFF
            End If
        Next
        If b <> Suma Then Return ""
        Try
            Return New Text.UTF8Encoding(False, True).GetString(Bajty)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>Decodes one line of a licence (file or database); the lines use the PassCode encoding.</summary>
    Public Shared Function PassDeCodeLic(Tekst As String) As String
        Return PassDeCode(Tekst)
    End Function

    ' Hex text to bytes; Nothing when the text is not an even run of hex digits.
    Private Shared Function HexNaBajty(Hex As String) As Byte()
        If Hex Is Nothing OrElse Hex.Length Mod 2 <> 0 Then Return Nothing
        Dim Wynik(Hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To Wynik.Length - 1
            If Not Byte.TryParse(Hex.Substring(i * 2, 2), Globalization.NumberStyles.AllowHexSpecifier, Globalization.CultureInfo.InvariantCulture, Wynik(i)) Then Return Nothing
        Next
        Return Wynik
    End Function

    ''' <summary>
    ''' Text as hex for the command line and the stored licence: the UTF-8 bytes, each as
    ''' ZnakowNaBajt (callers pass 2) upper-case hex digits. Hex2Str reverses it.
    ''' </summary>
    Public Shared Function Str2Hex(Tekst As String, ZnakowNaBajt As Integer) As String
        If String.IsNullOrEmpty(Tekst) Then Return ""
        Dim sb As New Text.StringBuilder
        For Each b As Byte In Text.Encoding.UTF8.GetBytes(Tekst)
            sb.Append(b.ToString("X2"))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Reverses Str2Hex. Text that is not valid hex of UTF-8 gives "".</summary>
    Public Shared Function Hex2Str(Hex As String) As String
        If String.IsNullOrEmpty(Hex) Then Return ""
        Dim Bajty() As Byte = HexNaBajty(Hex.Trim)
        If Bajty Is Nothing Then Return ""
        Try
            Return New Text.UTF8Encoding(False, True).GetString(Bajty)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' True when Nip equals the NIP of the company in the database, ignoring everything but
    ''' digits (dashes, spaces, a PL prefix). The company NIP is its own address (adr__Ewid type 8);
    ''' with NipLicencji the NIP the host is licensed to (pd__Podmiot.pd_LicNIP) is used instead.
    ''' Any failure gives False.
    ''' </summary>
    Public Shared Function SprawdzNip(SqlConn As SqlConnection, Nip As String, Optional NipLicencji As Boolean = False, Optional Trans As SqlTransaction = Nothing) As Boolean
        Dim Szukany As String = TylkoCyfry(Nip)
        If SqlConn Is Nothing OrElse Szukany.Length = 0 Then Return False
        Dim dt As New DataTable
        Dim Zapytanie As String = If(NipLicencji, "SELECT pd_LicNIP AS nip FROM dbo.pd__Podmiot WHERE pd_Id=1",
                                     "SELECT adr_NIP AS nip FROM dbo.adr__Ewid WHERE adr_TypAdresu=8")
        If Not sql_Select(SqlConn, True, dt, Zapytanie, Nothing, Trans, 1500) Then Return False
        For Each r As DataRow In dt.Rows
            If Not IsDBNull(r(0)) AndAlso TylkoCyfry(r(0).ToString) = Szukany Then Return True
        Next
        Return False
    End Function

    Private Shared Function TylkoCyfry(Tekst As String) As String
        If Tekst Is Nothing Then Return ""
        Return New String(Tekst.Where(Function(z) z >= "0"c AndAlso z <= "9"c).ToArray)
    End Function

    ''' <summary>Shows Tekst as a tool tip on the control for CzasSek seconds (below the control when PodKontrolka).</summary>
    Public Shared Sub TipShowUni(Kontrolka As Control, Tip As ToolTip, Tekst As String, PodKontrolka As Boolean, Optional CzasSek As Decimal = 1.5D)
        If Kontrolka Is Nothing OrElse Tip Is Nothing Then Return
        Dim ms As Integer = CInt(Math.Min(Math.Max(CzasSek, 0.1D), 600D) * 1000D)
        Try
            If PodKontrolka Then
                Tip.Show(Tekst, Kontrolka, 0, Kontrolka.Height, ms)
            Else
                Tip.Show(Tekst, Kontrolka, ms)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Brings the window to the front above other programs' windows.</summary>
    Public Shared Sub MeTopMost(Okno As Form)
        If Okno Is Nothing Then Return
        Okno.TopMost = True
        Okno.BringToFront()
        Okno.Activate()
        Okno.TopMost = False
    End Sub

    ''' <summary>Lets the user pick a folder, starting from the TextBox text, and writes the choice into it.</summary>
    Public Shared Sub WybierzKatalog(Pole As TextBox)
        If Pole Is Nothing Then Return
        Using fb As New FolderBrowserDialog With {.ShowNewFolderButton = True}
            If Pole.Text.Trim.Length > 0 AndAlso IO.Directory.Exists(Pole.Text.Trim) Then fb.SelectedPath = Pole.Text.Trim
            If fb.ShowDialog(Pole.FindForm) = DialogResult.OK Then Pole.Text = fb.SelectedPath
        End Using
    End Sub

    ''' <summary>
    ''' The path itself when no such file exists, else the first free "name_N.ext" (N 1-9999)
    ''' in the same folder; "" when there is none.
    ''' </summary>
    Public Shared Function UnikalnaNazwaPliku(Sciezka As String) As String
        If String.IsNullOrEmpty(Sciezka) Then Return ""
        If Not IO.File.Exists(Sciezka) Then Return Sciezka
        Dim Katalog As String = IO.Path.GetDirectoryName(Sciezka)
        Dim Nazwa As String = IO.Path.GetFileNameWithoutExtension(Sciezka)
        Dim Rozsz As String = IO.Path.GetExtension(Sciezka)
        For i As Integer = 1 To 9999
            Dim Nowa As String = IO.Path.Combine(Katalog, Nazwa & "_" & i.ToString & Rozsz)
            If Not IO.File.Exists(Nowa) Then Return Nowa
        Next
        Return ""
    End Function

    ''' <summary>Same rule as UnikalnaNazwaPliku for an entry name inside an open archive.</summary>
    Public Shared Function UnikalnaNazwaPlikuZIP(NazwaPliku As String, Archiwum As IO.Compression.ZipArchive) As String
        If Archiwum Is Nothing OrElse Archiwum.GetEntry(NazwaPliku) Is Nothing Then Return NazwaPliku
        Dim Nazwa As String = IO.Path.GetFileNameWithoutExtension(NazwaPliku)
        Dim Rozsz As String = IO.Path.GetExtension(NazwaPliku)
        For i As Integer = 1 To 9999
            Dim Nowa As String = Nazwa & "_" & i.ToString & Rozsz
            If Archiwum.GetEntry(Nowa) Is Nothing Then Return Nowa
        Next
        Return ""
    End Function

    ''' <summary>Replaces the characters Windows does not allow in a file name (and control characters) with "_".</summary>
    Public Shared Function ReplaceCharFileName(Nazwa As String) As String
        If Nazwa Is Nothing Then Return ""
        Dim sb As New Text.StringBuilder(Nazwa.Length)
        For Each z As Char In Nazwa
            sb.Append(If(AscW(z) < 32 OrElse "\/:*?""<>|".IndexOf(z) >= 0, "_"c, z))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Encodes the characters with a meaning in HTML (&amp; &lt; &gt; &quot; &#39;).</summary>
    Public Shared Function KodujZnakiTekstuHTML(Tekst As String) As String
        If Tekst Is Nothing Then Return ""
        Return Tekst.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&#39;")
    End Function

    ' AES-256 key from the key text.
    Private Shared Function KluczAES(Klucz As String) As Byte()
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Return sha.ComputeHash(Text.Encoding.UTF8.GetBytes(If(Klucz, "")))
        End Using
    End Function

    ''' <summary>AES-256-CBC with a key derived from Klucz; a random IV goes in front; Base64 text. "" stays "".</summary>
    Public Shared Function EncryptAES(Tekst As String, Klucz As String) As String
        If String.IsNullOrEmpty(Tekst) Then Return ""
        Using aes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
            aes.Key = KluczAES(Klucz)
            aes.GenerateIV()
            Using enc = aes.CreateEncryptor()
                Dim Dane() As Byte = Text.Encoding.UTF8.GetBytes(Tekst)
                Dim Szyfr() As Byte = enc.TransformFinalBlock(Dane, 0, Dane.Length)
                Return Convert.ToBase64String(aes.IV.Concat(Szyfr).ToArray)
            End Using
        End Using
    End Function

    ''' <summary>Reverses EncryptAES. "" or text that does not decrypt with this key gives "".</summary>
    Public Shared Function DecryptAES(Szyfr As String, Klucz As String) As String
        If String.IsNullOrEmpty(Szyfr) Then Return ""
        Try
            Dim Dane() As Byte = Convert.FromBase64String(Szyfr)
            If Dane.Length < 32 Then Return ""
            Using aes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
                aes.Key = KluczAES(Klucz)
                aes.IV = Dane.Take(16).ToArray
                Using dec = aes.CreateDecryptor()
                    Return Text.Encoding.UTF8.GetString(dec.TransformFinalBlock(Dane, 16, Dane.Length - 16))
                End Using
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Copies the grid (visible columns, header line first) to the clipboard as tab-separated
    ''' text, only the selected rows when TylkoZaznaczone. False on failure.
    ''' </summary>
    Public Shared Function kopiuj_grid_do_schowka(Grid As DataGridView, TylkoZaznaczone As Boolean) As Boolean
        If Grid Is Nothing Then Return False
        Try
            Dim Kolumny = Grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
            Dim sb As New Text.StringBuilder
            sb.AppendLine(String.Join(vbTab, Kolumny.Select(Function(c) c.HeaderText)))
            For Each r As DataGridViewRow In Grid.Rows
                If r.IsNewRow OrElse (TylkoZaznaczone AndAlso Not r.Selected) Then Continue For
                sb.AppendLine(String.Join(vbTab, Kolumny.Select(Function(c) If(r.Cells(c.Index).FormattedValue, "").ToString.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))))
            Next
            Clipboard.SetText(sb.ToString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits the trimmed text at the last space that keeps Czesc1 within MaxDlugosc; Czesc2 is
    ''' the trimmed rest. Returns 1 when the text fits whole, 2 when split, 0 for a bad length
    ''' and -1 when no word boundary fits (Czesc1 and Czesc2 are then "").
    ''' </summary>
    Public Shared Function PodzielStringSlowazTrim(Tekst As String, ByRef Czesc1 As String, ByRef Czesc2 As String, MaxDlugosc As Integer) As Integer
        Czesc1 = "" : Czesc2 = ""
        If MaxDlugosc <= 0 Then Return 0
        Dim t As String = If(Tekst, "").Trim
        If t.Length <= MaxDlugosc Then
            Czesc1 = t
            Return 1
        End If
        Dim Poz As Integer = t.LastIndexOf(" "c, MaxDlugosc)
        If Poz <= 0 Then Return -1
        Czesc1 = t.Substring(0, Poz).Trim
        Czesc2 = t.Substring(Poz + 1).Trim
        Return 2
    End Function

    ''' <summary>
    ''' The text blad shows: the description, the exception message (with the SQL error number)
    ''' and the database it concerns (Baza, else the connection's database). Nothing is sent from
    ''' here: the flags are kept for the callers' form.
    ''' </summary>
    Private Shared Function blad_opis(Opis As String, ex As Exception, SqlConn As SqlConnection, Baza As String, WysylkaMaila As Boolean, p6 As Boolean) As String
        Dim Tekst As String = If(Opis, "")
        If ex IsNot Nothing Then
            Tekst &= NewLine(2) & "Opis błędu: " & ex.Message
            If TypeOf ex Is SqlException Then Tekst &= NewLine(1) & "Numer błędu SQL: " & DirectCast(ex, SqlException).Number.ToString
        End If
        If String.IsNullOrEmpty(Baza) AndAlso SqlConn IsNot Nothing Then
            Try
                Baza = SqlConn.Database
            Catch
            End Try
        End If
        If Not String.IsNullOrEmpty(Baza) Then Tekst &= NewLine(2) & "Baza danych: " & Baza
        Return Tekst
    End Function

    ''' <summary>
    ''' True when a custom field named Nazwa already exists: a standard field slot of contractors
    ''' (kh_parametrG) or products (tw_parametr), or an extended field (pw_Pole) on any of the
    ''' object types. A failed check also gives True, so nothing is created twice.
    ''' </summary>
    Public Shared Function CzyIstniejePoleWlase(SqlConn As SqlConnection, Rodzaj As PolaWlasneTypEnum, Nazwa As String, TypObiektu As Integer()) As Boolean
        Dim Szukana As String = If(Nazwa, "").Trim
        If Rodzaj = PolaWlasneTypEnum.StandardoweKontrahenci OrElse Rodzaj = PolaWlasneTypEnum.StandardoweTowary Then
            Dim Pole As String = If(Rodzaj = PolaWlasneTypEnum.StandardoweKontrahenci, "khp_Nazwa", "twp_Nazwa")
            Dim dt As New DataTable
            If Not sql_Select(SqlConn, True, dt, "SELECT * FROM dbo." & If(Rodzaj = PolaWlasneTypEnum.StandardoweKontrahenci, "kh_parametrG", "tw_parametr"), "Błąd sprawdzania pól własnych") Then Return True
            For Each r As DataRow In dt.Rows
                For i As Integer = 1 To 8
                    If dt.Columns.Contains(Pole & i.ToString) AndAlso Not IsDBNull(r(Pole & i.ToString)) AndAlso
                        String.Equals(r(Pole & i.ToString).ToString.Trim, Szukana, StringComparison.CurrentCultureIgnoreCase) Then Return True
                Next
            Next
            Return False
        End If
        If TypObiektu Is Nothing OrElse TypObiektu.Length = 0 Then Return False
        Dim Ile As Integer = 0
        If Not sql_Select_Value(SqlConn, True, Ile, "SELECT COUNT(*) AS il FROM dbo.pw_Pole WHERE pwp_Nazwa=@NAZWA AND pwp_TypObiektu IN (" & String.Join(",", TypObiektu.Select(Function(t) t.ToString)) & ")", "il",
                                "Błąd sprawdzania pól własnych", Nothing, 1500, {New SqlParameter("@NAZWA", SqlDbType.VarChar, 50) With {.Value = Szukana}}) Then Return True
        Return Ile > 0
    End Function

    ''' <summary>
    ''' The host version from the database property "wer" as a number comparable with 1000, 4400
    ''' and 8700: its digits read as one integer ("8700" gives 8700). No digits gives 0.
    ''' </summary>
    Public Shared Function WersjaGT(Wersja As String) As Integer
        Dim Cyfry As String = TylkoCyfry(Wersja)
        Dim w As Integer
        If Cyfry.Length = 0 OrElse Not Integer.TryParse(Left(Cyfry, 9), w) Then Return 0
        Return w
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
