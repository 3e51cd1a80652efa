' Stands in for SQL Server's T-SQL language: splits a batch into statements (with or without ';')
' and rewrites each T-SQL statement into PostgreSQL SQL ([names], TOP, CONVERT styles, IIF,
' DATEPART/DATENAME/DATEADD/DATEDIFF, CREATE TABLE types, @parameters, ...).
Imports System.Text.RegularExpressions

Public Enum TokKind
    Ws
    Comment
    Str
    Word
    QIdent
    Num
    Param
    Var
    Op
End Enum

Public Class Tok
    Public Kind As TokKind
    Public Text As String      ' Str: the content without quotes; QIdent: the name without brackets
    Public Sub New(k As TokKind, s As String)
        Kind = k : Text = s
    End Sub
    Public Function IsWord(ParamArray arrWords As String()) As Boolean
        If Kind <> TokKind.Word Then Return False
        For Each s As String In arrWords
            If String.Equals(Text, s, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
    Public Function IsOp(s As String) As Boolean
        Return Kind = TokKind.Op AndAlso Text = s
    End Function
    ''' <summary>Identifier name (word or bracketed), else Nothing.</summary>
    Public ReadOnly Property Ident As String
        Get
            Return If(Kind = TokKind.Word OrElse Kind = TokKind.QIdent, Text, Nothing)
        End Get
    End Property
End Class

''' <summary>One T-SQL statement of a batch: its significant tokens.</summary>
Public Class Statement
    Public Toks As New List(Of Tok)
    Public ReadOnly Property Verb As String
        Get
            If Toks.Count = 0 Then Return ""
            Dim s As String = Toks(0).Text.ToUpperInvariant()
            If s = "WITH" OrElse s = "(" Then Return "SELECT"
            Return s
        End Get
    End Property
    Public Function Word(i As Integer) As String
        Return If(i < Toks.Count AndAlso Toks(i).Ident IsNot Nothing, Toks(i).Text.ToUpperInvariant(), "")
    End Function
End Class

Public Module Rewriter
    Private ReadOnly SessionOptions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "FMTONLY", "NO_BROWSETABLE", "NOCOUNT", "ANSI_NULLS", "ANSI_PADDING", "ANSI_WARNINGS", "ANSI_NULL_DFLT_ON",
        "QUOTED_IDENTIFIER", "DATEFORMAT", "IDENTITY_INSERT", "XACT_ABORT", "ARITHABORT", "CONCAT_NULL_YIELDS_NULL",
        "LANGUAGE", "TRANSACTION", "ROWCOUNT", "STATISTICS", "LOCK_TIMEOUT", "DEADLOCK_PRIORITY", "TEXTSIZE",
        "NUMERIC_ROUNDABORT", "IMPLICIT_TRANSACTIONS", "DATEFIRST", "CURSOR_CLOSE_ON_COMMIT", "ANSI_DEFAULTS", "SHOWPLAN_ALL"}

#Region "Tokenizer"
    Public Function Tokenize(s As String) As List(Of Tok)
        Dim lst As New List(Of Tok)
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            Dim j As Integer = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < s.Length AndAlso Char.IsWhiteSpace(s(j)) : j += 1 : End While
                lst.Add(New Tok(TokKind.Ws, s.Substring(i, j - i)))
            ElseIf c = "-"c AndAlso j < s.Length AndAlso s(j) = "-"c Then
                While j < s.Length AndAlso s(j) <> ControlChars.Lf : j += 1 : End While
                lst.Add(New Tok(TokKind.Comment, s.Substring(i, j - i)))
            ElseIf c = "/"c AndAlso j < s.Length AndAlso s(j) = "*"c Then
                Dim k As Integer = s.IndexOf("*/", j + 1)
                j = If(k < 0, s.Length, k + 2)
                lst.Add(New Tok(TokKind.Comment, s.Substring(i, j - i)))
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < s.Length AndAlso s(j) = "'"c) Then
                If c <> "'"c Then j += 1
                Dim sb As New StringBuilder()
                While j < s.Length
                    If s(j) = "'"c Then
                        If j + 1 < s.Length AndAlso s(j + 1) = "'"c Then sb.Append("'"c) : j += 2 : Continue While
                        j += 1 : Exit While
                    End If
                    sb.Append(s(j)) : j += 1
                End While
                lst.Add(New Tok(TokKind.Str, sb.ToString()))
            ElseIf c = "["c OrElse c = """"c Then
                Dim cEnd As Char = If(c = "["c, "]"c, """"c)
                Dim sb As New StringBuilder()
                While j < s.Length
                    If s(j) = cEnd Then
                        If j + 1 < s.Length AndAlso s(j + 1) = cEnd Then sb.Append(cEnd) : j += 2 : Continue While
                        j += 1 : Exit While
                    End If
                    sb.Append(s(j)) : j += 1
                End While
                lst.Add(New Tok(TokKind.QIdent, sb.ToString()))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < s.Length AndAlso Char.IsDigit(s(j))) Then
                If c = "0"c AndAlso j < s.Length AndAlso (s(j) = "x"c OrElse s(j) = "X"c) Then
                    j += 1
                    While j < s.Length AndAlso Uri.IsHexDigit(s(j)) : j += 1 : End While
                Else
                    While j < s.Length AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c) : j += 1 : End While
                    If j < s.Length AndAlso (s(j) = "e"c OrElse s(j) = "E"c) AndAlso j + 1 < s.Length AndAlso (Char.IsDigit(s(j + 1)) OrElse s(j + 1) = "-"c OrElse s(j + 1) = "+"c) Then
                        j += 2
                        While j < s.Length AndAlso Char.IsDigit(s(j)) : j += 1 : End While
                    End If
                End If
                lst.Add(New Tok(TokKind.Num, s.Substring(i, j - i)))
            ElseIf c = "@"c Then
                Dim k As TokKind = TokKind.Param
                If j < s.Length AndAlso s(j) = "@"c Then k = TokKind.Var : j += 1
                While j < s.Length AndAlso IsWordChar(s(j)) : j += 1 : End While
                lst.Add(New Tok(k, s.Substring(i, j - i)))
            ElseIf IsWordChar(c) Then
                While j < s.Length AndAlso IsWordChar(s(j)) : j += 1 : End While
                lst.Add(New Tok(TokKind.Word, s.Substring(i, j - i)))
            Else
                ' SQL Server also reads "> =", "< >", "! =" … (blanks between the two characters) as one operator.
                Dim k2 As Integer = j
                While "<>!".IndexOf(c) >= 0 AndAlso k2 < s.Length AndAlso Char.IsWhiteSpace(s(k2)) : k2 += 1 : End While
                Dim two As String = If(k2 < s.Length, c & s(k2), "")
                If two = "<>" OrElse two = "!=" OrElse two = ">=" OrElse two = "<=" OrElse two = "!<" OrElse two = "!>" OrElse two = "::" Then j = k2 + 1 : lst.Add(New Tok(TokKind.Op, two)) : i = j : Continue While
                lst.Add(New Tok(TokKind.Op, s.Substring(i, j - i)))
            End If
            i = j
        End While
        Return lst
    End Function

    Private Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c
    End Function
