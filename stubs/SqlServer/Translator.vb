' Stand-in for SQL Server: T-SQL to PostgreSQL translator — tokenizer, statement splitter and rewriter.
Imports System.Text

Public Enum TK
    Word
    QWord
    Var
    Str
    Num
    Op
End Enum

Public Class Tok
    Public K As TK, T As String, U As String
    Public Sub New(k As TK, t As String)
        Me.K = k : Me.T = t : U = t.ToUpperInvariant()
    End Sub
    Public Function IsW(ParamArray ws() As String) As Boolean
        Return K = TK.Word AndAlso ws.Contains(U)
    End Function
    Public Function IsOp(s As String) As Boolean
        Return K = TK.Op AndAlso T = s
    End Function
End Class

' A statement of a batch. Kind: sql, if, block, noop, identity (SET IDENTITY_INSERT; Arg = table, On),
' begin, commit, rollback (BEGIN TRAN ...), declare (Arg = variable, Toks = its value or Nothing),
' applock (EXEC @Arg = sp_getapplock; Toks = the resource).
Public Class Stmt
    Public Kind As String, Toks As List(Of Tok), Body As List(Of Stmt), Alt As List(Of Stmt), Arg As String, [On] As Boolean
End Class

' Per-statement translation state: parameter order ($n) and the spelling of names for result columns.
Public Class XCtx
    Public Params As New List(Of String)
    Public Names As New Dictionary(Of String, String)
    Public RowCount As Long
End Class

