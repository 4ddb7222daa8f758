' Stand-in for SQL Server (this program only): rewrites the T-SQL that this program sends into
' PostgreSQL SQL with the meaning SQL Server gives it.
' Statements already valid for PostgreSQL (psqlODBC's own) come out unchanged. compat.sql holds
' the objects the rewritten text relies on (citext, sysobjects, getdate, datediff, operators).
Imports System.Text

Public Module TSql
    Private ReadOnly StmtStart As String() = {"UPDATE", "INSERT", "DELETE", "CREATE", "DROP", "ALTER", "IF", "TRUNCATE"}
    Private ReadOnly JoinWords As String() = {"INNER", "LEFT", "RIGHT", "FULL", "CROSS", "JOIN", "OUTER"}

    Public Function Translate(sql As String) As String
        Try
            Dim parts As New List(Of String), same = True
            For Each s In SplitStatements(Lex(sql))
                parts.Add(Stmt(s))
                same = same AndAlso parts.Last() = Txt(s)
            Next
            Return If(same AndAlso (parts.Count = 1 OrElse sql.Contains(";")), sql, String.Join("; ", parts))
        Catch ex As Exception
            Program.Log("could not translate (" & ex.Message & "): " & sql)
            Return sql
        End Try
    End Function

    ' ---- tokens: words, 'strings', "names", numbers, whitespace/comments, operators ----
    Function Lex(s As String) As List(Of String)
        Dim t As New List(Of String), i = 0, n = s.Length
        While i < n
            Dim c = s(i), j = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < n AndAlso Char.IsWhiteSpace(s(j)) : j += 1 : End While
            ElseIf c = "-"c AndAlso j < n AndAlso s(j) = "-"c Then
                While j < n AndAlso s(j) <> vbLf : j += 1 : End While
            ElseIf c = "/"c AndAlso j < n AndAlso s(j) = "*"c Then
                j = s.IndexOf("*/", j + 1) : j = If(j < 0, n, j + 2)
            ElseIf c = "'"c OrElse c = """"c OrElse c = "["c Then
                Dim q = If(c = "["c, "]"c, c)
                Do
                    While j < n AndAlso s(j) <> q : j += 1 : End While
                    j = Math.Min(j + 1, n)
                    If c <> "["c AndAlso j < n AndAlso s(j) = q Then j += 1 Else Exit Do
                Loop
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse "_@#$".IndexOf(s(j)) >= 0) : j += 1 : End While
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(s(j))) Then
                While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c) : j += 1 : End While
            ElseIf j < n AndAlso Array.IndexOf({"<>", "<=", ">=", "!=", "::", "||"}, s.Substring(i, 2)) >= 0 Then
                j += 1
            End If
            t.Add(s.Substring(i, j - i)) : i = j
        End While
        Return t
    End Function

    Private Function IsIdent(x As String) As Boolean
        If x = "" OrElse Not (Char.IsLetter(x(0)) OrElse x(0) = "_"c) Then Return False
        For Each ch In x
            If Not (Char.IsLetterOrDigit(ch) OrElse ch = "_"c) Then Return False
        Next
        Return True
    End Function

    Private Function Ws(t As String) As Boolean
        Return t.Length = 0 OrElse Char.IsWhiteSpace(t(0)) OrElse t.StartsWith("--") OrElse t.StartsWith("/*")
    End Function

    Private Function Word(t As String) As Boolean
        Return t.Length > 0 AndAlso (Char.IsLetter(t(0)) OrElse t(0) = "_"c OrElse t(0) = """"c)
    End Function

    Private Function U(t As String) As String
        Return t.ToUpperInvariant()
    End Function

    ''' <summary>Index of the next token that is not whitespace, or t.Count.</summary>
    Private Function Nx(t As List(Of String), i As Integer) As Integer
        i += 1
        While i < t.Count AndAlso Ws(t(i)) : i += 1 : End While
        Return i
    End Function

    Private Function Tok(t As List(Of String), i As Integer) As String
        Return If(i < t.Count, U(t(i)), "")
    End Function

    ''' <summary>Index of the ")" matching the "(" at i.</summary>
    Private Function Close(t As List(Of String), i As Integer) As Integer
        Dim d = 0
        For k = i To t.Count - 1
            If t(k) = "(" Then d += 1
            If t(k) = ")" Then d -= 1 : If d = 0 Then Return k
        Next
        Return t.Count - 1
    End Function

    Private Function Sub_(t As List(Of String), a As Integer, b As Integer) As List(Of String)
        Return t.GetRange(a, Math.Max(0, b - a))
    End Function

    Private Function Txt(t As List(Of String)) As String
        Return String.Concat(t).Trim()
    End Function

    ''' <summary>Statements split on ";" and on a statement keyword that starts a new line.</summary>
    Function SplitStatements(t As List(Of String)) As List(Of List(Of String))
        Dim r As New List(Of List(Of String)), cur As New List(Of String), d = 0
        For i = 0 To t.Count - 1
            Dim x = t(i)
            If x = "(" Then d += 1
            If x = ")" Then d -= 1
            If d = 0 AndAlso x = ";" Then r.Add(cur) : cur = New List(Of String) : Continue For
            If d = 0 AndAlso Array.IndexOf(StmtStart, U(x)) >= 0 AndAlso i > 0 AndAlso t(i - 1).Contains(vbLf) Then
                Dim words = cur.Where(Function(y) Not Ws(y)).ToList()
                Dim ifHead = words.Count > 0 AndAlso U(words(0)) = "IF" AndAlso words.Last() = ")"
                If words.Count > 0 AndAlso Not ifHead Then r.Add(cur) : cur = New List(Of String)
            End If
            cur.Add(x)
        Next
        r.Add(cur)
        r.RemoveAll(Function(s) s.All(Function(y) Ws(y)))
        Return r
    End Function

    Private Function Stmt(t As List(Of String)) As String
        Dim f = Nx(t, -1)
        Select Case Tok(t, f)
            Case "IF" : Return IfExists(t, f)
            Case "UPDATE" : Return Txt(Update(Common(t, True)))
            Case "INSERT" : Return Txt(Common(t, True))
            Case "CREATE" : If Tok(t, Nx(t, f)) = "TABLE" Then Return Txt(CreateTable(Common(t, False)))
            Case "ALTER" : If Tok(t, Nx(t, f)) = "TABLE" Then Return Txt(AlterTable(Common(t, False)))
        End Select
        Return Txt(Common(t, False))
    End Function

    ''' <summary>IF [NOT] EXISTS (query) statement: a DO block running the statement when it holds.</summary>
    Private Function IfExists(t As List(Of String), f As Integer) As String
        Dim i = Nx(t, f), neg = Tok(t, i) = "NOT"
        If neg Then i = Nx(t, i)
        If Tok(t, i) <> "EXISTS" Then Return Txt(Common(t, False))
        Dim p = Nx(t, i), q = Close(t, p)
        Dim cond = Txt(Common(Sub_(t, p, q + 1), False))
        ' EXECUTE takes no SELECT ... INTO: the table is made with CREATE TABLE ... AS instead.
        Dim body = Text.RegularExpressions.Regex.Replace(Stmt(Sub_(t, q + 1, t.Count)), "^\s*SELECT\s+(.*?)\s+INTO\s+(\S+)\s+(FROM\s.*)$",
                                                         "CREATE TABLE $2 AS SELECT $1 $3", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
        Return "DO $ss$BEGIN IF " & If(neg, "NOT ", "") & "EXISTS " & cond & " THEN EXECUTE $sb$" & body &
               "$sb$; END IF; END$ss$"
    End Function

    ''' <summary>Rewrites any statement needs: TOP, ORDER BY null order, isnull, convert, datediff,
    ''' db..name, INFORMATION_SCHEMA.TABLES, N'..', and '' as a citext value in INSERT/UPDATE or after =, &lt;&gt;.</summary>
    Private Function Common(t0 As List(Of String), blanks As Boolean) As List(Of String)
        Dim t As New List(Of String)(t0)
        ' Pre-pass: convert(type, expr) -> cast(expr as type); db..name -> name; N'x' -> 'x'.
        Dim i = -1
        While i + 1 < t.Count
            i += 1
            If t(i).StartsWith("[") Then ' [name] -> name, as PostgreSQL folds it
                Dim inner = t(i).Substring(1, t(i).Length - 2)
                t(i) = If(IsIdent(inner), inner, """" & inner.ToLowerInvariant() & """")
            End If
            Dim w = Tok(t, i)
            If w = "CONVERT" AndAlso Tok(t, Nx(t, i)) = "(" Then
                Dim p = Nx(t, i), q = Close(t, p), c = p + 1, d = 0
                While c < q AndAlso Not (d = 0 AndAlso t(c) = ",")
                    If t(c) = "(" Then d += 1
                    If t(c) = ")" Then d -= 1
                    c += 1
                End While
                Dim e = c + 1 : d = 0
                While e < q AndAlso Not (d = 0 AndAlso t(e) = ",")
                    If t(e) = "(" Then d += 1
                    If t(e) = ")" Then d -= 1
                    e += 1
                End While
                Dim repl As New List(Of String) From {"cast", "("}
                repl.AddRange(Sub_(t, c + 1, e)) : repl.Add(" as ") : repl.Add(MapType(Sub_(t, p + 1, c))) : repl.Add(")")
                t.RemoveRange(i, q - i + 1) : t.InsertRange(i, repl)
            ElseIf w = "N" AndAlso i + 1 < t.Count AndAlso t(i + 1).StartsWith("'") Then
                t(i) = ""
            ElseIf Word(t(i)) AndAlso i + 3 < t.Count AndAlso t(i + 1) = "." AndAlso t(i + 2) = "." AndAlso Word(t(i + 3)) Then
                t(i) = "" : t(i + 1) = "" : t(i + 2) = ""
            ElseIf w = "INFORMATION_SCHEMA" AndAlso Tok(t, i + 1) = "." AndAlso Tok(t, i + 2) = "TABLES" Then
                t(i) = "public" : t(i + 2) = "sys_tables"
            End If
        End While
        t.RemoveAll(Function(x) x = "")

        ' Main pass, tracking depth: TOP n -> LIMIT n at the end of its query; ORDER BY items get
        ' SQL Server's null order (first when ascending, last when descending).
        Dim o As New List(Of String), depth = 0
        Dim limits As New Dictionary(Of Integer, String), orders As New HashSet(Of Integer)
        Dim finish = Sub(dd As Integer)
                         If orders.Remove(dd) Then o.Add(NullOrder(o))
                         If limits.ContainsKey(dd) Then o.Add(" LIMIT " & limits(dd)) : limits.Remove(dd)
                     End Sub
        For i = 0 To t.Count - 1
            Dim x = t(i), w = U(x)
            If x = "" Then Continue For
            If x = "(" Then depth += 1
            If x = ")" Then finish(depth) : depth -= 1
            If x = "," AndAlso orders.Contains(depth) Then o.Add(NullOrder(o))
            If w = "SELECT" Then
                Dim k = Nx(t, i)
                If Tok(t, k) = "DISTINCT" Then k = Nx(t, k)
                If Tok(t, k) = "TOP" Then
                    Dim nn = Nx(t, k)
                    ' Only the count token after TOP is moved to LIMIT. SQL Server also accepts
                    ' TOP (n), TOP n PERCENT and WITH TIES, and this rewrite does not map those
                    ' forms.
                    limits(depth) = t(nn)
                    For m = k To nn : t(m) = If(m = k, " ", "") : Next
                End If
            ElseIf w = "ORDER" AndAlso Tok(t, Nx(t, i)) = "BY" Then
                orders.Add(depth)
            ElseIf w = "ISNULL" AndAlso Tok(t, Nx(t, i)) = "(" Then
                ' SQL Server's ISNULL gives the type of its first argument, while coalesce takes
                ' the type with the higher precedence of all its arguments. Results can therefore
                ' differ in type or length from SQL Server.
                x = "coalesce"
            ElseIf w = "DATEDIFF" AndAlso Tok(t, Nx(t, i)) = "(" Then
                Dim a = Nx(t, Nx(t, i))
                t(a) = "'" & t(a).ToLowerInvariant() & "'"
            ElseIf x = "''" AndAlso (blanks OrElse Array.IndexOf({"=", "<>", "!="}, LastWord(o)) >= 0) Then
                x = "''::citext"
            End If
            o.Add(x)
        Next
        finish(0)
        Return o
    End Function

    Private Function LastWord(o As List(Of String)) As String
        Dim k = o.Count - 1
        While k >= 0 AndAlso Ws(o(k)) : k -= 1 : End While
        Return If(k >= 0, o(k), "")
    End Function

    Private Function NullOrder(o As List(Of String)) As String
        Dim k = o.Count - 1
        While k >= 0 AndAlso Ws(o(k)) : k -= 1 : End While
        Return If(k >= 0 AndAlso U(o(k)) = "DESC", " NULLS LAST", " NULLS FIRST")
    End Function

    ''' <summary>SQL Server column type -> PostgreSQL: text types become citext (case-insensitive).</summary>
    Private Function MapType(t As List(Of String)) As String
        Dim w = t.Where(Function(x) Not Ws(x)).ToList()
        If w.Count = 0 Then Return ""
        Select Case U(w(0))
            ' Any length such as (50) is dropped, so over-long strings are stored rather than
            ' refused with SQL Server's truncation error. Every text column compares
            ' case-insensitively, whatever collation SQL Server would have used.
            Case "NVARCHAR", "VARCHAR", "NCHAR", "CHAR", "NTEXT", "TEXT", "SYSNAME" : Return "citext"
            ' SQL Server's datetime rounds to steps of about 3 ms, while PostgreSQL's timestamp
            ' keeps microseconds. Stored and compared times may therefore differ slightly from SQL
            ' Server's.
            Case "DATETIME", "SMALLDATETIME", "DATETIME2", "DATE" : Return If(U(w(0)) = "DATE", "date", "timestamp")
            ' SQL Server's bit stores any nonzero value as 1, and tinyint refuses values outside 0
            ' to 255. Here smallint keeps such values as given.
            Case "BIT", "TINYINT" : Return "smallint"
            Case "FLOAT" : Return "float8"
            Case "MONEY" : Return "numeric(19,4)"
            Case Else : Return String.Concat(w)
        End Select
    End Function

    ''' <summary>Reads a column type (a word and its "(n)") starting at index i; returns its end.</summary>
    Private Function TypeEnd(t As List(Of String), i As Integer) As Integer
        Dim k = Nx(t, i)
        Return If(k < t.Count AndAlso t(k) = "(", Close(t, k) + 1, i + 1)
    End Function

    ''' <summary>Column definition: name, mapped type, IDENTITY -> identity column.</summary>
    Private Function ColumnDef(t As List(Of String)) As String
        Dim c = Nx(t, -1), ty = Nx(t, c)
        If ty >= t.Count OrElse Array.IndexOf({"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}, Tok(t, c)) >= 0 Then Return Txt(t)
        Dim te = TypeEnd(t, ty)
        Dim rest = Sub_(t, te, t.Count)
        For i = 0 To rest.Count - 1
            If U(rest(i)) = "IDENTITY" Then
                Dim k = Nx(rest, i)
                If k < rest.Count AndAlso rest(k) = "(" Then rest.RemoveRange(i + 1, Close(rest, k) - i)
                ' Any (seed, increment) is removed, so numbering starts at 1 and steps by 1. BY
                ' DEFAULT also lets an INSERT supply the column's value, which SQL Server refuses
                ' unless IDENTITY_INSERT is on.
                rest(i) = "GENERATED BY DEFAULT AS IDENTITY"
                Exit For
            End If
        Next
        Return t(c) & " " & MapType(Sub_(t, ty, te)) & " " & Txt(rest)
    End Function

    ''' <summary>CREATE TABLE name (defs): mapped column types, no comma before ")". The columns'
    ''' names as written are kept in the table's comment (SqlBulkCopy matches them by case).</summary>
    Private Function CreateTable(t As List(Of String)) As List(Of String)
        Dim p = t.IndexOf("(")
        If p < 0 Then Return t
        Dim q = Close(t, p), defs As New List(Of String), names As New List(Of String), a = p + 1, d = 0
        For i = p + 1 To q
            If t(i) = "(" Then d += 1
            If t(i) = ")" Then d -= 1
            If (d = 0 AndAlso t(i) = ",") OrElse i = q Then
                Dim part = Sub_(t, a, i)
                If part.Any(Function(x) Not Ws(x)) Then
                    defs.Add(ColumnDef(part))
                    Dim c = Nx(part, -1)
                    If Array.IndexOf({"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}, Tok(part, c)) < 0 Then names.Add(part(c).Trim(""""c))
                End If
                a = i + 1
            End If
        Next
        Dim r = Sub_(t, 0, p + 1)
        r.Add(String.Join(", ", defs)) : r.AddRange(Sub_(t, q, t.Count))
        r.Add("; COMMENT ON TABLE " & t(Nx(t, Nx(t, Nx(t, -1)))) & " IS '" & String.Join(",", names) & "'")
        Return r
    End Function

    ''' <summary>ALTER TABLE t ADD c type / ALTER COLUMN c type [NULL].</summary>
    Private Function AlterTable(t As List(Of String)) As List(Of String)
        Dim i = Nx(t, Nx(t, Nx(t, Nx(t, -1)))) ' the word after the table name
        Dim head = Sub_(t, 0, i)
        If Tok(t, i) = "ADD" AndAlso Tok(t, Nx(t, i)) <> "CONSTRAINT" Then
            Dim c = Nx(t, i)
            If Tok(t, c) = "COLUMN" Then c = Nx(t, c)
            ' SQL Server fails when the column already exists. With IF NOT EXISTS, the statement
            ' is skipped without error instead.
            head.Add(" ADD COLUMN IF NOT EXISTS ") : head.Add(ColumnDef(Sub_(t, c, t.Count)))
            Return head
        ElseIf Tok(t, i) = "ALTER" AndAlso Tok(t, Nx(t, i)) = "COLUMN" Then
            Dim c = Nx(t, Nx(t, i)), ty = Nx(t, c)
            ' Anything after the type, such as NULL or NOT NULL, is dropped, so the column keeps
            ' its nullability. SQL Server's ALTER COLUMN also sets nullability from that clause.
            head.Add(" ALTER COLUMN " & t(c) & " TYPE " & MapType(Sub_(t, ty, TypeEnd(t, ty))))
            Return head
        End If
        Return t
    End Function

    ''' <summary>UPDATE t SET ... FROM t [x] JOIN u ON c WHERE w -> UPDATE t [AS x] SET ... FROM u WHERE (c) AND (w);
    ''' also drops a table qualifier from the columns set.</summary>
    Private Function Update(t As List(Of String)) As List(Of String)
        Dim u0 = Nx(t, -1), tg = Nx(t, u0)
        Dim target = t(tg)
        If Tok(t, Nx(t, tg)) = "." Then tg = Nx(t, Nx(t, tg)) : target = t(tg)
        Dim s = -1, f = -1, wh = -1, d = 0
        For i = tg + 1 To t.Count - 1
            If t(i) = "(" Then d += 1
            If t(i) = ")" Then d -= 1
            If d <> 0 Then Continue For
            Select Case U(t(i))
                Case "SET" : If s < 0 Then s = i
                Case "FROM" : If s >= 0 AndAlso f < 0 Then f = i
                Case "WHERE" : If s >= 0 AndAlso wh < 0 Then wh = i
            End Select
        Next
        If s < 0 Then Return t
        Dim setEnd = If(f >= 0, f, If(wh >= 0, wh, t.Count))
        Dim sets = Sub_(t, s + 1, setEnd)
        d = 0
        Dim atStart = True
        For i = 0 To sets.Count - 1
            If Ws(sets(i)) Then Continue For
            If sets(i) = "(" Then d += 1
            If sets(i) = ")" Then d -= 1
            If atStart AndAlso Word(sets(i)) AndAlso Tok(sets, Nx(sets, i)) = "." AndAlso Tok(sets, Nx(sets, Nx(sets, Nx(sets, i)))) = "=" Then
                Dim dot = Nx(sets, i)
                sets(i) = "" : sets(dot) = ""
            End If
            atStart = (d = 0 AndAlso sets(i) = ",")
        Next
        Dim whereTxt = If(wh >= 0, Txt(Sub_(t, wh + 1, t.Count)), "")
        Dim fromTxt = If(f >= 0, Txt(Sub_(t, f + 1, If(wh >= 0, wh, t.Count))), "")
        Dim alias_ = "", cond = ""
        If f >= 0 Then
            Dim ft = Sub_(t, f + 1, If(wh >= 0, wh, t.Count))
            Dim a = Nx(ft, -1)
            If Tok(ft, Nx(ft, a)) = "." Then a = Nx(ft, Nx(ft, a))
            If a < ft.Count AndAlso String.Equals(ft(a), target, StringComparison.OrdinalIgnoreCase) Then
                Dim k = Nx(ft, a)
                If Tok(ft, k) = "AS" Then k = Nx(ft, k)
                If k < ft.Count AndAlso Word(ft(k)) AndAlso Array.IndexOf(JoinWords, Tok(ft, k)) < 0 Then alias_ = ft(k) : k = Nx(ft, k)
                If k >= ft.Count Then
                    fromTxt = ""
                ElseIf ft(k) = "," Then
                    fromTxt = Txt(Sub_(ft, k + 1, ft.Count))
                ElseIf Tok(ft, k) = "INNER" OrElse Tok(ft, k) = "JOIN" Then
                    If Tok(ft, k) = "INNER" Then k = Nx(ft, k)
                    Dim on_ = -1, nxt = ft.Count
                    d = 0
                    For m = k + 1 To ft.Count - 1
                        If ft(m) = "(" Then d += 1
                        If ft(m) = ")" Then d -= 1
                        If d <> 0 Then Continue For
                        If on_ < 0 AndAlso Tok(ft, m) = "ON" Then on_ = m
                        If on_ >= 0 AndAlso m > on_ AndAlso Array.IndexOf(JoinWords, Tok(ft, m)) >= 0 Then nxt = m : Exit For
                    Next
                    If on_ < 0 Then Return t
                    cond = Txt(Sub_(ft, on_ + 1, nxt))
                    fromTxt = Txt(Sub_(ft, k + 1, on_)) & " " & Txt(Sub_(ft, nxt, ft.Count))
                Else
                    Return t ' another join kind: left as it is
                End If
            End If
        End If
        If cond <> "" Then whereTxt = If(whereTxt = "", cond, "(" & cond & ") AND (" & whereTxt & ")")
        Dim sb As New StringBuilder(Txt(Sub_(t, 0, tg + 1)))
        If alias_ <> "" Then sb.Append(" AS " & alias_)
        sb.Append(" SET " & Txt(sets))
        If fromTxt.Trim() <> "" Then sb.Append(" FROM " & fromTxt.Trim())
        If whereTxt <> "" Then sb.Append(" WHERE " & whereTxt)
        Return New List(Of String) From {sb.ToString()}
    End Function
End Module