#End Region

#Region "Splitter"
    ''' <summary>Splits a batch into statements at ';' and where a new statement starts without one.</summary>
    Public Function Split(strBatch As String) As List(Of Statement)
        Dim lst As New List(Of Statement)
        Dim cur As New Statement()
        Dim iDepth As Integer = 0
        Dim bWhole As Boolean = False   ' CREATE VIEW/FUNCTION/PROCEDURE/TRIGGER take the rest of the batch
        Dim bUpdateSet As Boolean = False
        Dim bInsertSource As Boolean = False
        Dim strIfBody As String = Nothing   ' verb of the statement an IF governs
        Dim iBlock As Integer = 0           ' BEGIN ... END depth of an IF body
        For Each t As Tok In Tokenize(strBatch)
            If t.Kind = TokKind.Ws OrElse t.Kind = TokKind.Comment Then Continue For
            If bWhole Then cur.Toks.Add(t) : Continue For
            If t.IsOp(";") AndAlso iDepth = 0 AndAlso iBlock = 0 Then
                If cur.Toks.Count > 0 Then lst.Add(cur)
                cur = New Statement() : bUpdateSet = False : bInsertSource = False : strIfBody = Nothing
                Continue For
            End If
            If t.IsOp("(") Then iDepth += 1
            If t.IsOp(")") Then iDepth -= 1
            If iDepth = 0 AndAlso t.Kind = TokKind.Word AndAlso cur.Toks.Count > 0 Then
                If iBlock > 0 Then
                    If t.IsWord("BEGIN", "CASE") Then iBlock += 1
                    If t.IsWord("END") Then iBlock -= 1
                ElseIf cur.Verb = "IF" AndAlso strIfBody Is Nothing Then
                    If IsStartWord(t) Then
                        strIfBody = t.Text.ToUpperInvariant()
                        If strIfBody = "BEGIN" Then iBlock = 1
                    End If
                ElseIf StartsStatement(cur, t, If(strIfBody, cur.Verb), bUpdateSet, bInsertSource) Then
                    lst.Add(cur) : cur = New Statement() : bUpdateSet = False : bInsertSource = False : strIfBody = Nothing
                End If
            End If
            If iDepth = 0 AndAlso t.IsWord("SET") Then bUpdateSet = True
            If iDepth = 0 AndAlso (t.IsWord("VALUES") OrElse t.IsWord("SELECT") OrElse t.IsWord("DEFAULT")) Then bInsertSource = True
            cur.Toks.Add(t)
            If cur.Toks.Count = 2 AndAlso cur.Word(0) = "CREATE" AndAlso (cur.Word(1) = "VIEW" OrElse cur.Word(1) = "FUNCTION" OrElse cur.Word(1) = "PROCEDURE" OrElse cur.Word(1) = "PROC" OrElse cur.Word(1) = "TRIGGER") Then bWhole = True
        Next
        If cur.Toks.Count > 0 Then lst.Add(cur)
        Return lst
    End Function

    Private Function IsStartWord(t As Tok) As Boolean
        Return t.IsWord("SELECT", "INSERT", "UPDATE", "DELETE", "SET", "USE", "CREATE", "ALTER", "DROP", "DECLARE", "PRINT", "EXEC", "EXECUTE", "TRUNCATE", "GRANT", "COMMIT", "ROLLBACK", "BEGIN", "IF")
    End Function

    Private Function StartsStatement(cur As Statement, t As Tok, strVerb As String, bUpdateSet As Boolean, bInsertSource As Boolean) As Boolean
        Dim prev As Tok = cur.Toks(cur.Toks.Count - 1)
        Select Case t.Text.ToUpperInvariant()
            Case "SELECT"
                If prev.IsWord("UNION", "ALL", "EXCEPT", "INTERSECT", "AS") OrElse prev.IsOp("(") Then Return False
                If strVerb = "INSERT" AndAlso Not bInsertSource Then Return False
                If strVerb = "SELECT" AndAlso cur.Toks(0).IsWord("WITH") AndAlso prev.IsOp(")") Then Return False
                Return True
            Case "INSERT", "UPDATE", "DELETE"
                If prev.IsWord("ON", "FOR", "AFTER", "INSTEAD", "OF") OrElse prev.IsOp(",") Then Return False
                Return True
            Case "SET"
                If strVerb = "UPDATE" AndAlso Not bUpdateSet Then Return False
                Return True
            Case "USE", "CREATE", "ALTER", "DROP", "DECLARE", "PRINT", "EXEC", "EXECUTE", "TRUNCATE", "GRANT", "COMMIT", "ROLLBACK", "BEGIN"
                Return True
            Case "IF"
                Return Not prev.IsWord("TABLE", "VIEW", "FUNCTION", "PROCEDURE", "DATABASE", "INDEX", "SCHEMA", "TRIGGER", "EXISTS", "CONSTRAINT", "COLUMN")
        End Select
        Return False
    End Function

    ''' <summary>Statement text again from tokens (for the body of an IF).</summary>
    Public Function ToText(toks As IEnumerable(Of Tok)) As String
        Return String.Join(" ", toks.Select(Function(t) If(t.Kind = TokKind.Str, "N'" & t.Text.Replace("'", "''") & "'", If(t.Kind = TokKind.QIdent, "[" & t.Text.Replace("]", "]]") & "]", t.Text))))
    End Function

    Public Function IsSessionSet(st As Statement) As Boolean
        Return st.Verb = "SET" AndAlso st.Toks.Count > 1 AndAlso SessionOptions.Contains(st.Toks(1).Text)
    End Function
