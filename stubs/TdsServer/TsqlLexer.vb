' Stand-in for SQL Server for this project's tries and tests: T-SQL tokenizer and statement splitter.

Public Enum TokKind
    Ident   ' bare identifier or keyword
    QIdent  ' [x] or "x"
    Str     ' 'x' or N'x' (Text holds the value)
    Num
    Hex     ' 0x... (Text holds the hex digits)
    Var     ' @x / @@x
    Op
    Raw     ' already PostgreSQL text
End Enum

Public Class Tok
    Public Kind As TokKind
    Public Text As String
    Public Sub New(k As TokKind, t As String)
        Kind = k : Text = t
    End Sub
    Public Function Kw(ParamArray ks As String()) As Boolean
        If Kind <> TokKind.Ident Then Return False
        For Each k In ks
            If String.Equals(Text, k, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
    Public Function IsOp(s As String) As Boolean
        Return Kind = TokKind.Op AndAlso Text = s
    End Function
    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TokKind.Ident OrElse Kind = TokKind.QIdent
        End Get
    End Property
    Public ReadOnly Property Lower As String
        Get
            Return Text.ToLowerInvariant()
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

Public Class TsqlLexer
    Public Shared Function Lex(s As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim i = 0, n = s.Length
        While i < n
            Dim c = s(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                While i < n AndAlso s(i) <> vbLf(0) : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                Dim depth = 0
                Do
                    If i + 1 < n AndAlso s(i) = "/"c AndAlso s(i + 1) = "*"c Then
                        depth += 1 : i += 2
                    ElseIf i + 1 < n AndAlso s(i) = "*"c AndAlso s(i + 1) = "/"c Then
                        depth -= 1 : i += 2
                    Else
                        i += 1
                    End If
                Loop While depth > 0 AndAlso i < n
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                i += 1
                Dim sb As New StringBuilder
                ' A literal with no closing quote takes the rest of the batch as its value, unlike
                ' SQL Server, which refuses an unclosed quotation mark.
                While i < n
                    If s(i) = "'"c Then
                        If i + 1 < n AndAlso s(i + 1) = "'"c Then
                            sb.Append("'"c) : i += 2
                        Else
                            i += 1 : Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                r.Add(New Tok(TokKind.Str, sb.ToString()))
            ElseIf c = "["c OrElse c = """"c Then
                Dim close = If(c = "["c, "]"c, """"c)
                i += 1
                Dim sb As New StringBuilder
                While i < n
                    If s(i) = close Then
                        If i + 1 < n AndAlso s(i + 1) = close Then
                            sb.Append(close) : i += 2
                        Else
                            i += 1 : Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                r.Add(New Tok(TokKind.QIdent, sb.ToString()))
            ElseIf c = "0"c AndAlso i + 1 < n AndAlso (s(i + 1) = "x"c OrElse s(i + 1) = "X"c) Then
                Dim st = i + 2
                i = st
                While i < n AndAlso Uri.IsHexDigit(s(i)) : i += 1 : End While
                r.Add(New Tok(TokKind.Hex, s.Substring(st, i - st)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) OrElse
                   (c = "$"c AndAlso i + 1 < n AndAlso (Char.IsDigit(s(i + 1)) OrElse s(i + 1) = "."c OrElse s(i + 1) = "-"c)) Then
                Dim sb As New StringBuilder
                ' A $ money literal keeps only its digits and sign, so $12 becomes the plain
                ' number 12, unlike SQL Server, where the prefix makes the constant money-typed.
                If c = "$"c Then
                    i += 1
                    If s(i) = "-"c Then sb.Append("-"c) : i += 1
                End If
                While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c) : sb.Append(s(i)) : i += 1 : End While
                If i + 1 < n AndAlso (s(i) = "e"c OrElse s(i) = "E"c) AndAlso (Char.IsDigit(s(i + 1)) OrElse ((s(i + 1) = "-"c OrElse s(i + 1) = "+"c) AndAlso i + 2 < n AndAlso Char.IsDigit(s(i + 2)))) Then
                    sb.Append(s(i)) : sb.Append(s(i + 1)) : i += 2
                    While i < n AndAlso Char.IsDigit(s(i)) : sb.Append(s(i)) : i += 1 : End While
                End If
                r.Add(New Tok(TokKind.Num, sb.ToString()))
            ElseIf c = "@"c Then
                Dim st = i
                i += 1
                If i < n AndAlso s(i) = "@"c Then i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "#"c OrElse s(i) = "$"c OrElse s(i) = "@"c) : i += 1 : End While
                r.Add(New Tok(TokKind.Var, s.Substring(st, i - st)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim st = i
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "#"c OrElse s(i) = "$"c OrElse s(i) = "@"c) : i += 1 : End While
                r.Add(New Tok(TokKind.Ident, s.Substring(st, i - st)))
            Else
                Dim two = If(i + 1 < n, s.Substring(i, 2), "")
                If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" OrElse two = "::" OrElse two = "!<" OrElse two = "!>" OrElse
                   two = "+=" OrElse two = "-=" Then
                    r.Add(New Tok(TokKind.Op, two)) : i += 2
                Else
                    r.Add(New Tok(TokKind.Op, c.ToString())) : i += 1
                End If
            End If
        End While
        Return r
    End Function
End Class

Public Enum StmtKind
    Simple
    IfElse
    Block
    WhileLoop
End Enum

Public Class Stmt
    Public Kind As StmtKind
    Public Toks As New List(Of Tok)   ' the statement, or the condition of IF/WHILE
    Public Body As Stmt
    Public ElseBody As Stmt
    Public Children As New List(Of Stmt)
End Class

' Splits a batch into statements and IF/ELSE, BEGIN/END and WHILE blocks.
Public Class TsqlParser
    Private ReadOnly t As List(Of Tok)
    Private p As Integer

    Private Shared ReadOnly Starters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "DECLARE", "SET", "IF", "ELSE", "BEGIN", "END",
        "EXEC", "EXECUTE", "WHILE", "RETURN", "PRINT", "TRUNCATE", "COMMIT", "ROLLBACK", "SAVE", "RAISERROR", "THROW", "USE",
        "GRANT", "DENY", "REVOKE", "MERGE", "BREAK", "CONTINUE", "OPEN", "CLOSE", "FETCH", "DEALLOCATE", "WAITFOR"}

    Public Sub New(toks As List(Of Tok))
        t = toks
    End Sub

    Public Shared Function Parse(toks As List(Of Tok)) As List(Of Stmt)
        Dim ps As New TsqlParser(toks)
        Dim r As New List(Of Stmt)
        While True
            ps.SkipSemis()
            If ps.p >= toks.Count Then Exit While
            If toks(ps.p).Kw("END", "ELSE") Then
                ps.p += 1 ' stray END/ELSE: SQL Server would refuse; skip it
                Continue While
            End If
            r.Add(ps.ParseOne())
        End While
        Return r
    End Function

    Private Sub SkipSemis()
        While p < t.Count AndAlso t(p).IsOp(";") : p += 1 : End While
    End Sub

    Private Function Peek(k As Integer) As Tok
        Return If(p + k < t.Count, t(p + k), Nothing)
    End Function

    Private Function ParseOne() As Stmt
        SkipSemis()
        If p >= t.Count Then Return New Stmt With {.Kind = StmtKind.Block}
        Dim a = t(p)
        If a.Kw("IF") OrElse a.Kw("WHILE") Then
            Dim s As New Stmt With {.Kind = If(a.Kw("IF"), StmtKind.IfElse, StmtKind.WhileLoop)}
            p += 1
            s.Toks = ReadUntilStatement(True)
            s.Body = ParseOne()
            Dim q = p
            While q < t.Count AndAlso t(q).IsOp(";") : q += 1 : End While
            If s.Kind = StmtKind.IfElse AndAlso q < t.Count AndAlso t(q).Kw("ELSE") Then
                p = q + 1
                s.ElseBody = ParseOne()
            End If
            Return s
        End If
        If a.Kw("BEGIN") AndAlso Not (Peek(1) IsNot Nothing AndAlso Peek(1).Kw("TRAN", "TRANSACTION", "DISTRIBUTED")) Then
            Dim s As New Stmt With {.Kind = StmtKind.Block}
            p += 1
            While True
                SkipSemis()
                ' A BEGIN block that reaches the end of the tokens without END is accepted as
                ' closed here, unlike SQL Server, which refuses the batch.
                If p >= t.Count Then Exit While
                If t(p).Kw("END") Then p += 1 : Exit While
                ' An ELSE inside a BEGIN block that no IF claimed is silently skipped, unlike SQL
                ' Server, which reports a syntax error.
                If t(p).Kw("ELSE") Then p += 1 : Continue While
                s.Children.Add(ParseOne())
            End While
            Return s
        End If
        Dim st As New Stmt With {.Kind = StmtKind.Simple}
        If a.Kw("CREATE", "ALTER") Then
            Dim q = p + 1
            If q + 1 < t.Count AndAlso t(q).Kw("OR") Then q += 2
            If q < t.Count AndAlso t(q).Kw("TRIGGER", "PROCEDURE", "PROC", "FUNCTION", "VIEW") Then
                st.Toks = t.GetRange(p, t.Count - p)
                p = t.Count
                Return st
            End If
        End If
        st.Toks = ReadUntilStatement(False)
        Return st
    End Function

    ' Reads tokens up to the start of the next statement (depth 0).
    Private Function ReadUntilStatement(isCondition As Boolean) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim depth = 0, caseDepth = 0
        Dim head = If(isCondition, "", t(p).Text.ToUpperInvariant())
        Dim seenSet = False, seenValues = False, actionSeen = False
        While p < t.Count
            Dim x = t(p)
            If isCondition AndAlso depth = 0 AndAlso r.Count > 0 AndAlso x.IsOp("(") AndAlso p + 1 < t.Count AndAlso t(p + 1).Kw("SELECT") Then
                Dim prev = r(r.Count - 1)
                ' IF cond (SELECT ...): a parenthesized statement after a complete condition
                If prev.IsOp(")") OrElse prev.Kind = TokKind.Num OrElse prev.Kind = TokKind.Str OrElse prev.Kind = TokKind.Var OrElse
                   (prev.IsName AndAlso Not prev.Kw("EXISTS", "IN", "NOT", "AND", "OR", "ALL", "ANY", "SOME")) Then Exit While
            End If
            If x.IsOp("(") Then
                depth += 1
            ElseIf x.IsOp(")") Then
                depth -= 1
            ElseIf depth = 0 Then
                If x.IsOp(";") Then Exit While
                If x.Kw("CASE") Then
                    caseDepth += 1
                ElseIf x.Kw("END") AndAlso caseDepth > 0 Then
                    caseDepth -= 1
                ElseIf r.Count > 0 AndAlso caseDepth = 0 AndAlso x.Kind = TokKind.Ident AndAlso Starters.Contains(x.Text) Then
                    Dim prev = r(r.Count - 1)
                    Dim cont = False
                    Dim u = x.Text.ToUpperInvariant()
                    If isCondition Then
                        cont = False
                    ElseIf u = "SELECT" Then
                        cont = prev.Kw("UNION", "ALL", "EXCEPT", "INTERSECT", "FOR", "AS") OrElse (head = "INSERT" AndAlso Not seenValues)
                    ElseIf u = "SET" Then
                        cont = (head = "UPDATE" AndAlso Not seenSet) OrElse (head = "ALTER" AndAlso Not actionSeen) OrElse prev.Kw("DELETE", "UPDATE")
                    ElseIf u = "DELETE" OrElse u = "UPDATE" Then
                        cont = prev.Kw("ON")
                    ElseIf u = "DROP" OrElse u = "ALTER" Then
                        cont = head = "ALTER" AndAlso Not actionSeen
                    ElseIf u = "FETCH" Then
                        cont = head = "SELECT"
                    End If
                    If Not cont Then Exit While
                    If u = "SET" AndAlso head = "UPDATE" Then seenSet = True
                    If u = "SELECT" AndAlso head = "INSERT" Then seenValues = True
                    If head = "ALTER" AndAlso (u = "SET" OrElse u = "DROP" OrElse u = "ALTER") AndAlso r.Count >= 3 Then actionSeen = True
                ElseIf x.Kw("VALUES") Then
                    seenValues = True
                ElseIf head = "ALTER" AndAlso r.Count >= 3 AndAlso x.Kw("ADD", "WITH", "NOCHECK", "CHECK", "ENABLE", "DISABLE") Then
                    actionSeen = True
                End If
            End If
            r.Add(x)
            p += 1
        End While
        Return r
    End Function
End Class
