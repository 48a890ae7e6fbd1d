' Stand-in for SQL Server for this project's tries and tests: rewrites one T-SQL statement into PostgreSQL.

Public Class TypeInfoPg
    Public Pg As String
    Public IsChar As Boolean
    Public IsUnicode As Boolean
    Public CharLen As Integer = -1
    Public IsDate As Boolean
End Class

Public Class Translated
    Public Sql As String
    Public Vars As New List(Of String)
    Public Names As New Dictionary(Of String, String)
    Public BitNames As New HashSet(Of String)   ' result columns computed as CAST(... AS bit)
End Class

Public Class TsqlTranslator
    ' values the batch runner puts in for @@ variables
    Public RowCount As Long
    Public TranCount As Integer
    ' column names as CREATE TABLE / ALTER TABLE ADD spell them (PostgreSQL folds them to lower case)
    Private ReadOnly spelled As New List(Of String)

    Private Shared ReadOnly PgReserved As New HashSet(Of String)(StringComparer.Ordinal) From {
        "all", "analyse", "analyze", "and", "any", "array", "as", "asc", "asymmetric", "both", "case", "cast", "check", "collate",
        "column", "constraint", "create", "current_catalog", "current_date", "current_role", "current_time", "current_timestamp",
        "current_user", "default", "deferrable", "desc", "distinct", "do", "else", "end", "except", "false", "fetch", "for",
        "foreign", "from", "grant", "group", "having", "in", "initially", "intersect", "into", "lateral", "leading", "limit",
        "localtime", "localtimestamp", "not", "null", "offset", "on", "only", "or", "order", "placing", "primary", "references",
        "returning", "select", "session_user", "some", "symmetric", "table", "then", "to", "trailing", "true", "union", "unique",
        "user", "using", "variadic", "when", "where", "window", "with", "authorization", "binary", "collation", "concurrently",
        "cross", "freeze", "full", "ilike", "inner", "is", "isnull", "join", "left", "like", "natural", "notnull", "outer",
        "overlaps", "right", "similar", "tablesample", "verbose"}

    Private Shared ReadOnly TableHints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOLOCK", "READUNCOMMITTED", "READCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "NOWAIT", "READPAST", "TABLOCK", "TABLOCKX",
        "XLOCK", "PAGLOCK", "SERIALIZABLE", "REPEATABLEREAD", "ONLINE", "PAD_INDEX", "STATISTICS_NORECOMPUTE", "IGNORE_DUP_KEY",
        "ALLOW_ROW_LOCKS", "ALLOW_PAGE_LOCKS", "FILLFACTOR", "DATA_COMPRESSION", "SORT_IN_TEMPDB", "DROP_EXISTING", "INDEX", "FORCESEEK"}

    Public Shared Function Op(s As String) As Tok
        Return New Tok(TokKind.Op, s)
    End Function
    Public Shared Function Raw(s As String) As Tok
        Return New Tok(TokKind.Raw, s)
    End Function
    Public Shared Function Id(s As String) As Tok
        Return New Tok(TokKind.Ident, s)
    End Function

    Public Shared Function FindClose(l As List(Of Tok), i As Integer) As Integer
        Dim d = 0
        For j = i To l.Count - 1
            If l(j).IsOp("(") Then d += 1
            If l(j).IsOp(")") Then
                d -= 1
                If d = 0 Then Return j
            End If
        Next
        Return l.Count - 1
    End Function

    Public Shared Function SplitArgs(l As List(Of Tok)) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok)) From {New List(Of Tok)}
        Dim d = 0
        For Each x In l
            If x.IsOp("(") Then d += 1
            If x.IsOp(")") Then d -= 1
            If d = 0 AndAlso x.IsOp(",") Then
                r.Add(New List(Of Tok))
            Else
                r(r.Count - 1).Add(x)
            End If
        Next
        Return r
    End Function

    ' Maps a T-SQL type (name token at i, optional (args)) to PostgreSQL; returns the index after it.
    Public Shared Function MapType(l As List(Of Tok), i As Integer, ByRef ti As TypeInfoPg) As Integer
        ti = New TypeInfoPg
        Dim name = l(i).Text.ToLowerInvariant()
        Dim nxt = i + 1
        If name = "dbo" AndAlso nxt + 1 < l.Count AndAlso l(nxt).IsOp(".") Then
            name = l(nxt + 1).Text.ToLowerInvariant() : nxt += 2
        End If
        Dim args As New List(Of Tok)
        If nxt < l.Count AndAlso l(nxt).IsOp("(") Then
            Dim c = FindClose(l, nxt)
            args = l.GetRange(nxt + 1, c - nxt - 1)
            nxt = c + 1
        End If
        Select Case name
            Case "bit" : ti.Pg = "mssql_bit"
            ' A tinyint column becomes signed smallint, so it accepts negatives and values above
            ' 255 that SQL Server refuses.
            Case "tinyint", "smallint" : ti.Pg = "smallint"
            Case "int", "integer" : ti.Pg = "integer"
            Case "bigint" : ti.Pg = "bigint"
            Case "money", "smallmoney" : ti.Pg = "mssql_money"
            Case "decimal", "numeric", "dec"
                ti.Pg = "numeric" & If(args.Count > 0, "(" & String.Join("", args.Select(Function(a) a.Text)) & ")", "(18,0)")
            Case "float" : ti.Pg = "double precision"
            Case "real" : ti.Pg = "real"
            Case "datetime", "smalldatetime", "datetime2" : ti.Pg = "timestamp" : ti.IsDate = True
            Case "datetimeoffset" : ti.Pg = "timestamptz" : ti.IsDate = True
            Case "date" : ti.Pg = "date" : ti.IsDate = True
            Case "time" : ti.Pg = "time"
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "xml", "sql_variant"
                ' Every character type becomes citext with no length, so a column keeps strings
                ' longer than its declared size. SQL Server refuses to store them instead. CharLen
                ' only shapes CAST/CONVERT results.
                ti.Pg = "citext" : ti.IsChar = True
                ti.IsUnicode = name.StartsWith("n") OrElse name = "sysname"
                Dim n As Integer
                If args.Count = 1 AndAlso Integer.TryParse(args(0).Text, n) Then
                    ti.CharLen = n
                ElseIf args.Count = 0 AndAlso (name.EndsWith("char")) Then
                    ti.CharLen = 30
                End If
            Case "binary", "varbinary", "image", "timestamp", "rowversion" : ti.Pg = "bytea"
            Case "uniqueidentifier" : ti.Pg = "uuid"
            Case Else
                ti.Pg = RenderName(name) & If(args.Count > 0, "(" & String.Join("", args.Select(Function(a) a.Text)) & ")", "")
        End Select
        Return nxt
    End Function

    Public Shared Function RenderName(s As String) As String
        Dim x = s.ToLowerInvariant()
        If System.Text.RegularExpressions.Regex.IsMatch(x, "^[\p{L}_][\p{L}\p{N}_$]*$") AndAlso Not PgReserved.Contains(x) Then Return x
        Return """" & x.Replace("""", """""") & """"
    End Function

    Public Shared Function Quote(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ' ---------------------------------------------------------------- main entry
    Public Function Translate(src As List(Of Tok)) As Translated
        Dim res As New Translated
        For i = 0 To src.Count - 1
            If src(i).IsName Then
                Dim k = src(i).Lower
                If Not res.Names.ContainsKey(k) OrElse (i > 0 AndAlso src(i - 1).Kw("AS")) Then res.Names(k) = src(i).Text
            ElseIf src(i).Kind = TokKind.Str AndAlso i > 0 AndAlso src(i - 1).Kw("AS") Then
                res.Names(src(i).Text.ToLowerInvariant()) = src(i).Text
            End If
        Next
        FindBitAliases(src, res.BitNames)
        Dim l = StripNoise(src)
        l = FixNames(l)
        Dim tabela As List(Of Tok) = Nothing
        If l.Count >= 2 AndAlso l(0).Kw("ALTER") AndAlso l(1).Kw("TABLE") Then
            If l.Count > 2 Then tabela = l.GetRange(2, 1)
            l = FixAlterTable(l)
            If l Is Nothing Then res.Sql = "" : Return res
        ElseIf l.Count >= 2 AndAlso l(0).Kw("CREATE") AndAlso l(1).Kw("TABLE") Then
            Dim opIdx = l.FindIndex(Function(x) x.IsOp("("))
            If opIdx > 2 Then tabela = l.GetRange(2, opIdx - 2)
            l = FixCreateTable(l)
        ElseIf l.Count >= 2 AndAlso l(0).Kw("DROP") AndAlso l(1).Kw("INDEX") Then
            l = FixDropIndex(l)
        ElseIf l.Count >= 3 AndAlso l(0).Kw("ALTER") AndAlso l(1).Kw("VIEW") Then
            l(0) = Raw("CREATE OR REPLACE")
        End If
        l = Functions(l)
        l = Selects(l)
        If l.Count > 1 AndAlso l(0).Kw("INSERT") AndAlso Not l(1).Kw("INTO") Then l.Insert(1, Id("INTO"))
        If l.Count > 1 AndAlso l(0).Kw("DELETE") AndAlso Not l(1).Kw("FROM") AndAlso Not (l.Count > 2 AndAlso l.Skip(2).Any(Function(x) x.Kw("FROM"))) Then l.Insert(1, Id("FROM"))
        If l.Count > 1 AndAlso l(0).Kw("UPDATE") Then l = FixUpdate(l)
        res.Sql = Render(l, res.Vars)
        ' The spelling is kept as the column's comment; results give it back for columns the statement does not spell.
        If tabela IsNot Nothing Then
            Dim t = Render(tabela, New List(Of String))
            For Each c In spelled.Where(Function(x) x <> x.ToLowerInvariant())
                res.Sql &= "; COMMENT ON COLUMN " & t & "." & RenderName(c) & " IS " & Quote(c)
            Next
        End If
        Return res
    End Function

    ' select items holding CAST(x AS bit)/CONVERT(bit, x): their aliases are reported as BIT
    Private Shared Sub FindBitAliases(src As List(Of Tok), bits As HashSet(Of String))
        For i = 0 To src.Count - 1
            If Not src(i).Kw("SELECT") Then Continue For
            Dim d = 0
            Dim item As New List(Of Tok)
            For j = i + 1 To src.Count
                Dim x = If(j < src.Count, src(j), Nothing)
                If x IsNot Nothing AndAlso x.IsOp("(") Then d += 1
                If x IsNot Nothing AndAlso x.IsOp(")") Then d -= 1
                If x Is Nothing OrElse d < 0 OrElse (d = 0 AndAlso (x.IsOp(",") OrElse x.Kw("FROM", "UNION", "WHERE", "INTO", "ORDER", "GROUP"))) Then
                    Dim isBit = False
                    For k = 1 To item.Count - 1
                        If item(k).Kw("bit") AndAlso (item(k - 1).Kw("AS") OrElse (k >= 2 AndAlso item(k - 1).IsOp("(") AndAlso item(k - 2).Kw("CONVERT"))) Then isBit = True
                    Next
                    If isBit AndAlso item.Count > 1 AndAlso item(item.Count - 1).IsName AndAlso Not item(item.Count - 2).IsOp(".") Then bits.Add(item(item.Count - 1).Lower)
                    If isBit AndAlso item.Count > 1 AndAlso item(item.Count - 1).Kind = TokKind.Str AndAlso item(item.Count - 2).Kw("AS") Then bits.Add(item(item.Count - 1).Text.ToLowerInvariant())
                    item.Clear()
                    If x Is Nothing OrElse d < 0 OrElse Not x.IsOp(",") Then Exit For
                Else
                    item.Add(x)
                End If
            Next
        Next
    End Sub

    ' ---------------------------------------------------------------- passes
    Private Function StripNoise(src As List(Of Tok)) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i = 0
        While i < src.Count
            Dim x = src(i)
            Dim nx = If(i + 1 < src.Count, src(i + 1), Nothing)
            Dim nx2 = If(i + 2 < src.Count, src(i + 2), Nothing)
            If x.Kw("WITH") AndAlso nx IsNot Nothing AndAlso nx.IsOp("(") AndAlso nx2 IsNot Nothing AndAlso nx2.Kind = TokKind.Ident AndAlso TableHints.Contains(nx2.Text) Then
                ' Table hints, OPTION clauses and COLLATE are dropped, so a hint has no effect and
                ' an explicit collation is ignored, unlike SQL Server, which applies them.
                i = FindClose(src, i + 1) + 1
            ElseIf x.IsOp("(") AndAlso nx IsNot Nothing AndAlso nx.Kw("NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK") Then
                i = FindClose(src, i) + 1
            ElseIf x.Kw("OPTION") AndAlso nx IsNot Nothing AndAlso nx.IsOp("(") Then
                i = FindClose(src, i + 1) + 1
            ElseIf x.Kw("COLLATE") AndAlso nx IsNot Nothing Then
                i += 2
            ElseIf x.Kw("ON", "TEXTIMAGE_ON") AndAlso nx IsNot Nothing AndAlso nx.IsName AndAlso nx.Text.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) AndAlso
                   Not (nx2 IsNot Nothing AndAlso nx2.Kw("KEY")) Then
                i += 2
            ElseIf x.Kw("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL") Then
                i += 1
            ElseIf x.Kw("NOT") AndAlso nx IsNot Nothing AndAlso nx.Kw("FOR") AndAlso nx2 IsNot Nothing AndAlso nx2.Kw("REPLICATION") Then
                i += 3
            Else
                l.Add(x) : i += 1
            End If
        End While
        Return l
    End Function

    Private Function FixNames(src As List(Of Tok)) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i = 0
        While i < src.Count
            Dim x = src(i)
            Dim at = Function(k As Integer) If(i + k < src.Count, src(i + k), Nothing)
            If x.IsName AndAlso at(1) IsNot Nothing AndAlso at(1).IsOp(".") AndAlso at(2) IsNot Nothing AndAlso at(2).IsOp(".") AndAlso at(3) IsNot Nothing AndAlso at(3).IsName Then
                ' db..object (master..sysprocesses)
                Dim nm = at(3).Lower
                If nm = "sysprocesses" OrElse nm = "sysdatabases" Then l.Add(Id("sys")) : l.Add(Op("."))
                l.Add(at(3)) : i += 4
            ElseIf x.IsName AndAlso at(1) IsNot Nothing AndAlso at(1).IsOp(".") AndAlso at(2) IsNot Nothing AndAlso at(2).IsName AndAlso
                   (at(2).Lower = "dbo" OrElse at(2).Lower = "sys") AndAlso at(3) IsNot Nothing AndAlso at(3).IsOp(".") Then
                i += 2 ' [db].[dbo].x / master.sys.x
            ElseIf x.IsName AndAlso x.Lower = "dbo" AndAlso at(1) IsNot Nothing AndAlso at(1).IsOp(".") AndAlso at(2) IsNot Nothing AndAlso at(2).IsName Then
                i += 2
            ElseIf x.IsName AndAlso x.Lower = "information_schema" AndAlso at(1) IsNot Nothing AndAlso at(1).IsOp(".") AndAlso at(2) IsNot Nothing AndAlso at(2).IsName Then
                ' INFORMATION_SCHEMA.x as SQL Server gives it (schema dbo): the view sys.information_schema_x
                l.Add(Id("sys")) : l.Add(Op(".")) : l.Add(Id("information_schema_" & at(2).Lower)) : i += 3
            ElseIf x.IsOp("::") Then
                i += 1
            ElseIf x.Kind = TokKind.Ident AndAlso (x.Lower = "sysprocesses" OrElse x.Lower = "sysdatabases") AndAlso Not (l.Count > 0 AndAlso l(l.Count - 1).IsOp(".")) Then
                l.Add(Id("sys")) : l.Add(Op(".")) : l.Add(x) : i += 1
            ElseIf x.Kind = TokKind.Str AndAlso l.Count > 0 AndAlso l(l.Count - 1).Kw("AS") Then
                l.Add(New Tok(TokKind.QIdent, x.Text)) : i += 1
            Else
                l.Add(x) : i += 1
            End If
        End While
        Return l
    End Function

    ' column definition: name type [IDENTITY(a,b)] rest...
    Private Sub AddColumnDef(def As List(Of Tok), o As List(Of Tok), alterAdd As Boolean)
        If def.Count = 0 Then Return
        If def(0).Kw("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX") Then
            For Each x In def
                If Not x.Kw("ASC", "DESC") Then o.Add(x)
            Next
            Return
        End If
        o.Add(def(0))
        spelled.Add(def(0).Text)
        If def.Count = 1 Then Return
        Dim ti As TypeInfoPg = Nothing
        Dim j = 1
        If def(1).Kw("AS") Then ' computed column: not supported, keep text
            o.AddRange(def.Skip(1)) : Return
        End If
        j = MapType(def, 1, ti)
        o.Add(Raw(ti.Pg))
        While j < def.Count
            If def(j).Kw("IDENTITY") Then
                ' The IDENTITY seed and increment are discarded, so numbering starts at 1 and
                ' steps by 1. Unlike SQL Server, BY DEFAULT also accepts explicit values without
                ' IDENTITY_INSERT being on.
                o.Add(Raw("GENERATED BY DEFAULT AS IDENTITY"))
                If j + 1 < def.Count AndAlso def(j + 1).IsOp("(") Then j = FindClose(def, j + 1)
            ElseIf Not def(j).Kw("ASC", "DESC") Then
                o.Add(def(j))
            End If
            j += 1
        End While
    End Sub

    Private Function FixCreateTable(l As List(Of Tok)) As List(Of Tok)
        Dim opIdx = l.FindIndex(Function(x) x.IsOp("("))
        If opIdx < 0 Then Return l
        Dim cl = FindClose(l, opIdx)
        Dim o = l.GetRange(0, opIdx + 1)
        Dim defs = SplitArgs(l.GetRange(opIdx + 1, cl - opIdx - 1))
        For k = 0 To defs.Count - 1
            If k > 0 Then o.Add(Op(","))
            AddColumnDef(defs(k), o, False)
        Next
        o.AddRange(l.Skip(cl))
        Return o
    End Function

    Private Function FixAlterTable(l As List(Of Tok)) As List(Of Tok)
        ' ALTER TABLE name action...
        Dim a = 3
        If a > l.Count Then Return l
        Dim head = l.GetRange(0, a)
        Dim rest = l.Skip(a).ToList()
        If rest.Count >= 2 AndAlso rest(0).Kw("WITH") AndAlso rest(1).Kw("CHECK", "NOCHECK") Then rest.RemoveRange(0, 2)
        If rest.Count = 0 Then Return l
        If rest(0).Kw("SET") OrElse rest(0).Kw("CHECK", "NOCHECK", "ENABLE", "DISABLE") Then Return Nothing ' LOCK_ESCALATION, CHECK CONSTRAINT, triggers: no-op
        Dim o As New List(Of Tok)(head)
        If rest(0).Kw("ADD") Then
            Dim defs = SplitArgs(rest.Skip(1).ToList())
            For k = 0 To defs.Count - 1
                If k > 0 Then o.Add(Op(","))
                o.Add(Id("ADD"))
                AddColumnDef(defs(k), o, True)
            Next
            Return o
        End If
        If rest(0).Kw("ALTER") AndAlso rest.Count > 3 AndAlso rest(1).Kw("COLUMN") Then
            Dim col = rest(2)
            Dim ti As TypeInfoPg = Nothing
            Dim j = MapType(rest, 3, ti)
            o.Add(Raw("ALTER COLUMN " & RenderName(col.Text) & " TYPE " & ti.Pg & " USING " & RenderName(col.Text) & "::" & ti.Pg))
            Dim tail = rest.Skip(j).ToList()
            If tail.Count >= 2 AndAlso tail(0).Kw("NOT") AndAlso tail(1).Kw("NULL") Then
                o.Add(Raw(", ALTER COLUMN " & RenderName(col.Text) & " SET NOT NULL"))
            ElseIf tail.Count >= 1 AndAlso tail(0).Kw("NULL") Then
                o.Add(Raw(", ALTER COLUMN " & RenderName(col.Text) & " DROP NOT NULL"))
            End If
            Return o
        End If
        If rest(0).Kw("DROP") AndAlso rest.Count > 1 AndAlso rest(1).Kw("COLUMN") Then
            Dim parts = SplitArgs(rest.Skip(2).ToList())
            For k = 0 To parts.Count - 1
                If k > 0 Then o.Add(Op(","))
                o.Add(Raw("DROP COLUMN")) : o.AddRange(parts(k))
            Next
            Return o
        End If
        Return l
    End Function

    Private Function FixDropIndex(l As List(Of Tok)) As List(Of Tok)
        ' DROP INDEX t.ix / DROP INDEX ix ON t
        Dim onIdx = l.FindIndex(Function(x) x.Kw("ON"))
        If onIdx > 0 Then Return l.Take(onIdx).ToList()
        If l.Count >= 5 AndAlso l(3).IsOp(".") Then Return New List(Of Tok) From {l(0), l(1), l(4)}
        Return l
    End Function

    Private Shared Function StyleFormat(style As Integer) As String
        Select Case style
            Case 120, 20 : Return "YYYY-MM-DD HH24:MI:SS"
            Case 121, 21, 25 : Return "YYYY-MM-DD HH24:MI:SS.MS"
            Case 126, 127 : Return "YYYY-MM-DD""T""HH24:MI:SS.MS"
            Case 23 : Return "YYYY-MM-DD"
            Case 104 : Return "DD.MM.YYYY"
            Case 4 : Return "DD.MM.YY"
            Case 112 : Return "YYYYMMDD"
            Case 12 : Return "YYMMDD"
            Case 102 : Return "YYYY.MM.DD"
            Case 2 : Return "YY.MM.DD"
            Case 103 : Return "DD/MM/YYYY"
            Case 3 : Return "DD/MM/YY"
            Case 101 : Return "MM/DD/YYYY"
            Case 1 : Return "MM/DD/YY"
            Case 105 : Return "DD-MM-YYYY"
            Case 110 : Return "MM-DD-YYYY"
            Case 111 : Return "YYYY/MM/DD"
            Case 108, 8, 24 : Return "HH24:MI:SS"
            Case 114, 14 : Return "HH24:MI:SS:MS"
            Case 106 : Return "DD Mon YYYY"
            Case 107 : Return "Mon DD, YYYY"
            Case 113, 13 : Return "DD Mon YYYY HH24:MI:SS:MS"
            Case 100, 0 : Return "Mon DD YYYY HH12:MIAM"
            Case 109, 9 : Return "Mon DD YYYY HH12:MI:SS:MSAM"
        End Select
        Return Nothing
    End Function

    Private Shared Function HexToString(hex As String, unicode As Boolean) As String
        Dim b(hex.Length \ 2 - 1) As Byte
        For k = 0 To b.Length - 1
            b(k) = Convert.ToByte(hex.Substring(k * 2, 2), 16)
        Next
        Return If(unicode, Encoding.Unicode.GetString(b), Program.Cp1250.GetString(b))
    End Function

    ' the value conversion of CAST/CONVERT
    Private Function ConvertTo(ti As TypeInfoPg, expr As List(Of Tok), style As List(Of Tok)) As List(Of Tok)
        Dim o As New List(Of Tok)
        If ti.IsChar AndAlso expr.Count = 1 AndAlso expr(0).Kind = TokKind.Hex Then
            o.Add(New Tok(TokKind.Str, HexToString(expr(0).Text, ti.IsUnicode)))
            Return o
        End If
        Dim st As Integer
        Dim fmt = If(style IsNot Nothing AndAlso style.Count = 1 AndAlso Integer.TryParse(style(0).Text, st), StyleFormat(st), Nothing)
        If ti.IsChar AndAlso fmt IsNot Nothing Then
            o.Add(Raw(If(ti.CharLen > 0, "CAST(left(", "CAST((")))
            o.Add(Raw("to_char((")) : o.AddRange(expr) : o.Add(Raw(")::timestamp, " & Quote(fmt) & ")"))
            o.Add(Raw(If(ti.CharLen > 0, ", " & ti.CharLen & ") AS citext)", ") AS citext)")))
            Return o
        End If
        If ti.IsDate AndAlso fmt IsNot Nothing AndAlso expr.Count = 1 AndAlso expr(0).Kind = TokKind.Str Then
            o.Add(Raw("CAST(to_timestamp(")) : o.AddRange(expr) : o.Add(Raw(", " & Quote(fmt) & ") AS " & ti.Pg & ")"))
            Return o
        End If
        o.Add(Raw("CAST((")) : o.AddRange(expr) : o.Add(Raw(") AS " & ti.Pg & ")"))
        Return o
    End Function

    Private Function Functions(src As List(Of Tok)) As List(Of Tok)
        Dim o As New List(Of Tok)
        Dim i = 0
        While i < src.Count
            Dim x = src(i)
            If x.Kind = TokKind.Ident AndAlso i + 1 < src.Count AndAlso src(i + 1).IsOp("(") AndAlso Not (o.Count > 0 AndAlso o(o.Count - 1).IsOp(".")) Then
                Dim cl = FindClose(src, i + 1)
                Dim inner = src.GetRange(i + 2, cl - i - 2)
                Dim args = SplitArgs(inner)
                If inner.Count = 0 Then args.Clear()
                Dim fa = Function(k As Integer) If(k < args.Count, Functions(args(k)), New List(Of Tok))
                Dim nm = x.Text.ToUpperInvariant()
                Dim handled = True
                Select Case nm
                    Case "ISNULL" : o.Add(Id("COALESCE")) : o.Add(Op("(")) : o.AddRange(Functions(inner)) : o.Add(Op(")"))
                    Case "CONVERT"
                        Dim ti As TypeInfoPg = Nothing
                        MapType(args(0), 0, ti)
                        o.AddRange(ConvertTo(ti, fa(1), If(args.Count > 2, args(2), Nothing)))
                    Case "CAST"
                        Dim asIdx = -1, d = 0
                        For k = 0 To inner.Count - 1
                            If inner(k).IsOp("(") Then d += 1
                            If inner(k).IsOp(")") Then d -= 1
                            If d = 0 AndAlso inner(k).Kw("AS") Then asIdx = k
                        Next
                        If asIdx < 0 Then
                            handled = False
                        Else
                            Dim ti As TypeInfoPg = Nothing
                            MapType(inner, asIdx + 1, ti)
                            o.AddRange(ConvertTo(ti, Functions(inner.GetRange(0, asIdx)), Nothing))
                        End If
                    Case "DATEADD", "DATEDIFF", "DATEPART", "DATENAME"
                        Dim part = If(args(0).Count = 1, args(0)(0).Text, "day")
                        ' DATENAME is rendered as the text of datepart's number, so
                        ' DATENAME(month, d) yields a digit string where SQL Server gives the
                        ' month's name.
                        If nm = "DATENAME" Then o.Add(Raw("CAST(datepart(")) Else o.Add(Raw(x.Lower & "("))
                        o.Add(Raw(Quote(part.ToLowerInvariant())))
                        For k = 1 To args.Count - 1
                            o.Add(Raw(", (")) : o.AddRange(fa(k))
                            o.Add(Raw(If(nm = "DATEADD" AndAlso k = 1, ")::integer", ")::timestamp")))
                        Next
                        o.Add(Raw(If(nm = "DATENAME", ") AS text)", ")")))
                    Case "LEN", "ISNUMERIC"
                        o.Add(Raw(x.Lower & "((")) : o.AddRange(fa(0)) : o.Add(Raw(")::text)"))
                    Case "IIF"
                        o.Add(Raw("CASE WHEN")) : o.AddRange(fa(0)) : o.Add(Raw("THEN")) : o.AddRange(fa(1)) : o.Add(Raw("ELSE")) : o.AddRange(fa(2)) : o.Add(Raw("END"))
                    ' octet_length counts bytes in the database encoding, so for nvarchar values
                    ' the result differs from SQL Server's two bytes per character.
                    Case "DATALENGTH" : o.Add(Raw("octet_length((")) : o.AddRange(fa(0)) : o.Add(Raw(")::text)"))
                    Case "NEWID" : o.Add(Raw("gen_random_uuid()"))
                    Case "SPACE" : o.Add(Raw("repeat(' ', ")) : o.AddRange(fa(0)) : o.Add(Raw(")"))
                    Case "REPLICATE" : o.Add(Raw("repeat((")) : o.AddRange(fa(0)) : o.Add(Raw(")::text, ")) : o.AddRange(fa(1)) : o.Add(Raw(")"))
                    Case "GETUTCDATE" : o.Add(Raw("(now() AT TIME ZONE 'utc')"))
                    Case "SYSDATETIME" : o.Add(Raw("getdate()"))
                    ' IDENT_CURRENT's table argument is ignored, and lastval() gives the session's
                    ' last sequence value. SQL Server's IDENT_CURRENT gives the named table's last
                    ' identity from any session.
                    Case "SCOPE_IDENTITY", "IDENT_CURRENT" : o.Add(Raw("lastval()"))
                    ' TRIGGER_NESTLEVEL is always 0 here, even inside a trigger, unlike SQL
                    ' Server.
                    Case "TRIGGER_NESTLEVEL" : o.Add(Raw("0"))
                    Case "SUSER_SNAME", "SUSER_NAME", "USER_NAME" : o.Add(Raw("current_user"))
                    ' HOST_NAME always gives an empty string here, unlike SQL Server, which
                    ' returns the client's workstation name.
                    Case "HOST_NAME" : o.Add(Raw("''"))
                    Case "APP_NAME" : o.Add(Raw("current_setting('application_name')"))
                    Case "COUNT_BIG" : o.Add(Id("count")) : o.Add(Op("(")) : o.AddRange(Functions(inner)) : o.Add(Op(")"))
                    ' STR's length and decimal arguments are ignored and nothing is right-aligned,
                    ' unlike SQL Server, which pads to 10 characters by default.
                    Case "STR" : o.Add(Raw("CAST((")) : o.AddRange(fa(0)) : o.Add(Raw(") AS citext)"))
                    Case "OBJECT_NAME" : o.Add(Raw("(SELECT name FROM sysobjects WHERE id = (")) : o.AddRange(fa(0)) : o.Add(Raw(") LIMIT 1)"))
                    Case "FN_LISTEXTENDEDPROPERTY"
                        o.Add(Raw("fn_listextendedproperty("))
                        For k = 0 To args.Count - 1
                            If k > 0 Then o.Add(Op(","))
                            If args(k).Count = 1 AndAlso args(k)(0).Kw("DEFAULT", "NULL") Then o.Add(Raw("NULL::text")) Else o.Add(Raw("CAST((")) : o.AddRange(fa(k)) : o.Add(Raw(") AS text)"))
                        Next
                        o.Add(Op(")"))
                    Case Else : handled = False
                End Select
                If handled Then
                    i = cl + 1
                    Continue While
                End If
            End If
            If x.Kw("CURRENT_TIMESTAMP") Then
                o.Add(Raw("getdate()"))
            ElseIf x.Kw("SYSTEM_USER") Then
                o.Add(Raw("current_user"))
            Else
                o.Add(x)
            End If
            i += 1
        End While
        Return o
    End Function

    ' TOP n -> LIMIT n, FOR XML PATH('') -> string_agg
    Private Function Selects(l As List(Of Tok)) As List(Of Tok)
        For i = l.Count - 1 To 0 Step -1
            If Not l(i).Kw("SELECT") Then Continue For
            Dim e = l.Count, d = 0
            For j = i + 1 To l.Count - 1
                If l(j).IsOp("(") Then d += 1
                If l(j).IsOp(")") Then
                    If d = 0 Then e = j : Exit For
                    d -= 1
                End If
                If d = 0 AndAlso (l(j).Kw("UNION", "EXCEPT", "INTERSECT") OrElse l(j).IsOp(";")) Then e = j : Exit For
            Next
            ' FOR XML PATH('')
            Dim forIdx = -1, fromIdx = -1, orderIdx = -1
            d = 0
            For j = i + 1 To e - 1
                If l(j).IsOp("(") Then d += 1
                If l(j).IsOp(")") Then d -= 1
                If d = 0 Then
                    If l(j).Kw("FOR") AndAlso j + 1 < e AndAlso l(j + 1).Kw("XML") Then forIdx = j : Exit For
                    If l(j).Kw("FROM") AndAlso fromIdx < 0 Then fromIdx = j
                    If l(j).Kw("ORDER") AndAlso j + 1 < e AndAlso l(j + 1).Kw("BY") Then orderIdx = j
                End If
            Next
            If forIdx > 0 Then
                Dim orderToks = If(orderIdx > 0, l.GetRange(orderIdx, forIdx - orderIdx), New List(Of Tok))
                Dim listEnd = If(fromIdx > 0, fromIdx, If(orderIdx > 0, orderIdx, forIdx))
                Dim selList = l.GetRange(i + 1, listEnd - i - 1)
                Dim middle = If(fromIdx > 0, l.GetRange(fromIdx, If(orderIdx > 0, orderIdx, forIdx) - fromIdx), New List(Of Tok))
                Dim n As New List(Of Tok) From {l(i), Raw("string_agg(CAST((")}
                n.AddRange(selList) : n.Add(Raw(") AS text), ''")) : n.AddRange(orderToks) : n.Add(Raw(")"))
                n.AddRange(middle)
                l.RemoveRange(i, e - i)
                l.InsertRange(i, n)
                e = i + n.Count
            End If
            ' TOP
            Dim tp = i + 1
            If tp < e AndAlso l(tp).Kw("DISTINCT", "ALL") Then tp += 1
            If tp < e AndAlso l(tp).Kw("TOP") Then
                Dim lim As New List(Of Tok)
                Dim k = tp + 1
                If k < e AndAlso l(k).IsOp("(") Then
                    Dim c = FindClose(l, k)
                    lim = l.GetRange(k + 1, c - k - 1) : k = c + 1
                ElseIf k < e Then
                    lim.Add(l(k)) : k += 1
                End If
                Dim percent = False
                ' With PERCENT no LIMIT is inserted at all, so every row comes back. WITH TIES is
                ' dropped. SQL Server honours both.
                If k < e AndAlso l(k).Kw("PERCENT") Then percent = True : k += 1
                If k + 1 < e AndAlso l(k).Kw("WITH") AndAlso l(k + 1).Kw("TIES") Then k += 2
                l.RemoveRange(tp, k - tp)
                e -= (k - tp)
                If Not percent Then
                    Dim wrap = (i > 0 AndAlso l(i - 1).Kw("UNION", "ALL", "EXCEPT", "INTERSECT")) OrElse (e < l.Count AndAlso l(e).Kw("UNION", "EXCEPT", "INTERSECT"))
                    Dim ins As New List(Of Tok) From {Raw("LIMIT (")}
                    ins.AddRange(lim) : ins.Add(Raw(")"))
                    If wrap Then ins.Add(Raw(")"))
                    l.InsertRange(e, ins)
                    If wrap Then l.Insert(i, Raw("("))
                End If
            End If
        Next
        Return l
    End Function

    Private Shared Function IndexAtDepth0(l As List(Of Tok), start As Integer, ParamArray kws As String()) As Integer
        Dim d = 0
        For j = start To l.Count - 1
            If l(j).IsOp("(") Then d += 1
            If l(j).IsOp(")") Then d -= 1
            If d = 0 AndAlso l(j).Kw(kws) Then Return j
        Next
        Return -1
    End Function

    ' UPDATE alias SET a.x=... FROM t alias JOIN y ON c WHERE w  ->  UPDATE t alias SET x=... FROM y WHERE c AND (w)
    Private Function FixUpdate(l As List(Of Tok)) As List(Of Tok)
        Dim iSet = IndexAtDepth0(l, 1, "SET")
        If iSet < 0 Then Return l
        Dim iFrom = IndexAtDepth0(l, iSet, "FROM")
        Dim iWhere = IndexAtDepth0(l, If(iFrom > 0, iFrom, iSet), "WHERE")
        Dim setEnd = If(iFrom > 0, iFrom, If(iWhere > 0, iWhere, l.Count))
        Dim setList = SplitArgs(l.GetRange(iSet + 1, setEnd - iSet - 1))
        Dim newSet As New List(Of Tok)
        For k = 0 To setList.Count - 1
            Dim a = setList(k)
            If k > 0 Then newSet.Add(Op(","))
            If a.Count > 3 AndAlso a(0).IsName AndAlso a(1).IsOp(".") AndAlso a(2).IsName Then a = a.Skip(2).ToList()
            newSet.AddRange(a)
        Next
        Dim target = l.GetRange(1, iSet - 1)
        Dim whereToks = If(iWhere > 0, l.GetRange(iWhere + 1, l.Count - iWhere - 1), New List(Of Tok))
        Dim fromToks = If(iFrom > 0, l.GetRange(iFrom + 1, If(iWhere > 0, iWhere, l.Count) - iFrom - 1), New List(Of Tok))
        Dim extraCond As New List(Of Tok)
        If fromToks.Count > 0 AndAlso target.Count = 1 AndAlso fromToks(0).IsName Then
            Dim tAlias = target(0).Lower
            Dim k = 1
            If k < fromToks.Count AndAlso fromToks(k).Kw("AS") Then k += 1
            Dim fAlias = If(k < fromToks.Count AndAlso fromToks(k).IsName AndAlso Not fromToks(k).Kw("INNER", "JOIN", "LEFT", "CROSS", "WHERE"), fromToks(k).Lower, Nothing)
            If fAlias = tAlias OrElse (fAlias Is Nothing AndAlso fromToks(0).Lower = tAlias) Then
                target = fromToks.GetRange(0, If(fAlias Is Nothing, 1, k + 1))
                Dim rest = fromToks.Skip(target.Count).ToList()
                fromToks = New List(Of Tok)
                If rest.Count > 0 AndAlso rest(0).IsOp(",") Then
                    fromToks = rest.Skip(1).ToList()
                ElseIf rest.Count > 0 AndAlso rest(0).Kw("INNER", "JOIN") Then
                    Dim j = If(rest(0).Kw("INNER"), 2, 1)
                    Dim onIdx = IndexAtDepth0(rest, j, "ON")
                    If onIdx > 0 Then
                        Dim nextJoin = IndexAtDepth0(rest, onIdx, "INNER", "LEFT", "RIGHT", "JOIN", "CROSS", "FULL")
                        If nextJoin < 0 Then nextJoin = rest.Count
                        fromToks = rest.GetRange(j, onIdx - j)
                        extraCond = rest.GetRange(onIdx + 1, nextJoin - onIdx - 1)
                        fromToks.AddRange(rest.Skip(nextJoin))
                    End If
                Else
                    fromToks = rest
                End If
            End If
        End If
        Dim o As New List(Of Tok) From {l(0)}
        o.AddRange(target) : o.Add(Id("SET")) : o.AddRange(newSet)
        If fromToks.Count > 0 Then o.Add(Id("FROM")) : o.AddRange(fromToks)
        If extraCond.Count > 0 OrElse whereToks.Count > 0 Then
            o.Add(Id("WHERE"))
            If extraCond.Count > 0 Then o.Add(Op("(")) : o.AddRange(extraCond) : o.Add(Op(")"))
            If extraCond.Count > 0 AndAlso whereToks.Count > 0 Then o.Add(Id("AND"))
            If whereToks.Count > 0 Then o.Add(Op("(")) : o.AddRange(whereToks) : o.Add(Op(")"))
        End If
        Return o
    End Function

    Private Function Render(l As List(Of Tok), vars As List(Of String)) As String
        Dim sb As New StringBuilder
        For Each x In l
            Dim s As String
            Select Case x.Kind
                Case TokKind.Ident : s = x.Text.ToLowerInvariant()
                Case TokKind.QIdent : s = RenderName(x.Text)
                Case TokKind.Str : s = Quote(x.Text)
                Case TokKind.Hex : s = If(x.Text.Length = 0, "''::bytea", "'\x" & x.Text & "'::bytea")
                Case TokKind.Var
                    Select Case x.Text.ToUpperInvariant()
                        Case "@@SPID" : s = "pg_backend_pid()"
                        Case "@@ROWCOUNT" : s = RowCount.ToString()
                        Case "@@IDENTITY" : s = "lastval()"
                        Case "@@TRANCOUNT" : s = TranCount.ToString()
                        ' @@ERROR and @@NESTLEVEL are always 0 and @@FETCH_STATUS is always -1 in
                        ' this stub. SQL Server reports the last error number, the procedure
                        ' nesting level and the last fetch's outcome.
                        Case "@@ERROR", "@@NESTLEVEL" : s = "0"
                        Case "@@FETCH_STATUS" : s = "-1"
                        Case "@@VERSION" : s = "'Microsoft SQL Server stand-in on ' || version()"
                        Case "@@SERVERNAME" : s = "'localhost'"
                        Case "@@LANGUAGE" : s = "'us_english'"
                        Case Else
                            Dim k = vars.FindIndex(Function(v) String.Equals(v, x.Text, StringComparison.OrdinalIgnoreCase))
                            If k < 0 Then vars.Add(x.Text) : k = vars.Count - 1
                            s = "$" & (k + 1)
                    End Select
                Case Else : s = x.Text
            End Select
            If sb.Length > 0 Then sb.Append(" "c)
            sb.Append(s)
        Next
        Return sb.ToString()
    End Function
End Class