#End Region

#Region "Translation"
    ''' <summary>Rewrites one statement to PostgreSQL. colParams maps "@name" (lower) to its $n number.</summary>
    Public Function Translate(st As Statement, colParams As Dictionary(Of String, Integer)) As String
        Dim toks As List(Of Tok) = st.Toks
        Select Case st.Verb
            Case "INSERT"
                If Not st.Word(1) = "INTO" Then toks = New List(Of Tok)(toks) : toks.Insert(1, New Tok(TokKind.Word, "INTO"))
            Case "DELETE"
                If Not st.Word(1) = "FROM" Then toks = New List(Of Tok)(toks) : toks.Insert(1, New Tok(TokKind.Word, "FROM"))
            Case "UPDATE"
                toks = DropSetQualifiers(toks)
        End Select
        Dim ctx As New Ctx With {.Params = colParams, .Toks = toks}
        Return Expr(ctx, 0, toks.Count)
    End Function

    Private Class Ctx
        Public Params As Dictionary(Of String, Integer)
        Public Toks As List(Of Tok)
    End Class

    ''' <summary>UPDATE t SET t.col = x: PostgreSQL takes no qualifier on the SET target.</summary>
    Private Function DropSetQualifiers(toks As List(Of Tok)) As List(Of Tok)
        Dim lst As New List(Of Tok)(toks)
        Dim iDepth As Integer = 0
        Dim bInSet As Boolean = False
        Dim i As Integer = 0
        While i < lst.Count
            Dim t As Tok = lst(i)
            If t.IsOp("(") Then iDepth += 1
            If t.IsOp(")") Then iDepth -= 1
            If iDepth = 0 AndAlso t.IsWord("SET") Then bInSet = True
            If iDepth = 0 AndAlso t.IsWord("FROM", "WHERE") Then bInSet = False
            If bInSet AndAlso iDepth = 0 AndAlso i > 0 AndAlso (lst(i - 1).IsWord("SET") OrElse lst(i - 1).IsOp(",")) Then
                While i + 2 < lst.Count AndAlso lst(i).Ident IsNot Nothing AndAlso lst(i + 1).IsOp(".") AndAlso lst(i + 2).Ident IsNot Nothing
                    lst.RemoveAt(i) : lst.RemoveAt(i)
                End While
            End If
            i += 1
        End While
        Return lst
    End Function

    ''' <summary>Translates tokens [iFrom, iTo) into PostgreSQL text.</summary>
    Private Function Expr(c As Ctx, iFrom As Integer, iTo As Integer) As String
        Dim sb As New StringBuilder()
        Dim strLimit As String = Nothing
        Dim i As Integer = iFrom
        While i < iTo
            Dim t As Tok = c.Toks(i)
            Dim nxt As Tok = If(i + 1 < iTo, c.Toks(i + 1), Nothing)
            Dim prv As Tok = If(i > iFrom, c.Toks(i - 1), Nothing)
            ' TOP n / TOP (n) [PERCENT]  ->  LIMIT n at the end of this level
            If t.IsWord("TOP") AndAlso nxt IsNot Nothing Then
                Dim iEnd As Integer
                If nxt.IsOp("(") Then
                    iEnd = Close(c, i + 1)
                    strLimit = Expr(c, i + 2, iEnd)
                    i = iEnd + 1
                Else
                    strLimit = nxt.Text : i += 2
                End If
                If i < iTo AndAlso c.Toks(i).IsWord("PERCENT") Then strLimit = Nothing : i += 1
                If i < iTo AndAlso c.Toks(i).IsWord("WITH") AndAlso i + 1 < iTo AndAlso c.Toks(i + 1).IsWord("TIES") Then i += 2
                Continue While
            End If
            ' function calls
            If (t.Kind = TokKind.Word) AndAlso nxt IsNot Nothing AndAlso nxt.IsOp("(") AndAlso Not (prv IsNot Nothing AndAlso prv.IsOp(".")) Then
                Dim iClose As Integer = Close(c, i + 1)
                Dim strCall As String = FunctionCall(c, t.Text, i + 2, iClose)
                If strCall IsNot Nothing Then
                    Space(sb) : sb.Append(strCall) : i = iClose + 1 : Continue While
                End If
            End If
            If t.IsOp("(") Then
                ' a nested level keeps its own TOP
                Dim iClose As Integer = Close(c, i)
                sb.Append("(").Append(Expr(c, i + 1, iClose)).Append(")")
                i = iClose + 1 : Continue While
            End If
            Space(sb, t)
            Select Case t.Kind
                Case TokKind.Str
                    Dim s As String = t.Text
                    If prv IsNot Nothing AndAlso (prv.IsOp("=") OrElse prv.IsOp("<>") OrElse prv.IsOp("!=")) AndAlso Not (nxt IsNot Nothing AndAlso nxt.IsOp("+")) Then s = s.TrimEnd(" "c)
                    ' a time of day alone ("12:00:00 AM", as a client writes a date of 1/1/0001) is that time on 1900-01-01 for SQL Server's datetime
                    If Regex.IsMatch(s, "^\d{1,2}:\d{2}:\d{2} [AP]M$") Then s = "1900-01-01 " & s
                    sb.Append("'").Append(s.Replace("'", "''")).Append("'")
                Case TokKind.QIdent
                    sb.Append(QuoteName(t.Text))
                Case TokKind.Param
                    Dim n As Integer
                    If c.Params IsNot Nothing AndAlso c.Params.TryGetValue(t.Text.ToLowerInvariant(), n) Then sb.Append("$" & n) Else sb.Append(t.Text)
                Case TokKind.Var
                    Select Case t.Text.ToUpperInvariant()
                        Case "@@IDENTITY" : sb.Append("CAST(NULL AS numeric)")
                        Case "@@VERSION" : sb.Append("'Microsoft SQL Server 2019 (stand-in on PostgreSQL)'")
                        Case "@@SERVERNAME" : sb.Append("'SqlServer'")
                        Case "@@SPID" : sb.Append("pg_backend_pid()")
                        Case Else : sb.Append("NULL")
                    End Select
                Case TokKind.Num
                    If t.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                        sb.Append("'\x").Append(t.Text.Substring(2)).Append("'::bytea")
                    Else
                        sb.Append(t.Text)
                    End If
                Case TokKind.Word
                    sb.Append(Word(t))
                Case Else
                    sb.Append(t.Text)
            End Select
            i += 1
        End While
        If strLimit IsNot Nothing Then sb.Append(" LIMIT ").Append(strLimit)
        Return sb.ToString()
    End Function

    Private Function Word(t As Tok) As String
        Select Case t.Text.ToUpperInvariant()
            Case "CURRENT_TIMESTAMP" : Return "dbo.tds_datetime(localtimestamp)"
        End Select
        Return t.Text
    End Function

    Public Function QuoteName(s As String) As String
        Return """" & s.ToLowerInvariant().Replace("""", """""") & """"
    End Function

    Private Sub Space(sb As StringBuilder, Optional t As Tok = Nothing)
        If sb.Length = 0 Then Return
        Dim cLast As Char = sb(sb.Length - 1)
        If t IsNot Nothing AndAlso (t.IsOp(".") OrElse t.IsOp(",") OrElse t.IsOp(")")) Then Return
        If cLast = "."c OrElse cLast = "("c Then Return
        sb.Append(" "c)
    End Sub

    ''' <summary>Index of the ')' matching the '(' at iOpen.</summary>
    Private Function Close(c As Ctx, iOpen As Integer) As Integer
        Dim iDepth As Integer = 0
        For i As Integer = iOpen To c.Toks.Count - 1
            If c.Toks(i).IsOp("(") Then iDepth += 1
            If c.Toks(i).IsOp(")") Then
                iDepth -= 1
                If iDepth = 0 Then Return i
            End If
        Next
        Throw New FormatException("Incorrect syntax: missing ')'.")
    End Function

    ''' <summary>Top-level comma-separated argument ranges inside (iFrom, iTo).</summary>
    Private Function Args(c As Ctx, iFrom As Integer, iTo As Integer) As List(Of Integer())
        Dim lst As New List(Of Integer())
        Dim iStart As Integer = iFrom
        Dim iDepth As Integer = 0
        For i As Integer = iFrom To iTo - 1
            If c.Toks(i).IsOp("(") Then iDepth += 1
            If c.Toks(i).IsOp(")") Then iDepth -= 1
            If iDepth = 0 AndAlso c.Toks(i).IsOp(",") Then lst.Add({iStart, i}) : iStart = i + 1
        Next
        If iTo > iFrom Then lst.Add({iStart, iTo})
        Return lst
    End Function

    Private ReadOnly DateParts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"year", "year"}, {"yy", "year"}, {"yyyy", "year"}, {"quarter", "quarter"}, {"qq", "quarter"}, {"q", "quarter"},
        {"month", "month"}, {"mm", "month"}, {"m", "month"}, {"dayofyear", "doy"}, {"dy", "doy"}, {"y", "doy"},
        {"day", "day"}, {"dd", "day"}, {"d", "day"}, {"week", "week"}, {"wk", "week"}, {"ww", "week"},
        {"weekday", "dow"}, {"dw", "dow"}, {"hour", "hour"}, {"hh", "hour"}, {"minute", "minute"}, {"mi", "minute"}, {"n", "minute"},
        {"second", "second"}, {"ss", "second"}, {"s", "second"}, {"millisecond", "milliseconds"}, {"ms", "milliseconds"}}

    ''' <summary>T-SQL functions that PostgreSQL lacks or spells differently; Nothing = leave the call as it is.</summary>
    Private Function FunctionCall(c As Ctx, strName As String, iFrom As Integer, iTo As Integer) As String
        Dim a As List(Of Integer()) = Args(c, iFrom, iTo)
        Dim A0 = Function() Expr(c, a(0)(0), a(0)(1))
        Dim An = Function(n As Integer) Expr(c, a(n)(0), a(n)(1))
        Select Case strName.ToUpperInvariant()
            Case "ISNULL" : Return "coalesce(" & A0() & ", " & An(1) & ")"
            Case "LEN" : Return "length(rtrim(" & A0() & "))"
            Case "COUNT", "COUNT_BIG"
                Dim s As String = "count(" & Expr(c, iFrom, iTo) & ")"
                Return If(strName.ToUpperInvariant() = "COUNT", "CAST(" & s & " AS integer)", s)
            Case "GETDATE" : Return "dbo.tds_datetime(localtimestamp)"
            Case "SYSDATETIME" : Return "localtimestamp(3)"
            Case "GETUTCDATE" : Return "dbo.tds_datetime(now() AT TIME ZONE 'UTC')"
            Case "SYSUTCDATETIME" : Return "CAST(now() AT TIME ZONE 'UTC' AS timestamp(3))"
            Case "NEWID" : Return "gen_random_uuid()"
            Case "SCOPE_IDENTITY", "IDENT_CURRENT" : Return "CAST(NULL AS numeric)"
            Case "CHARINDEX" : Return "strpos(" & An(1) & ", " & A0() & ")"
            Case "SUBSTRING" : Return "substr(" & A0() & ", " & An(1) & ", " & An(2) & ")"
            Case "IIF" : Return "(CASE WHEN " & A0() & " THEN " & An(1) & " ELSE " & An(2) & " END)"
            Case "YEAR", "MONTH", "DAY" : Return "CAST(date_part('" & strName.ToLowerInvariant() & "', " & A0() & ") AS integer)"
            Case "DATEPART"
                Dim p As String = DatePart(c, a(0))
                If p = "dow" Then Return "(CAST(date_part('dow', " & An(1) & ") AS integer) + 1)"
                Return "CAST(date_part('" & p & "', " & An(1) & ") AS integer)"
            Case "DATENAME"
                Dim p As String = DatePart(c, a(0))
                If p = "month" Then Return "to_char(" & An(1) & ", 'FMMonth')"
                If p = "dow" Then Return "to_char(" & An(1) & ", 'FMDay')"
                Return "CAST(CAST(date_part('" & p & "', " & An(1) & ") AS integer) AS text)"
            Case "DATEADD"
                Dim p As String = DatePart(c, a(0))
                If p = "quarter" Then Return "(" & An(2) & " + (" & An(1) & ") * interval '3 month')"
                If p = "doy" OrElse p = "dow" Then p = "day"
                Return "(" & An(2) & " + (" & An(1) & ") * interval '1 " & p & "')"
            Case "DATEDIFF"
                Dim p As String = DatePart(c, a(0))
                Dim x As String = An(1), y As String = An(2)
                Select Case p
                    Case "year" : Return "(CAST(date_part('year', " & y & ") AS integer) - CAST(date_part('year', " & x & ") AS integer))"
                    Case "month" : Return "((CAST(date_part('year', " & y & ") AS integer) - CAST(date_part('year', " & x & ") AS integer)) * 12 + CAST(date_part('month', " & y & ") AS integer) - CAST(date_part('month', " & x & ") AS integer))"
                    Case "day", "doy", "dow" : Return "(CAST(" & y & " AS date) - CAST(" & x & " AS date))"
                    Case "week" : Return "((CAST(" & y & " AS date) - CAST(" & x & " AS date)) / 7)"
                    Case Else
                        Dim iUnit As Integer = If(p = "hour", 3600, If(p = "minute", 60, 1))
                        Dim strTrunc As String = If(p = "milliseconds", "milliseconds", p)
                        Return "CAST(extract(epoch from date_trunc('" & strTrunc & "', CAST(" & y & " AS timestamp)) - date_trunc('" & strTrunc & "', CAST(" & x & " AS timestamp))) / " & iUnit & If(p = "milliseconds", " * 1000", "") & " AS integer)"
                End Select
            Case "CONVERT", "TRY_CONVERT"
                Dim typ As SqlType = SqlType.Parse(String.Join("", c.Toks.Skip(a(0)(0)).Take(a(0)(1) - a(0)(0)).Select(Function(t) t.Text)))
                Dim iStyle As Integer = If(a.Count > 2, CInt(Expr(c, a(2)(0), a(2)(1))), -1)
                Return Convert(typ, An(1), iStyle)
            Case "CAST", "TRY_CAST"
                ' CAST(expr AS type): the type is after the last top-level AS
                Dim iAs As Integer = -1, iDepth As Integer = 0
                For i As Integer = iFrom To iTo - 1
                    If c.Toks(i).IsOp("(") Then iDepth += 1
                    If c.Toks(i).IsOp(")") Then iDepth -= 1
                    If iDepth = 0 AndAlso c.Toks(i).IsWord("AS") Then iAs = i
                Next
                If iAs < 0 Then Return Nothing
                Dim typ As SqlType = SqlType.Parse(String.Join("", c.Toks.Skip(iAs + 1).Take(iTo - iAs - 1).Select(Function(t) t.Text)))
                Return Convert(typ, Expr(c, iFrom, iAs), -1)
        End Select
        Return Nothing
    End Function

    Private Function DatePart(c As Ctx, r As Integer()) As String
        Dim s As String = c.Toks(r(0)).Text.Trim("'"c)
        Dim p As String = Nothing
        If DateParts.TryGetValue(s, p) Then Return p
        Throw New FormatException("'" & s & "' is not a recognized datepart option.")
    End Function

    ''' <summary>CONVERT(type, x[, style]) and CAST(x AS type).</summary>
    Private Function Convert(typ As SqlType, strX As String, iStyle As Integer) As String
        Select Case typ.Name
            Case "varchar", "nvarchar", "char", "nchar", "text", "ntext"
                Dim s As String
                Select Case iStyle
                    Case 0, 100 : s = "to_char(" & strX & ", 'Mon') || ' ' || lpad(to_char(" & strX & ", 'FMDD'), 2) || ' ' || to_char(" & strX & ", 'YYYY') || ' ' || lpad(to_char(" & strX & ", 'FMHH12:MI'), 5) || to_char(" & strX & ", 'AM')"
                    Case 1 : s = "tds_style1(" & strX & ")" ' MM/DD/YY for dates, 1,234.56 for money
                    Case 101 : s = "to_char(" & strX & ", 'MM/DD/YYYY')"
                    Case 3 : s = "to_char(" & strX & ", 'DD/MM/YY')"
                    Case 103 : s = "to_char(" & strX & ", 'DD/MM/YYYY')"
                    Case 104 : s = "to_char(" & strX & ", 'DD.MM.YYYY')"
                    Case 6 : s = "to_char(" & strX & ", 'DD Mon YY')"
                    Case 106 : s = "to_char(" & strX & ", 'DD Mon YYYY')"
                    Case 7 : s = "to_char(" & strX & ", 'Mon DD, YY')"
                    Case 107 : s = "to_char(" & strX & ", 'Mon DD, YYYY')"
                    Case 8, 108 : s = "to_char(" & strX & ", 'HH24:MI:SS')"
                    Case 10 : s = "to_char(" & strX & ", 'MM-DD-YY')"
                    Case 110 : s = "to_char(" & strX & ", 'MM-DD-YYYY')"
                    Case 111 : s = "to_char(" & strX & ", 'YYYY/MM/DD')"
                    Case 112 : s = "to_char(" & strX & ", 'YYYYMMDD')"
                    Case 120 : s = "to_char(" & strX & ", 'YYYY-MM-DD HH24:MI:SS')"
                    Case 121 : s = "to_char(" & strX & ", 'YYYY-MM-DD HH24:MI:SS.MS')"
                    Case 22 : s = "to_char(" & strX & ", 'MM/DD/YY') || ' ' || lpad(to_char(" & strX & ", 'FMHH12'), 2) || to_char(" & strX & ", ':MI:SS AM')"
                    Case -1 : s = "tds_str(" & strX & ")"
                    Case Else : Throw New FormatException(iStyle & " is not a valid style number when converting to a character string.")
                End Select
                If typ.Length > 0 Then
                    s = If(typ.Name.Contains("char") AndAlso Not typ.Name.Contains("var"), "rpad(" & s & ", " & typ.Length & ")", "left(" & s & ", " & typ.Length & ")")
                End If
                Return "(" & s & ")"
            Case "datetime", "smalldatetime", "datetime2", "date"
                If iStyle = 103 OrElse iStyle = 3 Then Return "to_timestamp(" & strX & ", 'DD/MM/YYYY')::" & typ.PgType()
                Return "CAST(" & strX & " AS " & typ.PgType() & ")"
            Case "bit" : Return "CAST(CAST(" & strX & " AS integer) AS boolean)"
            Case Else : Return "CAST(" & strX & " AS " & typ.PgType() & ")"
        End Select
    End Function
#End Region

#Region "DDL"
    ''' <summary>A column of a CREATE TABLE as declared: name and T-SQL type.</summary>
    Public Class DeclaredColumn
        Public Name As String
        Public TypeText As String
    End Class

    ''' <summary>CREATE TABLE name (cols, constraints) ON [PRIMARY] -> PostgreSQL; fills colDeclared.</summary>
    Public Function TranslateCreateTable(st As Statement, ByRef strTable As String, colDeclared As List(Of DeclaredColumn)) As String
        Dim c As New Ctx With {.Toks = st.Toks}
        Dim iOpen As Integer = st.Toks.FindIndex(Function(t) t.IsOp("("))
        Dim iClose As Integer = Close(c, iOpen)
        strTable = st.Toks(iOpen - 1).Text
        Dim sb As New StringBuilder("CREATE TABLE " & Expr(c, 2, iOpen) & " (")
        Dim bFirst As Boolean = True
        For Each r As Integer() In Args(c, iOpen + 1, iClose)
            Dim t0 As Tok = st.Toks(r(0))
            Dim strPart As String
            If t0.IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX") Then
                If st.Toks.Skip(r(0)).Take(r(1) - r(0)).Any(Function(t) t.IsWord("FOREIGN") OrElse t.IsWord("INDEX")) Then Continue For
                strPart = Constraint(c, r(0), r(1))
            Else
                strPart = ColumnDef(c, r(0), r(1), colDeclared)
            End If
            If Not bFirst Then sb.Append(", ")
            sb.Append(strPart) : bFirst = False
        Next
        Return sb.Append(")").ToString()
    End Function

    Private Function ColumnDef(c As Ctx, iFrom As Integer, iTo As Integer, colDeclared As List(Of DeclaredColumn)) As String
        Dim strName As String = c.Toks(iFrom).Text
        Dim i As Integer = iFrom + 1
        If i < iTo AndAlso c.Toks(i).IsOp(".") Then i += 2 ' [dbo].[type]
        Dim strType As String = c.Toks(i).Text
        i += 1
        If i < iTo AndAlso c.Toks(i).IsOp("(") Then
            Dim j As Integer = Close(c, i)
            strType &= "(" & String.Join("", c.Toks.Skip(i + 1).Take(j - i - 1).Select(Function(t) t.Text)) & ")"
            i = j + 1
        End If
        Dim typ As SqlType = SqlType.Parse(strType)
        colDeclared.Add(New DeclaredColumn With {.Name = strName, .TypeText = strType})
        Dim sb As New StringBuilder(QuoteName(strName) & " " & typ.PgType())
        While i < iTo
            Dim t As Tok = c.Toks(i)
            If t.IsWord("IDENTITY") Then
                sb.Append(" GENERATED BY DEFAULT AS IDENTITY")
                If i + 1 < iTo AndAlso c.Toks(i + 1).IsOp("(") Then i = Close(c, i + 1)
            ElseIf t.IsWord("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL", "ASC", "DESC") Then
            ElseIf t.IsWord("COLLATE") Then
                i += 1
            ElseIf t.IsWord("DEFAULT") Then
                Dim j As Integer = i + 1
                If c.Toks(j).IsOp("(") Then
                    j = Close(c, j) + 1
                Else
                    j += 1
                End If
                sb.Append(" DEFAULT ").Append(Expr(c, i + 1, j))
                i = j - 1
            ElseIf t.IsWord("REFERENCES") Then
                Exit While
            Else
                sb.Append(" ").Append(If(t.Kind = TokKind.QIdent, QuoteName(t.Text), t.Text))
            End If
            i += 1
        End While
        Return sb.ToString()
    End Function

    Private Function Constraint(c As Ctx, iFrom As Integer, iTo As Integer) As String
        Dim sb As New StringBuilder()
        Dim i As Integer = iFrom
        While i < iTo
            Dim t As Tok = c.Toks(i)
            If t.IsWord("CLUSTERED", "NONCLUSTERED", "ASC", "DESC") Then
            ElseIf t.IsWord("WITH") OrElse t.IsWord("ON") Then
                Exit While
            ElseIf t.IsOp("(") Then
                Dim j As Integer = Close(c, i)
                sb.Append(" (").Append(String.Join(", ", c.Toks.Skip(i + 1).Take(j - i - 1).Where(Function(x) x.Ident IsNot Nothing AndAlso Not x.IsWord("ASC", "DESC")).Select(Function(x) QuoteName(x.Text)))).Append(")")
                i = j
            Else
                sb.Append(" ").Append(If(t.Kind = TokKind.QIdent, QuoteName(t.Text), t.Text))
            End If
            i += 1
        End While
        Return sb.ToString().Trim()
    End Function

    ''' <summary>Name parts of an object reference starting at i: [db.][schema.]name; returns the last part.</summary>
    Public Function ObjectName(st As Statement, i As Integer) As String
        Dim strName As String = st.Toks(i).Text
        While i + 2 < st.Toks.Count AndAlso st.Toks(i + 1).IsOp(".")
            i += 2 : strName = st.Toks(i).Text
        End While
        Return strName
    End Function

    ''' <summary>Translates the SELECT of CREATE VIEW name AS select.</summary>
    Public Function TranslateCreateView(st As Statement, ByRef strView As String) As String
        Dim iAs As Integer = st.Toks.FindIndex(Function(t) t.IsWord("AS"))
        strView = ObjectName(st, 2)
        Dim c As New Ctx With {.Toks = st.Toks}
        Dim strSelect As String = Translate(New Statement With {.Toks = st.Toks.Skip(iAs + 1).ToList()}, Nothing)
        Return "CREATE OR REPLACE VIEW " & Expr(c, 2, iAs) & " AS " & strSelect
    End Function

    ''' <summary>CREATE FUNCTION name(@a type, ...) RETURNS type AS BEGIN [DECLARE/SET/IF/WHILE...] RETURN x END
    ''' -> a PL/pgSQL function.</summary>
    Public Function TranslateCreateFunction(st As Statement) As String
        Dim c As New Ctx With {.Toks = st.Toks, .Params = New Dictionary(Of String, Integer)}
        Dim iOpen As Integer = st.Toks.FindIndex(Function(t) t.IsOp("("))
        Dim iClose As Integer = Close(c, iOpen)
        Dim strName As String = Expr(c, 2, iOpen)
        Dim lstArgs As New List(Of String)
        For Each r As Integer() In Args(c, iOpen + 1, iClose)
            Dim strType As String = String.Join("", st.Toks.Skip(r(0) + 1).Take(r(1) - r(0) - 1).Select(Function(t) t.Text))
            lstArgs.Add(PlName(st.Toks(r(0)).Text) & " " & PlType(strType))
        Next
        Dim iRet As Integer = iClose + 1 ' RETURNS
        Dim iAs As Integer = st.Toks.FindIndex(iRet, Function(t) t.IsWord("AS"))
        Dim strRet As String = PlType(String.Join("", st.Toks.Skip(iRet + 1).Take(iAs - iRet - 1).Select(Function(t) t.Text)))
        Dim iBody As Integer = iAs + 1
        Dim iEnd As Integer = st.Toks.Count
        If st.Toks(iBody).IsWord("BEGIN") AndAlso st.Toks(iEnd - 1).IsWord("END") Then iBody += 1 : iEnd -= 1
        Dim lstDecl As New List(Of String)
        Dim strBody As String = PlBlock(c, iBody, iEnd, lstDecl)
        Return "CREATE OR REPLACE FUNCTION " & strName & "(" & String.Join(", ", lstArgs) & ") RETURNS " & strRet &
            " LANGUAGE plpgsql AS $tds$ DECLARE " & String.Join(" ", lstDecl) & " BEGIN " & strBody & " END $tds$"
    End Function

    Private Function PlName(s As String) As String
        Return "v_" & s.TrimStart("@"c).ToLowerInvariant()
    End Function
    Private Function PlType(s As String) As String
        Dim t As SqlType = SqlType.Parse(s)
        If t.Name.Contains("char") OrElse t.Name.Contains("text") Then Return "text"
        Return t.PgType()
    End Function

    ''' <summary>T-SQL procedural statements -> PL/pgSQL (DECLARE, SET, SELECT @v =, IF/ELSE, WHILE, BEGIN/END, RETURN).</summary>
    Private Function PlBlock(c As Ctx, iFrom As Integer, iTo As Integer, lstDecl As List(Of String)) As String
        Dim sb As New StringBuilder()
        Dim i As Integer = iFrom
        While i < iTo
            Dim t As Tok = c.Toks(i)
            Dim iEnd As Integer = PlStatementEnd(c, i, iTo)
            If t.IsOp(";") Then
                i += 1 : Continue While
            ElseIf t.IsWord("DECLARE") Then
                For Each r As Integer() In Args(c, i + 1, iEnd)
                    Dim iEq As Integer = -1
                    For k As Integer = r(0) To r(1) - 1
                        If c.Toks(k).IsOp("=") Then iEq = k : Exit For
                    Next
                    Dim iTypeEnd As Integer = If(iEq < 0, r(1), iEq)
                    Dim iTypeStart As Integer = r(0) + 1
                    If c.Toks(iTypeStart).IsWord("AS") Then iTypeStart += 1
                    lstDecl.Add(PlName(c.Toks(r(0)).Text) & " " & PlType(String.Join("", c.Toks.Skip(iTypeStart).Take(iTypeEnd - iTypeStart).Select(Function(x) x.Text))) & ";")
                    If iEq >= 0 Then sb.Append(PlName(c.Toks(r(0)).Text) & " := " & PlExpr(c, iEq + 1, r(1)) & "; ")
                Next
            ElseIf t.IsWord("SET") OrElse (t.IsWord("SELECT") AndAlso c.Toks(i + 1).Kind = TokKind.Param) Then
                For Each r As Integer() In Args(c, i + 1, iEnd)
                    sb.Append(PlName(c.Toks(r(0)).Text) & " := " & PlExpr(c, r(0) + 2, r(1)) & "; ")
                Next
            ElseIf t.IsWord("RETURN") Then
                sb.Append("RETURN " & PlExpr(c, i + 1, iEnd) & "; ")
            ElseIf t.IsWord("IF") OrElse t.IsWord("WHILE") Then
                Dim iCond As Integer = i + 1
                Dim iThen As Integer = PlConditionEnd(c, iCond, iTo)
                Dim iThenEnd As Integer = PlStatementEnd(c, iThen, iTo)
                Dim strThen As String = PlBlock(c, iThen, iThenEnd, lstDecl)
                If t.IsWord("WHILE") Then
                    sb.Append("WHILE " & PlExpr(c, iCond, iThen) & " LOOP " & strThen & " END LOOP; ")
                    iEnd = iThenEnd
                Else
                    sb.Append("IF " & PlExpr(c, iCond, iThen) & " THEN " & strThen)
                    iEnd = iThenEnd
                    If iEnd < iTo AndAlso c.Toks(iEnd).IsWord("ELSE") Then
                        Dim iElseEnd As Integer = PlStatementEnd(c, iEnd + 1, iTo)
                        sb.Append(" ELSE " & PlBlock(c, iEnd + 1, iElseEnd, lstDecl))
                        iEnd = iElseEnd
                    End If
                    sb.Append(" END IF; ")
                End If
            ElseIf t.IsWord("BEGIN") Then
                sb.Append(PlBlock(c, i + 1, iEnd - 1, lstDecl))
            Else
                Throw New NotSupportedException("Statement not supported in a function: " & t.Text)
            End If
            i = iEnd
        End While
        Return sb.ToString()
    End Function

    Private Function PlExpr(c As Ctx, iFrom As Integer, iTo As Integer) As String
        Dim lst As New List(Of Tok)
        For k As Integer = iFrom To iTo - 1
            Dim t As Tok = c.Toks(k)
            lst.Add(If(t.Kind = TokKind.Param, New Tok(TokKind.Word, PlName(t.Text)), t))
        Next
        Return Expr(New Ctx With {.Toks = lst}, 0, lst.Count)
    End Function

    ''' <summary>End (exclusive) of the procedural statement starting at i.</summary>
    Private Function PlStatementEnd(c As Ctx, i As Integer, iTo As Integer) As Integer
        Dim t As Tok = c.Toks(i)
        If t.IsWord("BEGIN") Then
            Dim iDepth As Integer = 0
            For k As Integer = i To iTo - 1
                If c.Toks(k).IsWord("BEGIN") OrElse c.Toks(k).IsWord("CASE") Then iDepth += 1
                If c.Toks(k).IsWord("END") Then
                    iDepth -= 1
                    If iDepth = 0 Then Return k + 1
                End If
            Next
            Return iTo
        End If
        If t.IsWord("IF") OrElse t.IsWord("WHILE") Then
            Dim iThen As Integer = PlConditionEnd(c, i + 1, iTo)
            Dim iEnd As Integer = PlStatementEnd(c, iThen, iTo)
            If t.IsWord("IF") AndAlso iEnd < iTo AndAlso c.Toks(iEnd).IsWord("ELSE") Then iEnd = PlStatementEnd(c, iEnd + 1, iTo)
            Return iEnd
        End If
        Dim iDepth2 As Integer = 0
        Dim iCase As Integer = 0
        For k As Integer = i + 1 To iTo - 1
            Dim x As Tok = c.Toks(k)
            If x.IsOp("(") Then iDepth2 += 1
            If x.IsOp(")") Then iDepth2 -= 1
            If x.IsWord("CASE") Then iCase += 1
            If x.IsWord("END") AndAlso iCase > 0 Then iCase -= 1 : Continue For
            If iDepth2 = 0 AndAlso iCase = 0 AndAlso (x.IsOp(";") OrElse x.IsWord("DECLARE", "SET", "IF", "WHILE", "RETURN", "BEGIN", "END", "ELSE") OrElse (x.IsWord("SELECT") AndAlso k + 1 < iTo AndAlso c.Toks(k + 1).Kind = TokKind.Param)) Then Return k
        Next
        Return iTo
    End Function

    ''' <summary>The condition of IF/WHILE ends where its statement starts.</summary>
    Private Function PlConditionEnd(c As Ctx, i As Integer, iTo As Integer) As Integer
        Dim iDepth As Integer = 0
        For k As Integer = i To iTo - 1
            Dim x As Tok = c.Toks(k)
            If x.IsOp("(") Then iDepth += 1
            If x.IsOp(")") Then iDepth -= 1
            If iDepth = 0 AndAlso k > i AndAlso (x.IsWord("DECLARE", "SET", "IF", "WHILE", "RETURN", "BEGIN") OrElse (x.IsWord("SELECT") AndAlso c.Toks(k + 1).Kind = TokKind.Param)) Then Return k
        Next
        Return iTo
    End Function
#End Region

    ''' <summary>The identifiers of a statement's text keyed by lower case, as spelled there (first spelling wins).</summary>
    Public Function Spellings(st As Statement) As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)
        For Each t As Tok In st.Toks
            If t.Ident IsNot Nothing AndAlso Not dic.ContainsKey(t.Text.ToLowerInvariant()) Then dic(t.Text.ToLowerInvariant()) = t.Text
        Next
        Return dic
    End Function
End Module