Public Class Translator
    Private Shared ReadOnly Starts As New HashSet(Of String)({"SELECT", "INSERT", "UPDATE", "DELETE", "WITH", "IF", "BEGIN", "END", "ELSE",
        "DECLARE", "SET", "CREATE", "ALTER", "DROP", "TRUNCATE", "EXEC", "EXECUTE", "PRINT", "COMMIT", "ROLLBACK", "RETURN", "MERGE", "WHILE", "USE"})
    ' PostgreSQL reserved words that T-SQL code may use as plain names: quoted when met.
    Private Shared ReadOnly PgReserved As New HashSet(Of String)({"LIMIT", "ANALYSE", "ANALYZE", "ARRAY", "ASYMMETRIC", "BOTH", "DO", "INITIALLY",
        "LATERAL", "LEADING", "PLACING", "RETURNING", "SYMMETRIC", "TRAILING", "VARIADIC", "WINDOW", "DEFERRABLE", "VERBOSE"})
    Private Shared ReadOnly NotNames As New HashSet(Of String)({"SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "NULL", "CASE", "WHEN", "THEN", "ELSE",
        "END", "AS", "ON", "JOIN", "LEFT", "INNER", "OUTER", "BY", "ORDER", "GROUP", "IS", "IN", "DESC", "ASC", "DISTINCT", "TOP", "HAVING", "UNION", "ALL"})
    Private Shared ReadOnly DateStyles As New Dictionary(Of Integer, String) From {
        {1, "MM/DD/YY"}, {3, "DD/MM/YY"}, {6, "DD Mon YY"}, {23, "YYYY-MM-DD"}, {100, "Mon DD YYYY HH12:MIAM"}, {101, "MM/DD/YYYY"}, {102, "YYYY.MM.DD"},
        {103, "DD/MM/YYYY"}, {104, "DD.MM.YYYY"}, {105, "DD-MM-YYYY"}, {106, "DD Mon YYYY"}, {107, "Mon DD, YYYY"}, {108, "HH24:MI:SS"},
        {110, "MM-DD-YYYY"}, {111, "YYYY/MM/DD"}, {112, "YYYYMMDD"}, {113, "DD Mon YYYY HH24:MI:SS:MS"}, {120, "YYYY-MM-DD HH24:MI:SS"},
        {121, "YYYY-MM-DD HH24:MI:SS.MS"}, {126, "YYYY-MM-DD""T""HH24:MI:SS.MS"}}

    ' ---------- tokenizer ----------
    Public Shared Function Lex(s As String) As List(Of Tok)
        Dim r As New List(Of Tok), i = 0, n = s.Length
        While i < n
            Dim c = s(i), j = i
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                While i < n AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                i = s.IndexOf("*/", i + 2) : i = If(i < 0, n, i + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder() : i += 1
                While i < n
                    If s(i) = "'"c Then
                        If i + 1 < n AndAlso s(i + 1) = "'"c Then sb.Append("'"c) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(s(i)) : i += 1
                End While
                i += 1 : r.Add(New Tok(TK.Str, sb.ToString()))
            ElseIf c = "["c OrElse c = """"c Then
                Dim close = If(c = "["c, "]"c, """"c), sb As New StringBuilder() : i += 1
                While i < n AndAlso Not (s(i) = close AndAlso Not (i + 1 < n AndAlso s(i + 1) = close))
                    If s(i) = close Then i += 1
                    sb.Append(s(i)) : i += 1
                End While
                i += 1 : r.Add(New Tok(TK.QWord, sb.ToString()))
            ElseIf c = "@"c OrElse Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse "_@#$".Contains(s(i))) : i += 1 : End While
                r.Add(New Tok(If(c = "@"c, TK.Var, TK.Word), s.Substring(j, i - j)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c) : i += 1 : End While
                If i < n AndAlso (s(i) = "e"c OrElse s(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(s(i + 1)) OrElse "+-".Contains(s(i + 1))) Then
                    i += 2
                    While i < n AndAlso Char.IsDigit(s(i)) : i += 1 : End While
                End If
                r.Add(New Tok(TK.Num, s.Substring(j, i - j)))
            Else
                Dim two = If(i + 1 < n, s.Substring(i, 2), "")
                Dim len = If({"<>", "!=", ">=", "<=", "!<", "!>", "::", "||"}.Contains(two), 2, 1)
                r.Add(New Tok(TK.Op, s.Substring(i, len))) : i += len
            End If
        End While
        Return r
    End Function

    ' ---------- statement splitter ----------
    Public Shared Function Parse(sql As String) As List(Of Stmt)
        Dim p As New Parser With {.Toks = Lex(sql)}
        Return p.Block(False)
    End Function

    Private Class Parser
        Public Toks As List(Of Tok), I As Integer

        Private Function Cur(Optional ahead As Integer = 0) As Tok
            Return If(I + ahead < Toks.Count, Toks(I + ahead), New Tok(TK.Op, ";;"))
        End Function

        Public Function Block(untilEnd As Boolean) As List(Of Stmt)
            Dim r As New List(Of Stmt)
            Do
                While Cur().IsOp(";") : I += 1 : End While
                If I >= Toks.Count Then Exit Do
                If untilEnd AndAlso Cur().IsW("END") Then I += 1 : Exit Do
                r.Add(One())
            Loop
            Return r
        End Function

        Private Function One() As Stmt
            Dim t0 = Cur()
            If t0.IsW("IF") Then
                I += 1
                Dim s As New Stmt With {.Kind = "if", .Toks = Until()}
                s.Body = New List(Of Stmt) From {One()}
                Dim k = I
                While Cur().IsOp(";") : I += 1 : End While
                If Cur().IsW("ELSE") Then I += 1 : s.Alt = New List(Of Stmt) From {One()} Else I = k
                Return s
            ElseIf t0.IsW("BEGIN") AndAlso Not Cur(1).IsW("TRAN", "TRANSACTION") Then
                I += 1
                Return New Stmt With {.Kind = "block", .Body = Block(True)}
            ElseIf t0.IsW("SET") AndAlso Cur(1).IsW("IDENTITY_INSERT") Then
                I += 2
                Dim name = ""
                While I < Toks.Count AndAlso Not Cur().IsW("ON", "OFF")
                    If Cur().K <> TK.Op Then name = Cur().T
                    I += 1
                End While
                I += 1
                Return New Stmt With {.Kind = "identity", .Arg = name.ToLowerInvariant(), .On = Toks(I - 1).U = "ON"}
            ElseIf (t0.IsW("BEGIN") AndAlso Cur(1).IsW("TRAN", "TRANSACTION")) OrElse t0.IsW("COMMIT", "ROLLBACK") Then
                ' Only the kind is kept and the rest of the statement's tokens are discarded. So a
                ' transaction or savepoint name after ROLLBACK is lost, whereas in SQL Server
                ' ROLLBACK TRANSACTION with a savepoint name undoes work only back to that
                ' savepoint.
                Until() : Return New Stmt With {.Kind = t0.U.ToLowerInvariant()}
            ElseIf t0.IsW("DECLARE") AndAlso Cur(1).K = TK.Var Then
                Dim toks = Until(), eq = toks.FindIndex(Function(x) x.IsOp("="))
                Return New Stmt With {.Kind = "declare", .Arg = toks(1).T, .Toks = If(eq < 0, Nothing, toks.Skip(eq + 1).ToList())}
            ElseIf t0.IsW("EXEC", "EXECUTE") AndAlso Cur(1).K = TK.Var AndAlso Cur(3).IsW("SP_GETAPPLOCK") Then
                Dim toks = Until(), k = toks.FindIndex(Function(x) x.U = "@RESOURCE") + 2
                Return New Stmt With {.Kind = "applock", .Arg = toks(1).T, .Toks = toks.Skip(k).TakeWhile(Function(x) Not x.IsOp(",")).ToList()}
            ElseIf t0.IsW("SET", "PRINT", "USE") Then
                ' SET, PRINT and USE all become a noop statement here. Variable assignment with
                ' SET, session options, messages and database switches therefore have no effect,
                ' unlike SQL Server, which carries out each of them. SET IDENTITY_INSERT is caught
                ' earlier.
                Until() : Return New Stmt With {.Kind = "noop"}
            End If
            Return New Stmt With {.Kind = "sql", .Toks = Until()}
        End Function

        ' The tokens of one statement: up to a ';' or the next statement keyword at depth 0.
        Private Function Until() As List(Of Tok)
            Dim r As New List(Of Tok), depth = 0, caseD = 0, first = Cur().U
            Dim sawValues = False, sawSelect = False, sawMain = False, sawSet = False
            While I < Toks.Count
                Dim x = Toks(I), prev = If(r.Count > 0, r(r.Count - 1), Nothing)
                If depth = 0 AndAlso x.IsOp(";") Then Exit While
                If r.Count > 0 AndAlso depth = 0 AndAlso x.K = TK.Word AndAlso Starts.Contains(x.U) AndAlso Not (caseD > 0 AndAlso x.IsW("END", "ELSE")) Then
                    Dim cont = False
                    Select Case x.U
                        Case "SELECT"
                            If prev.IsW("UNION", "ALL", "EXCEPT", "INTERSECT") OrElse (first = "CREATE" OrElse first = "ALTER") Then
                                cont = True
                            ElseIf first = "INSERT" AndAlso Not sawValues AndAlso Not sawSelect Then
                                cont = True : sawSelect = True
                            ElseIf first = "WITH" AndAlso Not sawMain Then
                                cont = True : sawMain = True
                            End If
                        Case "INSERT", "UPDATE", "DELETE"
                            If prev.IsW("ON") Then cont = True
                            If first = "WITH" AndAlso Not sawMain Then cont = True : sawMain = True
                        Case "SET"
                            If prev.IsW("DELETE", "UPDATE") OrElse first = "ALTER" Then cont = True
                            If first = "UPDATE" AndAlso Not sawSet Then cont = True : sawSet = True
                        Case "WITH" : cont = Cur(1).IsOp("(") OrElse first = "ALTER"
                        Case "IF" : cont = prev.IsW("TABLE", "INDEX", "VIEW", "COLUMN", "CONSTRAINT")
                        Case "CREATE", "ALTER", "DROP" : cont = first = "ALTER"
                    End Select
                    If Not cont Then Exit While
                End If
                If x.IsOp("(") Then depth += 1
                If x.IsOp(")") Then depth -= 1
                If depth < 0 AndAlso r.Count > 0 Then Exit While
                depth = Math.Max(depth, 0)
                If x.IsW("CASE") Then caseD += 1
                If x.IsW("END") AndAlso caseD > 0 Then caseD -= 1
                If depth = 0 AndAlso x.IsW("VALUES") Then sawValues = True
                r.Add(x) : I += 1
            End While
            Return r
        End Function
    End Class

    ' ---------- rewriter ----------
    Public Shared Function Match(t As List(Of Tok), k As Integer) As Integer
        Dim d = 0
        For j = k To t.Count - 1
            If t(j).IsOp("(") Then d += 1
            If t(j).IsOp(")") Then d -= 1 : If d = 0 Then Return j
        Next
        Return t.Count
    End Function

    Private Shared Function Args(t As List(Of Tok), a As Integer, b As Integer) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok)) From {New List(Of Tok)}, d = 0
        For j = a To b - 1
            If t(j).IsOp("(") Then d += 1
            If t(j).IsOp(")") Then d -= 1
            If d = 0 AndAlso t(j).IsOp(",") Then r.Add(New List(Of Tok)) Else r(r.Count - 1).Add(t(j))
        Next
        Return r
    End Function

    ' Translates one statement.
    Public Shared Function Translate(t As List(Of Tok), cx As XCtx) As String
        For j = 0 To t.Count - 1
            Dim x = t(j)
            If x.K = TK.QWord OrElse (x.K = TK.Word AndAlso Not NotNames.Contains(x.U) AndAlso Not (j + 1 < t.Count AndAlso t(j + 1).IsOp("("))) Then cx.Names(x.T.ToLowerInvariant()) = x.T
        Next
        If t.Count > 2 AndAlso t(0).IsW("CREATE") AndAlso t(1).IsW("TABLE") Then Return CreateTable(t, cx)
        If t.Count > 3 AndAlso t(0).IsW("ALTER") AndAlso t(1).IsW("TABLE") Then Return AlterTable(t, cx)
        If t.Count > 2 AndAlso t(0).IsW("CREATE") AndAlso t.Take(5).Any(Function(x) x.IsW("INDEX")) Then Return CreateIndex(t, cx)
        If t.Count > 3 AndAlso t(0).IsW("DELETE") AndAlso t(2).IsW("FROM") Then Return DeleteJoin(t, cx)
        If t.Count > 1 AndAlso t(0).IsW("DELETE") AndAlso Not t(1).IsW("FROM") Then t.Insert(1, New Tok(TK.Word, "FROM"))
        If t.Count > 1 AndAlso t(0).IsW("INSERT") AndAlso Not t(1).IsW("INTO") Then t.Insert(1, New Tok(TK.Word, "INTO"))
        Return Seq(t, 0, t.Count, cx)
    End Function

    ' Index of a keyword at nesting depth 0 from position a, or -1.
    Private Shared Function TopIndex(t As List(Of Tok), word As String, a As Integer) As Integer
        Dim d = 0
        For j = a To t.Count - 1
            If t(j).IsOp("(") Then d += 1
            If t(j).IsOp(")") Then d -= 1
            If d = 0 AndAlso t(j).IsW(word) Then Return j
        Next
        Return -1
    End Function

    ' DELETE alias FROM table alias [INNER] JOIN other ON cond [WHERE w] → DELETE FROM table alias USING other WHERE cond AND w.
    Private Shared Function DeleteJoin(t As List(Of Tok), cx As XCtx) As String
        Dim j = TopIndex(t, "JOIN", 3), w = TopIndex(t, "WHERE", 3), e = If(w < 0, t.Count, w)
        Dim whereSql = If(w < 0, "", Seq(t, w + 1, t.Count, cx))
        If j < 0 Then Return "DELETE FROM " & Seq(t, 3, e, cx) & If(w < 0, "", " WHERE " & whereSql)
        Dim onAt = TopIndex(t, "ON", j), tEnd = If(t(j - 1).IsW("INNER"), j - 1, j)
        Return "DELETE FROM " & Seq(t, 3, tEnd, cx) & " USING " & Seq(t, j + 1, onAt, cx) & " WHERE (" & Seq(t, onAt + 1, e, cx) & ")" & If(w < 0, "", " AND (" & whereSql & ")")
    End Function

    Private Shared Function Ident(x As Tok) As String
        If x.K = TK.QWord OrElse PgReserved.Contains(x.U) Then Return """" & x.T.ToLowerInvariant().Replace("""", """""") & """"
        Return x.T
    End Function

    ' Translates tokens a..b-1: one nesting level, so that TOP n becomes a LIMIT at its end.
    Public Shared Function Seq(t As List(Of Tok), a As Integer, b As Integer, cx As XCtx, Optional ddl As Boolean = False) As String
        Dim o As New List(Of String), limit As String = Nothing, selAt = 0, applyOn = False, k = a, union = False
        While k < b
            Dim x = t(k), nx = If(k + 1 < b, t(k + 1), New Tok(TK.Op, ""))
            If x.IsOp("(") Then
                Dim m = Math.Min(Match(t, k), b)
                ' Locking hints such as NOLOCK or UPDLOCK are dropped together with their WITH, so
                ' they change no locking or isolation here, unlike SQL Server, where they alter
                ' how rows are read and locked.
                If t(k + 1).IsW("NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "NOWAIT", "READPAST", "TABLOCK") Then
                    If LastIs(o, "WITH") Then o.RemoveAt(o.Count - 1)
                    k = m + 1 : Continue While
                End If
                o.Add("(" & Seq(t, k + 1, m, cx, ddl) & ")") : k = m + 1
                If applyOn Then
                    If k < b AndAlso t(k).IsW("AS") Then k += 1
                    If k < b AndAlso (t(k).K = TK.Word OrElse t(k).K = TK.QWord) Then o.Add(Ident(t(k))) : k += 1
                    o.Add("ON TRUE") : applyOn = False
                End If
                Continue While
            End If
            Select Case x.K
                Case TK.Word
                    If x.U = "DBO" AndAlso nx.IsOp(".") Then k += 2 : Continue While
                    If nx.IsOp("(") AndAlso Not x.IsW("IN", "EXISTS", "VALUES", "AS", "ON", "AND", "OR", "NOT", "OVER", "FROM", "JOIN", "WHERE", "THEN", "ELSE", "WHEN", "KEY", "UNIQUE", "CHECK", "DEFAULT", "INTO", "SELECT", "REFERENCES", "INCLUDE", "IDENTITY", "TABLE", "APPLY", "BY", "WITH") Then
                        Dim m = Math.Min(Match(t, k + 1), b)
                        o.Add(Func(x, t, k + 2, m, cx, If(m + 1 < b, t(m + 1), Nothing))) : k = m + 1 : Continue While
                    End If
                    Select Case x.U
                        Case "SELECT"
                            o.Add("SELECT") : selAt = o.Count - 1 : k += 1
                            If k < b AndAlso t(k).IsW("DISTINCT", "ALL") Then o.Add(t(k).T) : k += 1
                            If k < b AndAlso t(k).IsW("TOP") Then
                                If t(k + 1).IsOp("(") Then
                                    Dim m = Match(t, k + 1) : limit = "(" & Seq(t, k + 2, m, cx) & ")" : k = m + 1
                                Else
                                    limit = Seq(t, k + 1, k + 2, cx) : k += 2
                                End If
                                ' PERCENT is skipped, so TOP 10 PERCENT yields LIMIT 10 rows here,
                                ' while SQL Server returns ten percent of the result's rows.
                                If k < b AndAlso t(k).IsW("PERCENT") Then k += 1
                            End If
                            Continue While
                        Case "UNION", "EXCEPT", "INTERSECT"
                            union = True
                            If limit IsNot Nothing Then o.Insert(selAt, "(") : o.Add("LIMIT " & limit & ")") : limit = Nothing
                        Case "OUTER", "CROSS"
                            If nx.IsW("APPLY") Then
                                o.Add(If(x.U = "OUTER", "LEFT JOIN LATERAL", "CROSS JOIN LATERAL")) : applyOn = x.U = "OUTER" : k += 2 : Continue While
                            End If
                        Case "IDENTITY"
                            If ddl Then
                                o.Add("GENERATED BY DEFAULT AS IDENTITY") : k += 1
                                If k < b AndAlso t(k).IsOp("(") Then k = Match(t, k) + 1
                                Continue While
                            End If
                        Case "CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL"
                            If ddl Then k += 1 : Continue While
                        Case "ON"
                            If ddl AndAlso (nx.K = TK.QWord OrElse nx.IsW("PRIMARY")) Then k += 2 : Continue While
                        Case "WITH"
                            If ddl AndAlso nx.IsOp("(") Then k = Match(t, k + 1) + 1 : Continue While
                        Case "COLLATE"
                            ' COLLATE and the collation name after it are dropped, so the
                            ' expression or column keeps its default comparison rules instead of
                            ' the named collation that SQL Server would apply.
                            k += 2 : Continue While
                        Case "LIKE"
                            If nx.K = TK.Str AndAlso nx.T.Contains("[") Then ' T-SQL character classes: a regular expression
                                Dim neg = LastIs(o, "NOT")
                                If neg Then o.RemoveAt(o.Count - 1)
                                o.Add(If(neg, "!~*", "~*")) : o.Add(Lit(LikeRegex(nx.T))) : k += 2 : Continue While
                            End If
                    End Select
                    o.Add(Ident(x))
                Case TK.QWord : o.Add(Ident(x))
                Case TK.Var
                    If x.U = "@@IDENTITY" Then
                        ' @@IDENTITY becomes scope_identity() here, while in SQL Server @@IDENTITY
                        ' also returns identity values generated in other scopes, such as by a
                        ' trigger, and only SCOPE_IDENTITY is limited to the current scope.
                        o.Add("scope_identity()")
                    ElseIf x.U = "@@ROWCOUNT" Then
                        ' @@ROWCOUNT is replaced by the number held in cx.RowCount at translation
                        ' time, a fixed literal. In SQL Server it is read at run time and reflects
                        ' the rows affected by the statement just executed.
                        o.Add(cx.RowCount.ToString())
                    Else
                        Dim idx = cx.Params.FindIndex(Function(p) String.Equals(p, x.T, StringComparison.OrdinalIgnoreCase))
                        If idx < 0 Then cx.Params.Add(x.T) : idx = cx.Params.Count - 1
                        o.Add("$" & (idx + 1))
                    End If
                Case TK.Str
                    If LastIs(o, "AS") Then o.Add("""" & x.T.Replace("""", """""") & """") Else o.Add(Lit(x.T))
                Case Else
                    If x.IsOp(".") AndAlso o.Count > 0 Then
                        o(o.Count - 1) &= "." : k += 1
                        If k < b Then o(o.Count - 1) &= Seq(t, k, k + 1, cx) : k += 1
                        Continue While
                    End If
                    o.Add(x.T)
            End Select
            k += 1
        End While
        If limit IsNot Nothing AndAlso union Then o.Insert(selAt, "(") : limit &= ")"
        If limit IsNot Nothing Then o.Add("LIMIT " & limit)
        Return String.Join(" ", o)
    End Function

    Private Shared Function LastIs(o As List(Of String), w As String) As Boolean
        Return o.Count > 0 AndAlso String.Equals(o(o.Count - 1), w, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function LikeRegex(p As String) As String
        Dim sb As New StringBuilder("^"), inClass = False
        For Each c In p
            If inClass Then
                sb.Append(c) : inClass = c <> "]"c
            ElseIf c = "%"c Then
                sb.Append(".*")
            ElseIf c = "_"c Then
                sb.Append(".")
            ElseIf c = "["c Then
                sb.Append(c) : inClass = True
            Else
                If ".^$*+?(){}|\]".Contains(c) Then sb.Append("\"c)
                sb.Append(c)
            End If
        Next
        Return sb.Append("$").ToString()
    End Function

    Private Shared Function Lit(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ' A function call name(args) with args at t(a..b-1).
    Private Shared Function Func(name As Tok, t As List(Of Tok), a As Integer, b As Integer, cx As XCtx, after As Tok) As String
        Dim ar = Args(t, a, b)
        Dim A_ = Function(i As Integer) Seq(ar(i), 0, ar(i).Count, cx)
        Select Case name.U
            Case "ISNULL" : Return "COALESCE(" & A_(0) & ", " & A_(1) & ")"
            Case "CAST", "TRY_CAST"
                Dim asAt = t.FindLastIndex(b - 1, b - a, Function(x) x.IsW("AS"))
                Return CastTo(Seq(t, a, asAt, cx), t.GetRange(asAt + 1, b - asAt - 1), name.U = "TRY_CAST", -1)
            Case "CONVERT", "TRY_CONVERT"
                Return CastTo(A_(1), ar(0), name.U = "TRY_CONVERT", If(ar.Count > 2, CInt(ar(2)(0).T), -1))
            Case "DATEPART", "DATEADD", "DATEDIFF", "DATENAME"
                Return name.T.ToLowerInvariant() & "(" & Lit(ar(0)(0).T.ToLowerInvariant()) & String.Concat(Enumerable.Range(1, ar.Count - 1).Select(Function(i) ", " & A_(i))) & ")"
            Case "COUNT"
                Return "COUNT(" & Seq(t, a, b, cx) & ")" & If(after IsNot Nothing AndAlso after.IsW("OVER"), "", "::int")
            Case "COUNT_BIG" : Return "COUNT(" & Seq(t, a, b, cx) & ")"
            Case "IIF" : Return "CASE WHEN " & A_(0) & " THEN " & A_(1) & " ELSE " & A_(2) & " END"
        End Select
        Return Ident(name) & "(" & Seq(t, a, b, cx) & ")"
    End Function

    ' CAST/CONVERT of expression e to the T-SQL type in ty; style is CONVERT's third argument or -1.
    Private Shared Function CastTo(e As String, ty As List(Of Tok), isTry As Boolean, style As Integer) As String
        Dim pg = PgType(ty, False)
        Select Case ty(0).U
            Case "INT", "INTEGER", "BIGINT", "SMALLINT", "TINYINT"
                If isTry Then Return "try_" & pg & "((" & e & ")::text)"
                Return "trunc((" & e & ")::numeric)::" & pg
            Case "BIT" : Return "((" & e & ")::numeric <> 0)"
            Case "NVARCHAR", "VARCHAR", "NCHAR", "CHAR", "SYSNAME", "NTEXT", "TEXT"
                If DateStyles.ContainsKey(style) Then Return "to_char(" & e & ", " & Lit(DateStyles(style)) & ")::citext"
                Dim n = If(ty.Count > 2 AndAlso ty(2).K = TK.Num, ty(2).T, Nothing)
                Return "(" & e & ")::" & If(n Is Nothing, "", "varchar(" & n & ")::") & "citext"
        End Select
        If isTry Then Return "try_" & pg.Split("("c)(0).Replace(" ", "_") & "((" & e & ")::text)" & If(pg.Contains("("), "::" & pg, "")
        Return "(" & e & ")::" & pg
    End Function

    ' PostgreSQL type for a T-SQL type (tokens: name [( n [, m] )]). Table columns keep bit/tinyint as domains.
    Public Shared Function PgType(ty As List(Of Tok), column As Boolean) As String
        Dim n = ty.Where(Function(x) x.K = TK.Num).Select(Function(x) x.T).ToList()
        Select Case ty(0).U
            Case "INT", "INTEGER" : Return "integer"
            Case "BIGINT" : Return "bigint"
            Case "SMALLINT" : Return "smallint"
            Case "TINYINT" : Return If(column, "tinyint", "smallint")
            Case "BIT" : Return If(column, "sqlbit", "smallint")
            Case "DECIMAL", "NUMERIC", "DEC" : Return "numeric(" & If(n.Count > 0, n(0), "18") & "," & If(n.Count > 1, n(1), "0") & ")"
            Case "MONEY" : Return "numeric(19,4)"
            Case "SMALLMONEY" : Return "numeric(10,4)"
            Case "FLOAT" : Return "double precision"
            Case "REAL" : Return "real"
            ' All character types become citext and any length is dropped for columns. A
            ' varchar(10) column accepts longer values here, where SQL Server rejects them, and
            ' comparisons are case-insensitive regardless of collation, unlike SQL Server, where
            ' case sensitivity follows the collation.
            Case "NVARCHAR", "VARCHAR", "NCHAR", "CHAR", "NTEXT", "TEXT", "SYSNAME", "XML" : Return "citext"
            Case "DATETIME", "DATETIME2", "SMALLDATETIME" : Return "timestamp"
            Case "DATE" : Return "date"
            Case "TIME" : Return "time"
            Case "DATETIMEOFFSET" : Return "timestamptz"
            ' ROWVERSION and TIMESTAMP become a plain bytea column here with no value filled in,
            ' whereas SQL Server generates and updates a rowversion value automatically on every
            ' insert and update of the row.
            Case "VARBINARY", "BINARY", "IMAGE", "ROWVERSION", "TIMESTAMP" : Return "bytea"
            Case "UNIQUEIDENTIFIER" : Return "uuid"
        End Select
        Return String.Join(" ", ty.Select(Function(x) x.T))
    End Function

    ' Column definition "name type rest" or a table constraint.
    Private Shared Function ColumnDef(el As List(Of Tok), cx As XCtx) As String
        If el.Count = 0 OrElse el(0).IsW("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK") Then Return Seq(el, 0, el.Count, cx, True)
        Dim k = 2
        If el.Count > 2 AndAlso el(2).IsOp("(") Then k = Match(el, 2) + 1
        Return Ident(el(0)) & " " & PgType(el.GetRange(1, k - 1), True) & " " & Seq(el, k, el.Count, cx, True)
    End Function

    Private Shared Function TableName(t As List(Of Tok), ByRef k As Integer) As String
        If t(k).IsW("DBO") AndAlso t(k + 1).IsOp(".") Then k += 2
        k += 1 : Return Ident(t(k - 1))
    End Function

    Private Shared Function CreateTable(t As List(Of Tok), cx As XCtx) As String
        Dim k = 2, name = TableName(t, k), m = Match(t, k)
        Return "CREATE TABLE " & name & " (" & String.Join(", ", Args(t, k + 1, m).Select(Function(el) ColumnDef(el, cx))) & ")"
    End Function

    Private Shared Function AlterTable(t As List(Of Tok), cx As XCtx) As String
        Dim k = 2, name = TableName(t, k)
        While k < t.Count AndAlso t(k).IsW("WITH", "CHECK", "NOCHECK") : k += 1 : End While
        If k >= t.Count Then Return "SELECT 1"
        Dim verb = t(k).U, rest = t.GetRange(k + 1, t.Count - k - 1)
        If verb = "ADD" Then
            Return "ALTER TABLE " & name & " " & String.Join(", ", Args(rest, 0, rest.Count).Select(Function(el)
                Dim forAt = el.FindIndex(Function(x) x.IsW("FOR"))
                If el(0).IsW("CONSTRAINT") AndAlso el.Count > 2 AndAlso el(2).IsW("DEFAULT") AndAlso forAt > 0 Then
                    Return "ALTER COLUMN " & Ident(el(forAt + 1)) & " SET DEFAULT " & Seq(el, 3, forAt, cx)
                End If
                Return If(el(0).IsW("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"), "ADD ", "ADD COLUMN ") & ColumnDef(el, cx)
            End Function))
        ElseIf verb = "ALTER" AndAlso rest.Count > 2 AndAlso rest(0).IsW("COLUMN") Then
            Dim col = Ident(rest(1)), tyEnd = If(rest.Count > 3 AndAlso rest(3).IsOp("("), Match(rest, 3) + 1, 3)
            Dim s = "ALTER TABLE " & name & " ALTER COLUMN " & col & " TYPE " & PgType(rest.GetRange(2, tyEnd - 2), True)
            If tyEnd < rest.Count AndAlso rest(tyEnd).IsW("NOT") Then s &= ", ALTER COLUMN " & col & " SET NOT NULL"
            If tyEnd < rest.Count AndAlso rest(tyEnd).IsW("NULL") Then s &= ", ALTER COLUMN " & col & " DROP NOT NULL"
            Return s
        End If
        Return "ALTER TABLE " & name & " " & Seq(t, k, t.Count, cx, True)
    End Function

    ' Index names are per table in SQL Server but per schema in PostgreSQL: prefix the table name.
    Private Shared Function CreateIndex(t As List(Of Tok), cx As XCtx) As String
        Dim ix = t.FindIndex(Function(x) x.IsW("INDEX")), onAt = t.FindIndex(Function(x) x.IsW("ON"))
        Dim k = onAt + 1, tbl = TableName(t, k)
        Dim name = (tbl.Trim(""""c) & "_" & t(ix + 1).T).ToLowerInvariant()
        Return "CREATE " & If(t(1).IsW("UNIQUE"), "UNIQUE ", "") & "INDEX """ & name.Substring(0, Math.Min(63, name.Length)) & """ ON " & tbl & " " & Seq(t, k, t.Count, cx, True)
    End Function
End Class
