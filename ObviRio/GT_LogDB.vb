' Writes and reads rows of a per-program log table in SQL Server. The constructor checks that the
' table exists and creates it through StworzTabeleLog if needed. Only when the table is ready does
' it store the connection and program id, which DodajZapisLog and PobierzLogInfo test before doing
' any work. DodajZapisLog inserts one row, with the description Deflate-compressed from UTF-8, and
' returns the new identity. PobierzLogInfo reads the program's rows and fills a text column by
' decompressing that description through the shared DeCompressOpisInfo overloads, which also
' accept grid or table rows.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Imports System.Text
Imports ObviRio.Wspolne_RALSAZA



Public Class GTLogDB
    ''' <summary>
    ''' LMyConn and LPrgId keep Nothing and -1 unless the constructor confirms or creates the table.
    ''' DodajZapisLog and PobierzLogInfo test exactly these two fields, so a failed setup makes them
    ''' return -1 or Nothing.
    ''' </summary>
    Private ReadOnly LMyConn As SqlConnection = Nothing
    Private ReadOnly LPrgId As Integer = -1
    ''' <summary>
    ''' Default table name, replaced in the constructor only when a non-empty name is passed
    ''' together with a positive program id and a connection.
    ''' </summary>
    Private ReadOnly LLogTableName As String = "ralsaza_LogKomunikacji"
    ''' <summary>
    ''' Set to True only at the end of a successful constructor, together with LMyConn and LPrgId.
    ''' </summary>
    Public Overloads ReadOnly Property LogInited As Boolean = False
    Public Overloads ReadOnly Property LogTableName As String
    Public Overloads ReadOnly Property ProgramIdPar As Integer

    Sub New(SqlConn As SqlConnection, ProgramId As Integer, Optional LogDbTableName As String = "ralsaza_LogKomunikacji")
        Dim AddLogTable As Boolean = True
        Dim dt As DataTable = New DataTable()

        ' Stored before any check, so ProgramIdPar holds the caller's value even when logging is
        ' not initialised.
        ProgramIdPar = ProgramId

        ' A program id of zero or less, or no connection, skips all setup; LogTableName then stays
        ' Nothing.
        If ProgramId > 0 AndAlso Not SqlConn Is Nothing Then
            If Not String.IsNullOrEmpty(LogDbTableName) Then
                LLogTableName = LogDbTableName
            End If

            ' For example, "ralsaza_LogKomunikacji" becomes
            ' "[dbo].[ralsaza_LogKomunikacji]". The same schema and brackets are used by the
            ' INSERT in DodajZapisLog.
            _LogTableName = "[dbo].[" & LLogTableName & "]"

            ' Sprawdź, czy istnieje tabela LOG 
            If sql_Select(SqlConn, True, dt, "if exists (select * from sysobjects where id = object_id('" & Me.LogTableName & "') and xtype = 'U') (SELECT TOP 1 CAST (1 as BIT) as WYNIK) ELSE (SELECT CAST (0 as BIT) as WYNIK)") Then
                ' The check returns a single row with the bit column WYNIK. If the select fails,
                ' or WYNIK is 0, AddLogTable stays True and the table is created.
                If dt.Rows.Count = 1 AndAlso CBool(dt.Rows(0)("WYNIK")) Then
                    ' Mamy już tabele 
                    AddLogTable = False
                End If
            End If

            ' Dodaaj LOG 
            If AddLogTable Then
                ' From here AddLogTable means "table still missing": it becomes False when the
                ' create script reports success.
                AddLogTable = Not StworzTabeleLog(SqlConn)
            End If

            ' The connection is kept for later calls only after the table is known to exist, so
            ' creation failure leaves the object unusable rather than half-initialised.
            If Not AddLogTable Then
                LPrgId = ProgramId
                LMyConn = SqlConn
                _LogInited = True
            End If
        End If
    End Sub


    'Dodawanie log 
    ' Skrypt dla tabeli  ---------------------------------------------------------------------------------------
    ' Nazwa tabeli z przekazywana jako parametr funkcji !! @LogTableName
    ' Skrypt bazuej na tabeli z RalsaZa: ralsaza_LogKomunikacji
    ' UWAGA: nie mozna dodac z GO (można wskazywac tylko nazwe tabeli [dbo].[ralsaza_LogKomunikacji], bez nazwy bazy danych - nie jest to mozliwe !

    Private Function StworzTabeleLog(SqlConn As SqlConnection) As Boolean
        ' Builds a single batch with CREATE TABLE, the primary key and an index. Constraint and
        ' index names use the unbracketed name, so "ralsaza_LogKomunikacji" gives
        ' PK___ralsaza_LogKomunikacjiId and IX_ralsaza_LogKomunikacji.
        Dim SkryptTabeliLog As String = "CREATE TABLE " & Me.LogTableName & " ( " & Environment.NewLine
        SkryptTabeliLog += "  [glg_Id] [int] IDENTITY (1, 1) NOT NULL ,  " & Environment.NewLine
        SkryptTabeliLog += "  [glg_PrgId] [int] NOT NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_DokId] [int] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_Rodzaj] [int] NOT NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_DateTime] [datetime] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_Status] [int] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_Info] [varchar] (500) COLLATE Polish_CI_AS NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_KhId] [int] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_iParam1] [int] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_iParam2] [int] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_iParam3] [int] NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_sParam1] [varchar] (255) COLLATE Polish_CI_AS NULL , " & Environment.NewLine
        SkryptTabeliLog += "  [glg_sParam2] [varchar] (255) COLLATE Polish_CI_AS NULL , " & Environment.NewLine
        ' glg_Opis holds the Deflate bytes produced by CompressOpisInfo; PobierzLogInfo decodes
        ' them back to text.
        SkryptTabeliLog += "  [glg_Opis] [image] NULL) ON [PRIMARY] " & Environment.NewLine
        SkryptTabeliLog += " ALTER TABLE " & Me.LogTableName & " ADD CONSTRAINT [PK___" & LLogTableName & "Id] PRIMARY KEY  CLUSTERED ([glg_Id])  ON [PRIMARY] " & Environment.NewLine
        SkryptTabeliLog += " CREATE  INDEX [IX_" & LLogTableName & "] ON " & Me.LogTableName & " ([glg_PrgId],[glg_DokId],[glg_Status],[glg_Rodzaj]) ON [PRIMARY] " & Environment.NewLine
        ' The Boolean from sql_Exec is what the constructor uses to decide whether logging is
        ' initialised.
        Dim wynik As Boolean = sql_Exec(SqlConn, True, SkryptTabeliLog)
        Return wynik
    End Function


    ''' <summary>
    ''' Zapisuje komunikat Log o przebiegu operacji E-Mail do tabeli Log (jezeli tabela wpisow istnieje)
    ''' </summary>
    ''' <param name="RodzajWpisu">Rodzaj wpisu (cele uporzadkowania - przyjeto stale w innej czesci programu</param>
    ''' <param name="DokumentId">Id faktury lub wezwania</param>
    ''' <param name="Status">Status komunikatu Status, np. zakladki, wysylki, komunikaty wysylki</param>
    ''' <param name="KontrahentId">Id kontrahenta, firmy</param>
    ''' <param name="LogInfo">Komunikat do loga</param>
    ''' <param name="iParam1">Parametr </param>
    ''' <returns>Id wstawionego wpisu LOG</returns>
    Public Overloads Function DodajZapisLog(RodzajWpisu As Integer, DokumentId As Integer, Status As Integer, KontrahentId As Integer, LogInfo As String, Optional iParam1 As Integer = -1, Optional iParam2 As Integer = -1, Optional iParam3 As Integer = -1, Optional sParam1 As String = "", Optional sParam2 As String = "", Optional LOpisInfo As String = "", Optional ByVal Czas As Date = #1/1/0001#, Optional ByVal trans As SqlTransaction = Nothing) As Integer
        ' Dim sPars(12) gives 13 slots, indices 0 to 12, one for each placeholder in the VALUES
        ' list.
        Dim sPars(12) As SqlParameter                ' Parametry polecenia SQL 
        Dim sSQL As String                           ' Skrypt polecenia
        Dim IdInserted As Integer = -1               ' Zwrotka z Id wstawionego rekordu
        Dim cmd As New SqlCommand


        ' Sprawdź wstępne warunki 
        If Not (Me.LPrgId <= 0) AndAlso Not (Me.LMyConn Is Nothing) Then
            ' Stwórz skrypt 
            sSQL = "DECLARE @tmp_ralsaza_Inserted_tbl TABLE (ID INT);" & Environment.NewLine
            sSQL += "INSERT [dbo].[" & Me.LLogTableName & "] (glg_PrgId, glg_DokId, glg_Rodzaj, glg_DateTime, glg_Status, glg_Info, glg_KhId, glg_iParam1, glg_iParam2, glg_iParam3, glg_sParam1, glg_sParam2, glg_Opis) "
            ' OUTPUT writes the new glg_Id into the table variable, and the final SELECT returns
            ' it as a result set that the reader below reads.
            sSQL += "OUTPUT Inserted.glg_id INTO @tmp_ralsaza_Inserted_tbl VALUES (@PID,@DID,@RD,@DT,@ST,@INFO,@KID,@IP1,@IP2,@IP3,@IS1,@IS2,@EMOP);" & Environment.NewLine
            sSQL += "SELECT ID FROM @tmp_ralsaza_Inserted_tbl"

            ' Przygotuj parametry 
            sPars(0) = New SqlParameter("@INFO", Left(LogInfo.Trim(), 500)) With {.SqlDbType = SqlDbType.VarChar}

            ' The default #1/1/0001# and any other date before 1950-01-01 become the current time,
            ' so calling without Czas stamps the row with Date.Now.
            If IsNothing(Czas) OrElse (Czas < #1950-01-01#) Then Czas = Date.Now

            sPars(1) = New SqlParameter("@DT", Czas) With {.SqlDbType = SqlDbType.DateTime}

            sPars(2) = New SqlParameter("@DID", DokumentId) With {.SqlDbType = SqlDbType.Int}

            sPars(3) = New SqlParameter("@RD", RodzajWpisu) With {.SqlDbType = SqlDbType.Int}

            sPars(4) = New SqlParameter("@ST", Status) With {.SqlDbType = SqlDbType.Int}
            sPars(5) = New SqlParameter("@IP1", iParam1) With {.SqlDbType = SqlDbType.Int}
            sPars(6) = New SqlParameter("@IP2", iParam2) With {.SqlDbType = SqlDbType.Int}
            sPars(7) = New SqlParameter("@IP3", iParam3) With {.SqlDbType = SqlDbType.Int}

            ' Both string parameters are cut to 255 characters to match their varchar(255)
            ' columns.
            sPars(8) = New SqlParameter("@IS1", Left(sParam1, 255)) With {.SqlDbType = SqlDbType.VarChar}

            sPars(9) = New SqlParameter("@IS2", Left(sParam2, 255)) With {.SqlDbType = SqlDbType.VarChar}

            ' An empty description is stored as NULL; anything else is stored as the compressed
            ' byte array.
            sPars(10) = New SqlParameter("@EMOP", IIf(LOpisInfo.Length > 0, CompressOpisInfo(LOpisInfo), DBNull.Value)) With {.SqlDbType = SqlDbType.Image}

            ' The program id always comes from the constructor, so every row belongs to the
            ' program given at setup.
            sPars(11) = New SqlParameter("@PID", Me.LPrgId) With {.SqlDbType = SqlDbType.Int}

            sPars(12) = New SqlParameter("@KID", KontrahentId) With {.SqlDbType = SqlDbType.Int}

            Try
                ' Wykonaj zapytanie
                If LMyConn.State <> ConnectionState.Open Then LMyConn.Open()


                With cmd
                    .Connection = LMyConn
                    ' Timeout in seconds, as defined by SqlCommand.
                    .CommandTimeout = 1500
                    .CommandType = CommandType.Text
                    .Parameters.AddRange(sPars)
                    ' Zapytanie Ww ramach transakcji 
                    If Not (trans Is Nothing) Then .Transaction = trans
                    .CommandText = sSQL

                    ' Odczytaj ID 
                    Dim myDR As SqlDataReader = .ExecuteReader()                    ' zamiana na myDR.RecordsAffected nie działa (-1)
                    ' One row is expected; the loop keeps the last value read.
                    While (myDR.Read())
                        IdInserted = myDR.GetInt32(0)
                    End While
                    myDR.Close()
                End With


            Catch ex As Exception
                ' Any database error returns -1, the same value as when logging is not
                ' initialised.
                IdInserted = -1

            End Try

        End If

        ' Koniec 
        Return IdInserted
    End Function

    ''' <summary>
    ''' Encodes the text as UTF-8 and compresses it with Deflate into a memory stream. Returns an
    ''' empty array if anything throws.
    ''' </summary>
    Private Function CompressOpisInfo(Opis As String) As Byte()
        Dim ms As MemoryStream
        Dim ds As DeflateStream
        Dim buffer(4096) As Byte
        Dim DataBuff As Byte()
        Try
            DataBuff = Encoding.UTF8.GetBytes(Opis)

            ms = New IO.MemoryStream()

            ' leaveOpen True keeps ms usable after the DeflateStream is closed.
            ds = New DeflateStream(ms, CompressionMode.Compress, True)
            ds.Write(DataBuff, 0, DataBuff.Length)
            ' Closing the DeflateStream writes the final compressed block; reading ms before this
            ' would give incomplete data.
            ds.Close()
            ds.Dispose()

            ms.Flush()
            ms.Position = 0

            ' ToArray copies the whole stream content whatever Position is.
            CompressOpisInfo = ms.ToArray()

            ms.Close()
            ms.Dispose()


        Catch ex As Exception
            CompressOpisInfo = New Byte() {}
        End Try

    End Function

    'Dekompresja 

    Public Shared Function DeCompressOpisInfo(DgvRow As DataGridViewRow) As String
        ' Reads the glg_Opis cell of a grid row. DBNull, Nothing or an empty array gives "",
        ' otherwise the byte overload decodes it.
        DeCompressOpisInfo = ""

        If Not IsDBNull(DgvRow.Cells("glg_Opis").Value) AndAlso Not IsNothing(DgvRow.Cells("glg_Opis").Value) AndAlso DirectCast(DgvRow.Cells("glg_Opis").Value, Byte()).Length > 0 Then
            DeCompressOpisInfo = DeCompressOpisInfo(DirectCast(DgvRow.Cells("glg_Opis").Value, Byte()))
        End If
    End Function

    Public Shared Function DeCompressOpisInfo(DtRow As DataRow) As String
        DeCompressOpisInfo = ""

        ' Same checks for a DataRow, such as rows returned by PobierzLogInfo.
        If Not IsDBNull(DtRow("glg_Opis")) AndAlso Not IsNothing(DtRow("glg_Opis")) AndAlso DirectCast(DtRow("glg_Opis"), Byte()).Length > 0 Then
            DeCompressOpisInfo = DeCompressOpisInfo(DirectCast(DtRow("glg_Opis"), Byte()))
        End If
    End Function

    ''' <summary>
    ''' Inflates Deflate data and decodes it as UTF-8. Corrupt input returns "".
    ''' </summary>
    Public Shared Function DeCompressOpisInfo(DaneOpis As Byte()) As String
        Dim ms As MemoryStream
        Dim ds As DeflateStream
        Dim buffer(4096) As Byte

        DeCompressOpisInfo = ""

        Try
            ms = New IO.MemoryStream(DaneOpis)
            ds = New DeflateStream(ms, CompressionMode.Decompress, True)

            ' A Decoder keeps partial multi-byte sequences between reads, so a character split
            ' across two 4097-byte chunks is decoded intact.
            Dim dec As Decoder = Encoding.UTF8.GetDecoder()
            ' The char buffer is sized for the worst case of one full byte chunk, so GetChars
            ' cannot overflow it.
            Dim chars(Encoding.UTF8.GetMaxCharCount(buffer.Length)) As Char
            Dim bytes As Integer = ds.Read(buffer, 0, buffer.Length)
            ' Read returns 0 only at the end of the decompressed data.
            While (bytes <> 0)
                Dim n As Integer = dec.GetChars(buffer, 0, bytes, chars, 0)
                DeCompressOpisInfo += New String(chars, 0, n)
                bytes = ds.Read(buffer, 0, buffer.Length)
            End While

            ds.Close()
            ms.Close()
        Catch ex As Exception
            ' On failure any text already decoded is discarded and "" is returned.
            DeCompressOpisInfo = ""
        End Try

    End Function


    ''' <summary>
    ''' Pobierz dane LogKomunikacji ze wskazanej tabeli Log
    ''' </summary>
    Public Function PobierzLogInfo(Optional WarunekWhere As String = "", Optional WarunekOrderBy As String = "glg_DateTime,glg_Id", Optional ByVal trans As SqlTransaction = Nothing) As DataTable
        ' Stays Nothing when logging is not initialised or the select fails.
        Dim DaneLogKomunikacji As DataTable = Nothing
        Dim Zapytanie As String

        ' Sprawdź wstępne warunki 
        If Not (Me.LPrgId <= 0) AndAlso Not (Me.LMyConn Is Nothing) Then
            ' Pobierz dane Log dla tego programu
            DaneLogKomunikacji = New DataTable
            ' The program filter is always applied, and WarunekWhere is appended with AND. For
            ' example, WarunekWhere "glg_Status=2" with program 5 gives "WHERE [glg_PrgId]=5 AND
            ' glg_Status=2 ORDER BY glg_DateTime,glg_Id". glg_OpisDec starts as '' for every row.
            Zapytanie = "SELECT *, CAST ('' as nvarchar) as glg_OpisDec FROM " & Me.LogTableName & " WHERE [glg_PrgId]=" & Me.LPrgId.ToString & If(String.IsNullOrEmpty(WarunekWhere), "", " AND " & WarunekWhere) & " ORDER BY " & WarunekOrderBy

            If Not sql_Select(Me.LMyConn, True, DaneLogKomunikacji, Zapytanie, , trans) Then
                DaneLogKomunikacji.Dispose()
                DaneLogKomunikacji = Nothing
            Else
                ' Odkoduj opis (jako textbox) - ewentualne zawijanie sie (importat jest przejrzystość opisu

                For Each dr As DataRow In DaneLogKomunikacji.Rows
                    ' Zdekoduj opis
                    If Not IsDBNull(dr("glg_Opis")) AndAlso Not IsNothing(dr("glg_Opis")) AndAlso DirectCast(dr("glg_Opis"), Byte()).Length > 0 Then
                        ' Rows without a stored description keep the empty glg_OpisDec value from
                        ' the query.
                        dr("glg_OpisDec") = DeCompressOpisInfo(DirectCast(dr("glg_Opis"), Byte()))
                    End If
                Next
            End If
        End If

        ' Koniec
        Return DaneLogKomunikacji
    End Function

End Class

''' <summary>
''' Declares a class with no members.
''' </summary>
Public Class GT_TwList_tmp
End Class
