' Stand-in for SQL Server used for running and testing the program here: runs one T-SQL batch
' or sp_executesql call. Control flow (IF/ELSE, BEGIN..END, DECLARE, SET @v, USE, MERGE) is
' carried out here; every other statement is turned into MariaDB SQL by the rules in
' Translate.vb and run with the batch's variables as MySqlConnector parameters.
Imports MySqlConnector

Public Class Stmt
    Public Kind As String ' IF, BLOCK, or the statement's first word in upper case
    Public Toks As List(Of Tok) ' the statement, or the IF condition
    Public Body As List(Of Stmt), ThenS As Stmt, ElseS As Stmt
End Class

Public Class Executor
    Private ReadOnly Ses As Session, Wr As TdsWriter
    Private ReadOnly Tr As New Translator
    Private doneTok As Integer = &HFD

    Public Sub New(session As Session)
        Ses = session : Wr = session.W
    End Sub

    Public Sub RunRpc(d As Byte())
        Dim r As New TdsReader(d, BitConverter.ToInt32(d, 0))
        Dim nameLen = r.U16(), proc As String
        proc = If(nameLen = &HFFFF, "#" & r.U16(), r.Ucs2(nameLen))
        r.U16()
        Dim values As New List(Of Object), names As New List(Of String)
        While r.Pos < d.Length
            names.Add(r.Ucs2(r.B())) : r.B()
            values.Add(r.ParamValue())
        End While
        ' Only sp_executesql, by name or by procedure id 10, runs here; any other procedure gets
        ' error 2812, where SQL Server would execute it.
        If proc <> "#10" AndAlso Not proc.ToLower().EndsWith("sp_executesql") Then
            Log(Ses.Id, "rpc " & proc)
            Wr.ErrorToken(2812, 16, "Could not find stored procedure '" & proc & "'.")
            Wr.Done(&HFE, 2, 0, 0) : Wr.Finish()
            Return
        End If
        ' Values are bound from index 2 on; the parameter definitions in values(1) are not read,
        ' so a parameter keeps the type of the value sent, not its declared type.
        For k = 2 To values.Count - 1
            Tr.Vars(names(k)) = values(k)
        Next
        RunBatch(CStr(values(0)), True)
    End Sub

    Public Sub RunBatch(sql As String, rpc As Boolean)
        Log(Ses.Id, If(rpc, "rpc ", "batch ") & Ses.CurrentDb & ": " & sql &
            If(Tr.Vars.Count > 0, " [" & String.Join(", ", Tr.Vars.Select(Function(v) v.Key & "=" & TdsWriter.ToText(v.Value))) & "]", ""))
        Dim startDb = Ses.CurrentDb, failed = False
        If rpc Then doneTok = &HFF
        Try
            Dim toks = Translator.Tokenize(sql), i = 0
            For Each st In ParseList(toks, i, False)
                Exec(st)
            Next
        Catch ex As Exception
            Dim e = ToSqlError(ex)
            Log(Ses.Id, "error " & e.Number & ": " & e.Message)
            Wr.ErrorToken(e.Number, e.Severity, e.Message)
            Wr.Done(doneTok, 2, 0, 0)
            failed = True
        End Try
        If rpc Then
            If Ses.CurrentDb <> startDb Then ChangeDb(startDb)
            If Not failed Then Wr.ReturnStatus(0)
            Wr.Done(&HFE, If(failed, 2, 0), 0, 0)
        End If
        Wr.Finish()
    End Sub

    Private Shared Function ToSqlError(ex As Exception) As SqlError
        If TypeOf ex Is SqlError Then Return CType(ex, SqlError)
        Dim m = ex.Message, my = TryCast(ex, MySqlException)
        If my Is Nothing Then Return New SqlError(50000, m)
        Dim g = Text.RegularExpressions.Regex.Match(m, "'(?:[^'.]*\.)?([^'.]*)'")
        Select Case my.Number
            Case 1146 : Return New SqlError(208, "Invalid object name '" & g.Groups(1).Value & "'.")
            Case 1054 : Return New SqlError(207, "Invalid column name '" & g.Groups(1).Value & "'.")
            Case 1064 : Return New SqlError(102, "Incorrect syntax: " & m, 15)
            Case Else : Return New SqlError(50000, m)
        End Select
    End Function

    ' ---- parsing: statements end at ';' or where the next statement begins ----
    Private Shared ReadOnly Starts As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "MERGE", "CREATE", "DROP", "ALTER", "TRUNCATE",
        "DECLARE", "SET", "USE", "IF", "BEGIN", "END", "ELSE", "EXEC", "EXECUTE", "PRINT",
        "WHILE", "RETURN", "COMMIT", "ROLLBACK"}

    Private Function ParseList(t As List(Of Tok), ByRef i As Integer, untilEnd As Boolean) As List(Of Stmt)
        Dim list As New List(Of Stmt)
        While i < t.Count
            If t(i).T = ";" Then
                i += 1
            ElseIf untilEnd AndAlso t(i).Kw("END") Then
                i += 1
                Return list
            Else
                list.Add(ParseOne(t, i))
            End If
        End While
        If untilEnd Then Throw New SqlError(102, "Incorrect syntax: BEGIN without END.", 15)
        Return list
    End Function

    Private Function ParseOne(t As List(Of Tok), ByRef i As Integer) As Stmt
        Dim s As New Stmt With {.Kind = t(i).T.ToUpperInvariant()}
        If t(i).K <> "w"c Then s.Kind = ""
        If s.Kind = "IF" Then
            i += 1
            s.Toks = Take(t, i, "IF")
            s.ThenS = ParseOne(t, i)
            If i < t.Count AndAlso t(i).Kw("ELSE") Then
                i += 1
                s.ElseS = ParseOne(t, i)
            End If
        ElseIf s.Kind = "BEGIN" AndAlso Not (i + 1 < t.Count AndAlso (t(i + 1).Kw("TRAN") OrElse t(i + 1).Kw("TRANSACTION"))) Then
            i += 1
            s.Kind = "BLOCK"
            s.Body = ParseList(t, i, True)
        Else
            Dim start = i
            i += 1
            s.Toks = t.GetRange(start, 1)
            s.Toks.AddRange(Take(t, i, s.Kind))
            If i < t.Count AndAlso t(i).T = ";" Then i += 1
        End If
        Return s
    End Function

    ' Tokens from i up to the end of the statement of the given kind.
    Private Function Take(t As List(Of Tok), ByRef i As Integer, kind As String) As List(Of Tok)
        Dim start = i, depth = 0, cases = 0
        While i < t.Count
            Dim x = t(i)
            If x.T = "(" Then
                depth += 1
            ElseIf x.T = ")" Then
                depth -= 1
            ElseIf depth = 0 AndAlso x.T = ";" Then
                Exit While
            ElseIf depth = 0 AndAlso x.K = "w"c Then
                Dim u = x.T.ToUpperInvariant(), prev = If(i > start, t(i - 1).T.ToUpperInvariant(), "")
                If u = "CASE" Then
                    cases += 1
                ElseIf u = "END" AndAlso cases > 0 Then
                    cases -= 1
                ElseIf Starts.Contains(u) AndAlso Not (u = "ELSE" AndAlso cases > 0) AndAlso prev <> "THEN" AndAlso
                       Not (u = "SET" AndAlso (kind = "UPDATE" OrElse kind = "MERGE")) AndAlso
                       Not (u = "SELECT" AndAlso (kind = "INSERT" OrElse kind = "WITH" OrElse prev = "UNION" OrElse prev = "ALL")) Then
                    Exit While
                End If
            End If
            i += 1
        End While
        Return t.GetRange(start, i - start)
    End Function

    ' ---- execution ----
    Private Sub Exec(s As Stmt)
        Dim t = s.Toks
        Select Case s.Kind
            Case "IF"
                If EvalBool(t) Then
                    Exec(s.ThenS)
                ElseIf s.ElseS IsNot Nothing Then
                    Exec(s.ElseS)
                End If
            Case "BLOCK"
                For Each c In s.Body : Exec(c) : Next
            Case "USE"
                ChangeDb(t(1).T)
                Wr.Done(doneTok, 0, 0, 0)
            Case "DECLARE"
                For Each part In Translator.SplitCommas(t.GetRange(1, t.Count - 1))
                    Dim k = 1
                    If part(k).Kw("AS") Then k += 1
                    Dim eq = part.FindIndex(Function(x) x.T = "=")
                    Dim typ = Translator.Emit(part.GetRange(k, If(eq < 0, part.Count, eq) - k)).ToUpperInvariant()
                    Tr.Types(part(0).T) = typ
                    Tr.Vars(part(0).T) = If(eq < 0, Nothing, Coerce(typ, Eval(part.GetRange(eq + 1, part.Count - eq - 1))))
                Next
            Case "SET"
                If t.Count > 3 AndAlso t(1).K = "v"c AndAlso t(2).T = "=" Then
                    Dim name = t(1).T
                    If Not Tr.Vars.ContainsKey(name) Then Throw Translator.Undeclared(name)
                    Tr.Vars(name) = Coerce(If(Tr.Types.ContainsKey(name), Tr.Types(name), ""), Eval(t.GetRange(3, t.Count - 3)))
                End If ' other SET options (DATEFORMAT, NOCOUNT, ...) are ignored
            Case "MERGE"
                Merge(t)
            ' PRINT sends no message to the client, unlike SQL Server, and a ROLLBACK undoes
            ' nothing.
            Case "BEGIN", "COMMIT", "ROLLBACK", "PRINT"
                ' no transactions here
            Case Else
                Run(Tr.Translate(t), s.Kind)
        End Select
    End Sub

    Private Sub ChangeDb(name As String)
        Try
            Ses.Db.ChangeDatabase(name)
        Catch ex As MySqlException
            Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        End Try
        Wr.EnvChange(1, name, Ses.CurrentDb)
        Ses.CurrentDb = name
    End Sub

    Private Shared Function Coerce(type As String, v As Object) As Object
        If v Is Nothing OrElse type = "" Then Return v
        If type.Contains("CHAR") Then
            Dim str = TdsWriter.ToText(v), m = Text.RegularExpressions.Regex.Match(type, "\((\d+)\)")
            If m.Success AndAlso str.Length > CInt(m.Groups(1).Value) Then str = str.Substring(0, CInt(m.Groups(1).Value))
            Return str
        End If
        ' An INT variable is held as 64 bits with no range check, and CLng rounds halves to even
        ' (3.5 gives 4) where SQL Server truncates to 3.
        If type.Contains("INT") Then Return CLng(v)
        Return v
    End Function

    Private Function Command(sql As String) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, Ses.Db)
        For Each v In Tr.Vars
            cmd.Parameters.AddWithValue(v.Key, If(v.Value, DBNull.Value))
        Next
        Return cmd
    End Function

    Private Function Eval(expr As List(Of Tok)) As Object
        Using cmd = Command("SELECT " & Tr.Translate(expr))
            Dim v = cmd.ExecuteScalar()
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Using
    End Function

    Private Function EvalBool(cond As List(Of Tok)) As Boolean
        Using cmd = Command("SELECT CASE WHEN " & Tr.Translate(cond) & " THEN 1 ELSE 0 END")
            Return CInt(cmd.ExecuteScalar()) = 1
        End Using
    End Function

    ' Runs one translated statement; a result set goes to the client as it is read.
    Private Sub Run(sql As String, kind As String)
        Dim codes As New Dictionary(Of String, Integer) From {{"INSERT", &HC3}, {"DELETE", &HC4}, {"UPDATE", &HC5}, {"CREATE", &HC6}}
        Using cmd = Command(sql), rd = cmd.ExecuteReader()
            If rd.FieldCount > 0 Then
                Dim cols = Columns(rd), vals(rd.FieldCount - 1) As Object, n = 0L
                Wr.ColMetadata(cols)
                While rd.Read()
                    rd.GetValues(vals)
                    Wr.Row(cols, vals)
                    n += 1
                End While
                Wr.Done(doneTok, &H10, &HC1, n)
            Else
                rd.Close()
                Dim code = If(codes.ContainsKey(kind), codes(kind), 0)
                Wr.Done(doneTok, If(code >= &HC3 AndAlso code <= &HC5, &H10, 0), code, Math.Max(0, rd.RecordsAffected))
            End If
        End Using
    End Sub

    Private Shared Function Columns(rd As MySqlDataReader) As List(Of TdsWriter.Col)
        Dim cols As New List(Of TdsWriter.Col)
        For Each row As DataRow In rd.GetSchemaTable().Rows
            Dim c As New TdsWriter.Col With {.Name = CStr(row("ColumnName")), .Kind = "S"c}
            Dim size = If(IsDBNull(row("ColumnSize")), 0, CInt(row("ColumnSize")))
            Select Case CType(row("DataType"), Type).Name
                Case "Boolean" : c.Kind = "T"c
                Case "Byte" : c.Kind = "I"c : c.Size = 1
                Case "SByte", "Int16" : c.Kind = "I"c : c.Size = 2
                Case "UInt16", "Int32" : c.Kind = "I"c : c.Size = 4
                Case "UInt32", "Int64" : c.Kind = "I"c : c.Size = 8
                Case "Single", "Double" : c.Kind = "F"c
                Case "DateTime" : c.Kind = "D"c
                Case "Decimal", "UInt64"
                    c.Kind = "M"c
                    c.Prec = If(IsDBNull(row("NumericPrecision")), 38, Math.Max(1, Math.Min(38, CInt(row("NumericPrecision")))))
                    c.Scale = If(IsDBNull(row("NumericScale")), 0, Math.Min(c.Prec, CInt(row("NumericScale"))))
                Case "Byte[]" : c.Kind = "Y"c : c.Size = If(size > 0 AndAlso size <= 8000, size, 0)
                Case Else : c.Size = If(size > 0 AndAlso size <= 4000, size, 0)
            End Select
            cols.Add(c)
        Next
        Return cols
    End Function

    ' MERGE target USING (SELECT expr AS col, ...) AS src ON cond WHEN MATCHED THEN UPDATE SET ...
    ' WHEN NOT MATCHED THEN INSERT (...) VALUES (...): update when a matching row exists, else insert.
    Private Sub Merge(t As List(Of Tok))
        Dim at = Function(word As String) t.FindIndex(Function(x) x.Kw(word))
        Dim first = If(t(1).Kw("INTO"), 2, 1), usingAt = at("USING")
        Dim target = t.GetRange(first, usingAt - first), nameLen = 1
        While nameLen < target.Count AndAlso (target(nameLen).T = "." OrElse target(nameLen - 1).T = ".")
            nameLen += 1
        End While
        Dim close = Translator.Match(t, usingAt + 1), srcAt = close + 1
        If t(srcAt).Kw("AS") Then srcAt += 1
        Dim src = t(srcAt).T, onAt = at("ON")
        Dim whens = Enumerable.Range(0, t.Count).Where(Function(k) t(k).Kw("WHEN")).Concat({t.Count}).ToList()
        Dim cond = t.GetRange(onAt + 1, whens(0) - onAt - 1)
        ' Source columns become their expressions wherever src.col is used.
        Dim exprs As New Dictionary(Of String, List(Of Tok))(StringComparer.OrdinalIgnoreCase)
        For Each part In Translator.SplitCommas(t.GetRange(usingAt + 3, close - usingAt - 3))
            Dim e = part.GetRange(0, part.Count - 1)
            If e.Count > 1 AndAlso e(e.Count - 1).Kw("AS") Then e.RemoveAt(e.Count - 1)
            exprs(part(part.Count - 1).T) = e
        Next
        Dim subst = Function(l As List(Of Tok)) Tr.Translate(Translator.Substitute(l, src, exprs))
        Dim setPart As List(Of Tok) = Nothing, insPart As List(Of Tok) = Nothing
        For k = 0 To whens.Count - 2
            Dim clause = t.GetRange(whens(k), whens(k + 1) - whens(k))
            Dim thenAt = clause.FindIndex(Function(x) x.Kw("THEN"))
            ' Only UPDATE under WHEN MATCHED and INSERT under WHEN NOT MATCHED are taken; a DELETE
            ' action or an AND condition after WHEN is not applied, unlike SQL Server.
            If clause(1).Kw("MATCHED") AndAlso clause(thenAt + 1).Kw("UPDATE") Then setPart = clause.GetRange(thenAt + 3, clause.Count - thenAt - 3)
            If clause(1).Kw("NOT") AndAlso clause(thenAt + 1).Kw("INSERT") Then insPart = clause.GetRange(thenAt + 2, clause.Count - thenAt - 2)
        Next
        Dim where = " WHERE " & subst(cond), from = Tr.Translate(target)
        Dim found As Long
        ' One count decides for the whole target: any match updates every matching row, and no
        ' match inserts one row, where SQL Server decides per source row.
        Using cmd = Command("SELECT COUNT(*) FROM " & from & where)
            found = CLng(cmd.ExecuteScalar())
        End Using
        Dim sql As String = Nothing
        If found > 0 AndAlso setPart IsNot Nothing Then sql = "UPDATE " & from & " SET " & subst(setPart) & where
        If found = 0 AndAlso insPart IsNot Nothing Then sql = "INSERT INTO " & Tr.Translate(target.GetRange(0, nameLen)) & " " & subst(insPart)
        Dim n = 0
        If sql IsNot Nothing Then
            Using cmd = Command(sql)
                n = cmd.ExecuteNonQuery()
            End Using
        End If
        Wr.Done(doneTok, &H10, &H117, n)
    End Sub
End Class
