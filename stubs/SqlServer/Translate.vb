' Stand-in for SQL Server used for running and testing the program here: turns the T-SQL
' statements the program sends into MariaDB SQL. A short list of rules aimed at those texts
' (names, hints, TOP, string +, a few functions, CREATE TABLE types), not a T-SQL engine.
Public Class Tok
    ' K: w word, s string (T holds the value), n number, v @variable, q quoted name, p punctuation, r raw MariaDB text
    Public K As Char, T As String
    Public Sub New(k As Char, t As String)
        Me.K = k : Me.T = t
    End Sub
    Public Function Kw(word As String) As Boolean
        Return K = "w"c AndAlso String.Equals(T, word, StringComparison.OrdinalIgnoreCase)
    End Function
End Class

Public Class Translator
    Public Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public Types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' LEN becomes CHAR_LENGTH, which counts trailing spaces. SQL Server's LEN ignores them, so 'ab
    ''' ' gives 4 here but 2 there.
    ''' </summary>
    Private Shared ReadOnly Renames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"GETDATE", "NOW"}, {"ISNULL", "IFNULL"}, {"IIF", "IF"}, {"LEN", "CHAR_LENGTH"}}
    Private Shared ReadOnly TextFunctions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "RIGHT", "LEFT", "LTRIM", "RTRIM", "TRIM", "UPPER", "LOWER", "REPLACE", "SUBSTRING", "CONCAT"}
    ''' <summary>
    ''' BIT becomes TINYINT(1), which keeps values such as 5 or -1 as given. A SQL Server bit stores
    ''' any nonzero value as 1.
    ''' </summary>
    Private Shared ReadOnly ColumnTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"NVARCHAR", "VARCHAR"}, {"NCHAR", "CHAR"}, {"BIT", "TINYINT(1)"}, {"DATETIME2", "DATETIME(6)"},
        {"IDENTITY", "AUTO_INCREMENT"}}

    Public Shared Function Tokenize(sql As String) As List(Of Tok)
        Dim r As New List(Of Tok), i = 0, n = sql.Length
        Dim at = Function(k As Integer) If(k < n, sql(k), ControlChars.NullChar)
        While i < n
            Dim c = sql(i), start = i
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso at(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso at(i + 1) = "*"c Then
                i = sql.IndexOf("*/", i + 2)
                i = If(i < 0, n, i + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso at(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                r.Add(New Tok("s"c, Quoted(sql, i, "'"c)))
            ElseIf c = "["c Then
                r.Add(New Tok("q"c, Quoted(sql, i, "]"c)))
            ElseIf c = """"c Then
                r.Add(New Tok("q"c, Quoted(sql, i, """"c)))
            ElseIf c = "@"c OrElse Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".Contains(sql(i))) : i += 1 : End While
                r.Add(New Tok(If(c = "@"c, "v"c, "w"c), sql.Substring(start, i - start)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(at(i + 1))) Then
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                r.Add(New Tok("n"c, sql.Substring(start, i - start)))
            Else
                Dim two = c & at(i + 1)
                i += If(two = "<>" OrElse two = "!=" OrElse two = "<=" OrElse two = ">=", 2, 1)
                r.Add(New Tok("p"c, sql.Substring(start, i - start)))
            End If
        End While
        Return r
    End Function

    ' Reads a quoted text starting at the opening quote; a doubled closing quote stands for one.
    Private Shared Function Quoted(sql As String, ByRef i As Integer, close As Char) As String
        Dim sb As New Text.StringBuilder()
        i += 1
        While i < sql.Length
            If sql(i) = close Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                    sb.Append(close) : i += 2 : Continue While
                End If
                i += 1 : Return sb.ToString()
            End If
            sb.Append(sql(i)) : i += 1
        End While
        Throw New SqlError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.", 15)
    End Function

    Public Shared Function Emit(t As List(Of Tok)) As String
        Dim sb As New Text.StringBuilder()
        For k = 0 To t.Count - 1
            Dim x = t(k), prev = If(k > 0, t(k - 1), Nothing)
            If prev IsNot Nothing AndAlso Not (x.T = "(" AndAlso (prev.K = "w"c OrElse prev.K = "q"c)) AndAlso
               x.T <> "." AndAlso prev.T <> "." AndAlso x.T <> "," AndAlso x.T <> ")" AndAlso prev.T <> "(" Then sb.Append(" ")
            Select Case x.K
                Case "s"c : sb.Append(Quote(x.T))
                Case "q"c : sb.Append("`" & x.T.Replace("`", "``") & "`")
                Case Else : sb.Append(x.T)
            End Select
        Next
        Return sb.ToString()
    End Function

    Public Shared Function Quote(s As String) As String
        Return "'" & s.Replace("\", "\\").Replace("'", "''") & "'"
    End Function

    ' Index of the ")" matching the "(" at i.
    Public Shared Function Match(t As List(Of Tok), i As Integer) As Integer
        Dim depth = 0
        For k = i To t.Count - 1
            If t(k).T = "(" Then depth += 1
            If t(k).T = ")" Then depth -= 1 : If depth = 0 Then Return k
        Next
        Throw New SqlError(102, "Incorrect syntax: missing ')'.", 15)
    End Function

    Public Shared Function SplitCommas(t As List(Of Tok)) As List(Of List(Of Tok))
        Dim parts As New List(Of List(Of Tok)) From {New List(Of Tok)}, depth = 0
        For Each x In t
            If x.T = "(" Then depth += 1
            If x.T = ")" Then depth -= 1
            If x.T = "," AndAlso depth = 0 Then parts.Add(New List(Of Tok)) Else parts(parts.Count - 1).Add(x)
        Next
        Return parts
    End Function

    ' Replaces alias.col by (expression) for the columns in exprs.
    Public Shared Function Substitute(t As List(Of Tok), srcAlias As String, exprs As Dictionary(Of String, List(Of Tok))) As List(Of Tok)
        Dim r As New List(Of Tok), k = 0
        While k < t.Count
            If k + 2 < t.Count AndAlso String.Equals(t(k).T, srcAlias, StringComparison.OrdinalIgnoreCase) AndAlso t(k + 1).T = "." AndAlso exprs.ContainsKey(t(k + 2).T) Then
                r.Add(New Tok("p"c, "(")) : r.AddRange(exprs(t(k + 2).T)) : r.Add(New Tok("p"c, ")"))
                k += 3
            Else
                r.Add(t(k)) : k += 1
            End If
        End While
        Return r
    End Function

    Public Shared Function Undeclared(name As String) As SqlError
        Return New SqlError(137, "Must declare the scalar variable """ & name & """.", 15)
    End Function

    ' ---- the rules ----
    Public Function Translate(src As List(Of Tok)) As String
        Dim t As New List(Of Tok)(src)
        Dim creating = t.Count > 1 AndAlso t(0).Kw("CREATE") AndAlso t(1).Kw("TABLE")
        Dim k = 0
        While k < t.Count
            Dim x = t(k), nxt = If(k + 1 < t.Count, t(k + 1).T, "")
            ' Names starting with @@ pass through unchanged. MariaDB reads them as its own system
            ' variables, whereas SQL Server evaluates its @@ functions.
            If x.K = "v"c AndAlso Not x.T.StartsWith("@@") AndAlso Not Vars.ContainsKey(x.T) Then Throw Undeclared(x.T)
            If x.Kw("WITH") AndAlso nxt = "(" AndAlso k + 2 < t.Count AndAlso t(k + 2).Kw("NOLOCK") Then
                t.RemoveRange(k, Match(t, k + 1) - k + 1) : Continue While ' table hint
            ElseIf String.Equals(x.T, "dbo", StringComparison.OrdinalIgnoreCase) AndAlso x.K <> "s"c AndAlso nxt = "." Then
                t.RemoveRange(k, 2) : Continue While ' db.dbo.table and dbo.table
            ElseIf x.T = "." AndAlso nxt = "." Then
                t.RemoveAt(k) : Continue While ' db..table
            ElseIf x.Kw("TOP") AndAlso k > 0 AndAlso (t(k - 1).Kw("SELECT") OrElse t(k - 1).Kw("DISTINCT")) Then
                Dim countEnd = If(nxt = "(", Match(t, k + 1), k + 1)
                Dim count = If(nxt = "(", t.GetRange(k + 2, countEnd - k - 2), t.GetRange(k + 1, 1))
                t.RemoveRange(k, countEnd - k + 1)
                Dim depth = 0, j = k ' LIMIT goes where this SELECT ends
                While j < t.Count AndAlso depth >= 0
                    If t(j).T = "(" Then depth += 1
                    If t(j).T = ")" Then depth -= 1
                    If depth >= 0 Then j += 1
                End While
                t.Insert(j, New Tok("r"c, "LIMIT " & Emit(count)))
                Continue While
            ElseIf x.K = "w"c AndAlso nxt = "(" AndAlso Renames.ContainsKey(x.T) Then
                t(k) = New Tok("w"c, Renames(x.T))
            ElseIf x.Kw("SERVERPROPERTY") AndAlso nxt = "(" Then
                Dim close = Match(t, k + 1), prop = t(k + 2).T.ToUpperInvariant()
                t.RemoveRange(k, close - k + 1)
                ' Only MachineName and ServerName give a value; every other property becomes NULL.
                ' SQL Server returns values for many more properties.
                t.Insert(k, If(prop = "MACHINENAME" OrElse prop = "SERVERNAME", New Tok("s"c, Environment.MachineName), New Tok("r"c, "NULL")))
            ElseIf x.Kw("OBJECT_ID") AndAlso nxt = "(" Then
                ' OBJECT_ID gives 1 when a table or view of that name exists in MariaDB's
                ' information_schema, not the object's id. Any second argument (object type) is
                ' dropped. With a two-part name the schema is ignored and the current database is
                ' searched.
                Dim close = Match(t, k + 1), parts = t(k + 2).T.Split("."c).Select(Function(p) p.Trim("["c, "]"c)).ToArray()
                Dim schema = If(parts.Length > 2, Quote(parts(0).ToLowerInvariant()), "DATABASE()")
                t.RemoveRange(k, close - k + 1)
                t.Insert(k, New Tok("r"c, "(SELECT 1 FROM information_schema.TABLES WHERE TABLE_SCHEMA=" & schema &
                                      " AND TABLE_NAME=" & Quote(parts(parts.Length - 1).ToLowerInvariant()) & " LIMIT 1)"))
            ElseIf creating AndAlso x.K = "w"c Then
                If nxt = "(" AndAlso k + 3 < t.Count AndAlso t(k + 2).Kw("MAX") Then
                    t.RemoveRange(k, 4)
                    t.Insert(k, New Tok("w"c, If(x.T.ToUpperInvariant().Contains("BINARY"), "LONGBLOB", "LONGTEXT")))
                ElseIf ColumnTypes.ContainsKey(x.T) AndAlso (t(k - 1).K = "w"c OrElse t(k - 1).K = "q"c) Then
                    t(k) = New Tok("w"c, ColumnTypes(x.T))
                    ' The seed and increment in IDENTITY(seed, increment) are dropped, so
                    ' AUTO_INCREMENT uses MariaDB's own start and step. SQL Server honours both.
                    If x.Kw("IDENTITY") AndAlso nxt = "(" Then t.RemoveRange(k + 1, Match(t, k + 1) - k)
                End If
            ElseIf creating AndAlso x.T = "," AndAlso nxt = ")" Then
                t.RemoveAt(k) : Continue While ' trailing comma
            End If
            k += 1
        End While
        Return Emit(Concat(t))
    End Function

    ' a + b where a or b is text becomes CONCAT(a, b). Operands: a token, a dotted name,
    ' a (group), or a function call; groups are handled first.
    Private Function Concat(t As List(Of Tok)) As List(Of Tok)
        Dim items As New List(Of List(Of Tok)), k = 0
        While k < t.Count
            Dim item As New List(Of Tok)
            If t(k).K = "w"c OrElse t(k).K = "q"c Then
                item.Add(t(k)) : k += 1
                While k + 1 < t.Count AndAlso t(k).T = "." : item.Add(t(k)) : item.Add(t(k + 1)) : k += 2 : End While
            End If
            If k < t.Count AndAlso t(k).T = "(" AndAlso (item.Count = 0 OrElse item(0).K = "w"c) Then
                Dim close = Match(t, k)
                item.Add(t(k)) : item.AddRange(Concat(t.GetRange(k + 1, close - k - 1))) : item.Add(t(close))
                k = close + 1
            ElseIf item.Count = 0 Then
                item.Add(t(k)) : k += 1
            End If
            items.Add(item)
        End While
        Dim r As New List(Of Tok), i = 0
        While i < items.Count
            Dim last = i
            While last + 2 < items.Count AndAlso items(last + 1).Count = 1 AndAlso items(last + 1)(0).T = "+" : last += 2 : End While
            Dim operands = Enumerable.Range(0, (last - i) \ 2 + 1).Select(Function(n) items(i + 2 * n)).ToList()
            If last > i AndAlso operands.Any(AddressOf IsText) Then
                r.Add(New Tok("w"c, "CONCAT")) : r.Add(New Tok("p"c, "("))
                For n = 0 To operands.Count - 1
                    If n > 0 Then r.Add(New Tok("p"c, ","))
                    r.AddRange(operands(n))
                Next
                r.Add(New Tok("p"c, ")"))
            Else
                For n = i To last : r.AddRange(items(n)) : Next
            End If
            i = last + 1
        End While
        Return r
    End Function

    Private Function IsText(item As List(Of Tok)) As Boolean
        Dim x = item(0)
        If x.K = "s"c Then Return True
        If x.K = "v"c AndAlso item.Count = 1 Then
            Return TypeOf If(Vars.ContainsKey(x.T), Vars(x.T), Nothing) Is String OrElse (Types.ContainsKey(x.T) AndAlso Types(x.T).Contains("CHAR"))
        End If
        Return item.Count > 2 AndAlso ((x.K = "w"c AndAlso TextFunctions.Contains(x.T)) OrElse (x.T = "(" AndAlso IsText(item.GetRange(1, item.Count - 2))))
    End Function
End Class
