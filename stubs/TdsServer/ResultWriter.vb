' Stand-in for SQL Server for this project's tries and tests: PostgreSQL result sets as TDS COLMETADATA/ROW tokens.
Imports Npgsql.PostgresTypes

Public Class ResultWriter
    Private Enum K
        I2
        I4
        I8
        Bit
        Money
        Dec
        F8
        F4
        Dt
        Dat
        Bin
        Str
    End Enum

    Private Shared ReadOnly Epoch1900 As New DateTime(1900, 1, 1)

    Private Shared Function KindOf(pt As PostgresType) As K
        Dim nm = pt.Name.ToLowerInvariant()
        If nm = "mssql_bit" Then Return K.Bit
        If nm = "mssql_money" Then Return K.Money
        Dim dom = TryCast(pt, PostgresDomainType)
        If dom IsNot Nothing Then Return KindOf(dom.BaseType)
        Select Case nm
            Case "smallint" : Return K.I2
            Case "integer", "oid" : Return K.I4
            Case "bigint" : Return K.I8
            Case "boolean" : Return K.Bit
            Case "numeric" : Return K.Dec
            Case "money" : Return K.Money
            Case "double precision" : Return K.F8
            Case "real" : Return K.F4
            Case "timestamp without time zone", "timestamp with time zone" : Return K.Dt
            Case "date" : Return K.Dat
            Case "bytea" : Return K.Bin
        End Select
        Return K.Str
    End Function

    Private n As Integer
    Private kinds() As K
    Private prec(), scale() As Integer
    Private colNames() As String
    Public Origins() As (Table As UInteger, Att As Integer)   ' table column a result column comes from
    Private ReadOnly rows As New List(Of Object())

    ' Reads the whole result set (the reader must be closed before the domain look-up).
    Public Shared Function Read(rd As NpgsqlDataReader) As ResultWriter
        Dim w As New ResultWriter
        w.Fill(rd)
        Return w
    End Function

    ' smallint columns that are really bit (mssql_bit domain of a table column, or a CAST to bit)
    Public Sub MarkBits(isBit As Func(Of Integer, Boolean))
        For i = 0 To n - 1
            If kinds(i) = K.I2 AndAlso isBit(i) Then kinds(i) = K.Bit
        Next
    End Sub

    Private Sub Fill(rd As NpgsqlDataReader)
        n = rd.FieldCount
        ReDim kinds(n - 1), prec(n - 1), scale(n - 1), colNames(n - 1), Origins(n - 1)
        Dim schema = rd.GetColumnSchema()
        For i = 0 To n - 1
            colNames(i) = rd.GetName(i)
            Origins(i) = (schema(i).TableOID, If(schema(i).ColumnAttributeNumber, 0))
            kinds(i) = KindOf(rd.GetPostgresType(i))
            If kinds(i) = K.Dec Then
                prec(i) = If(schema(i).NumericPrecision, -1)
                scale(i) = If(schema(i).NumericScale, -1)
            End If
        Next
        While rd.Read()
            Dim a(n - 1) As Object
            For i = 0 To n - 1
                If rd.IsDBNull(i) Then
                    a(i) = Nothing
                ElseIf kinds(i) = K.Dec OrElse kinds(i) = K.Money Then
                    Try
                        a(i) = rd.GetDecimal(i)
                    Catch ex As OverflowException
                        a(i) = CDec(rd.GetDouble(i))
                    End Try
                ElseIf kinds(i) = K.Str Then
                    Dim v = rd.GetValue(i)
                    a(i) = If(TypeOf v Is String, v, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                Else
                    a(i) = rd.GetValue(i)
                End If
            Next
            rows.Add(a)
        End While
    End Sub

    Public ReadOnly Property ColumnName(i As Integer) As String
        Get
            Return colNames(i)
        End Get
    End Property

    ' Writes COLMETADATA and the ROW tokens; returns the row count.
    Public Function Write(o As TdsOut, names As Dictionary(Of String, String)) As Long
        For i = 0 To n - 1
            ' A numeric column without a known precision and scale is announced as decimal(38, s).
            ' Here s is the largest scale among its values, capped at 20, and each value is then
            ' rounded to that scale. SQL Server announces the column's declared precision and
            ' scale instead.
            If kinds(i) = K.Dec AndAlso (prec(i) <= 0 OrElse scale(i) < 0) Then
                Dim sc = 0
                For Each r In rows
                    If r(i) IsNot Nothing Then sc = Math.Max(sc, CDec(r(i)).Scale)
                Next
                prec(i) = 38 : scale(i) = Math.Min(sc, 20)
            End If
        Next
        ' COLMETADATA
        o.B(&H81) : o.U16(n)
        For i = 0 To n - 1
            ' Every column is announced as nullable, whereas SQL Server marks a NOT NULL column as
            ' not nullable.
            o.U32(0) : o.U16(&H9) ' nullable, updatable unknown
            Select Case kinds(i)
                Case K.I2 : o.B(&H26) : o.B(2)
                Case K.I4 : o.B(&H26) : o.B(4)
                Case K.I8 : o.B(&H26) : o.B(8)
                Case K.Bit : o.B(&H68) : o.B(1)
                Case K.Money : o.B(&H6E) : o.B(8)
                Case K.Dec : o.B(&H6A) : o.B(17) : o.B(prec(i)) : o.B(scale(i))
                Case K.F8 : o.B(&H6D) : o.B(8)
                Case K.F4 : o.B(&H6D) : o.B(4)
                Case K.Dt : o.B(&H6F) : o.B(8)
                Case K.Dat : o.B(&H28)
                Case K.Bin : o.B(&HA5) : o.U16(&HFFFF)
                ' Every text column goes out as nvarchar(max) in Polish_CI_AS, whatever its
                ' declared type or length. SQL Server announces varchar or nvarchar with the
                ' declared length.
                Case K.Str : o.B(&HE7) : o.U16(&HFFFF) : o.Bytes(Program.Collation)
            End Select
            Dim nm = colNames(i)
            Dim orig As String = Nothing
            If nm = "?column?" Then
                nm = ""
            ElseIf names IsNot Nothing AndAlso names.TryGetValue(nm.ToLowerInvariant(), orig) Then
                nm = orig
            End If
            o.BVarchar(nm)
        Next
        ' ROWs
        For Each r In rows
            o.B(&HD1)
            For i = 0 To n - 1
                Dim v = r(i)
                If v Is Nothing Then
                    If kinds(i) = K.Bin OrElse kinds(i) = K.Str Then o.I64(-1) Else o.B(0)
                    Continue For
                End If
                Select Case kinds(i)
                    Case K.I2 : o.B(2) : o.U16(Convert.ToInt16(v))
                    Case K.I4 : o.B(4) : o.I32(Convert.ToInt32(v))
                    Case K.I8 : o.B(8) : o.I64(Convert.ToInt64(v))
                    Case K.Bit : o.B(1) : o.B(If(Convert.ToInt64(If(TypeOf v Is Boolean, If(CBool(v), 1, 0), v)) <> 0, 1, 0))
                    Case K.Money
                        Dim m = CLng(Decimal.Round(CDec(v) * 10000D))
                        o.B(8) : o.I32(CInt(m >> 32)) : o.U32(CUInt(m And &HFFFFFFFFL))
                    Case K.Dec
                        Dim dv = Decimal.Round(CDec(v), scale(i))
                        Dim bi = System.Numerics.BigInteger.Abs(New System.Numerics.BigInteger(dv * CDec(Math.Pow(10, scale(i)))))
                        Dim mag = bi.ToByteArray()
                        Dim buf(15) As Byte
                        Array.Copy(mag, buf, Math.Min(16, mag.Length))
                        o.B(17) : o.B(If(dv < 0, 0, 1)) : o.Bytes(buf)
                    Case K.F8 : o.B(8) : o.Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
                    Case K.F4 : o.B(4) : o.Bytes(BitConverter.GetBytes(Convert.ToSingle(v)))
                    Case K.Dt
                        Dim dt As DateTime = If(TypeOf v Is DateTimeOffset, CType(v, DateTimeOffset).LocalDateTime, CDate(v))
                        ' Times before 1753-01-01, the lowest date SQL Server's datetime holds,
                        ' are silently raised to that date here.
                        If dt < New DateTime(1753, 1, 1) Then dt = New DateTime(1753, 1, 1)
                        Dim days = CInt(Math.Floor((dt.Date - Epoch1900).TotalDays))
                        Dim ticks = CUInt(Math.Round((dt - dt.Date).TotalMilliseconds * 0.3))
                        o.B(8) : o.I32(days) : o.U32(ticks)
                    Case K.Dat
                        Dim dt As DateTime = If(TypeOf v Is DateOnly, CType(v, DateOnly).ToDateTime(TimeOnly.MinValue), CDate(v))
                        Dim days = CInt((dt.Date - DateTime.MinValue).TotalDays)
                        o.B(3) : o.B(days) : o.B(days >> 8) : o.B(days >> 16)
                    Case K.Bin
                        Dim b = CType(v, Byte())
                        o.I64(b.Length)
                        If b.Length > 0 Then o.I32(b.Length) : o.Bytes(b)
                        o.I32(0)
                    Case K.Str
                        Dim b = Encoding.Unicode.GetBytes(CStr(v))
                        o.I64(b.Length)
                        If b.Length > 0 Then o.I32(b.Length) : o.Bytes(b)
                        o.I32(0)
                End Select
            Next
        Next
        Return rows.Count
    End Function
End Class
