' Stand-in for Microsoft SQL Server (TDS over SQLite) for a machine without SQL Server.
' Runs the guestbook's T-SQL on SQLite (Mono.Data.Sqlite), one SQLite connection per TDS connection,
' after translating the little that SQLite does not take.
Class SqlResult
    Public Names As String()          ' column names when the statement returned a result set
    Public Rows As List(Of Object())
    Public Affected As Integer = -1
    Public ErrorText As String
    Public ErrorNumber As Integer
End Class

Class SqlBridge
    Implements IDisposable

    Private Const NowExpr As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
    ' String literals and comments are kept as they are; @names are lower-cased; GETDATE() becomes local time.
    Private Shared ReadOnly Tokens As New Regex("'(?:[^']|'')*'|--[^\n]*|@\w+|\bGETDATE\s*\(\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly InsertNoColumns As New Regex("^(\s*INSERT\s+(?:INTO\s+)?(\[[^\]]+\]|\w+))\s*VALUES\s*\(", RegexOptions.IgnoreCase)
    Private ReadOnly cn As SqliteConnection
    Private inTran As Boolean

    Sub New(dbFile As String)
        cn = New SqliteConnection("Data Source=" & dbFile & ";Version=3")
        cn.Open()
    End Sub

    ' Creates the database from the T-SQL schema script.
    Shared Sub CreateDatabase(dbFile As String, schemaFile As String)
        Dim sql = File.ReadAllText(schemaFile)
        sql = Regex.Replace(sql, "\w+\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY",
                            "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "^\s*GO\s*$", "", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Using b As New SqlBridge(dbFile)
            Dim err = b.Exec("BEGIN;" & vbLf & Translate(sql) & vbLf & ";COMMIT;")
            If err IsNot Nothing Then Throw New InvalidOperationException(err)
        End Using
    End Sub

    Shared Function Translate(sql As String) As String
        Return Tokens.Replace(sql, Function(m As Match)
                                       Dim s = m.Value
                                       If s.StartsWith("'") OrElse s.StartsWith("-") Then Return s
                                       If s.StartsWith("@") Then Return s.ToLowerInvariant()
                                       Return NowExpr
                                   End Function)
    End Function

    ' INSERT INTO t VALUES (...) that leaves out t's identity column gets the other columns as its column list.
    Private Function AddColumnList(sql As String) As String
        Dim m = InsertNoColumns.Match(sql)
        If Not m.Success Then Return sql
        Dim table = m.Groups(2).Value.Trim("["c, "]"c)
        Dim cols As New List(Of String), identity As String = Nothing
        Using cmd = cn.CreateCommand()
            cmd.CommandText = "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @t COLLATE NOCASE"
            cmd.Parameters.Add(New SqliteParameter("@t", table))
            Dim ddl = TryCast(cmd.ExecuteScalar(), String)
            If ddl Is Nothing OrElse ddl.IndexOf("AUTOINCREMENT", StringComparison.OrdinalIgnoreCase) < 0 Then Return sql
            cmd.CommandText = "PRAGMA table_info([" & table & "])"
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    If CLng(rd("pk")) > 0 AndAlso String.Equals(CStr(rd("type")), "INTEGER", StringComparison.OrdinalIgnoreCase) Then
                        identity = CStr(rd("name"))
                    Else
                        cols.Add("[" & CStr(rd("name")) & "]")
                    End If
                End While
            End Using
        End Using
        If identity Is Nothing OrElse CountValues(sql, m.Index + m.Length) <> cols.Count Then Return sql
        Dim head = m.Groups(1)
        Return sql.Substring(0, head.Index + head.Length) & " (" & String.Join(",", cols) & ")" & sql.Substring(head.Index + head.Length)
    End Function

    ' Number of top-level values in the list that starts after the "(" at position start.
    Private Shared Function CountValues(sql As String, start As Integer) As Integer
        Dim depth = 1, count = 1, quoted = False
        For i = start To sql.Length - 1
            Dim c = sql(i)
            If c = "'"c Then
                quoted = Not quoted
            ElseIf Not quoted Then
                If c = "("c Then depth += 1
                If c = ","c AndAlso depth = 1 Then count += 1
                If c = ")"c Then
                    depth -= 1
                    If depth = 0 Then Return count
                End If
            End If
        Next
        Return -1
    End Function

    Function Run(sql As String, params As List(Of KeyValuePair(Of String, Object))) As SqlResult
        Dim r As New SqlResult
        Try
            Using cmd = cn.CreateCommand()
                cmd.CommandText = AddColumnList(Translate(sql))
                If params IsNot Nothing Then
                    For Each p In params
                        Dim name = p.Key.ToLowerInvariant()
                        If Not name.StartsWith("@") Then name = "@" & name
                        cmd.Parameters.Add(New SqliteParameter(name, p.Value))
                    Next
                End If
                Using rd = cmd.ExecuteReader()
                    If rd.FieldCount > 0 Then
                        ReDim r.Names(rd.FieldCount - 1)
                        For i = 0 To rd.FieldCount - 1
                            r.Names(i) = rd.GetName(i)
                        Next
                        r.Rows = New List(Of Object())
                        While rd.Read()
                            Dim row(rd.FieldCount - 1) As Object
                            For i = 0 To row.Length - 1
                                Try
                                    row(i) = rd.GetValue(i)
                                Catch ex As FormatException  ' e.g. text in a DateTime column that does not parse
                                    row(i) = rd.GetString(i)
                                End Try
                            Next
                            r.Rows.Add(row)
                        End While
                    End If
                    ' Later result sets of a batch are stepped over and dropped, so a client only
                    ' ever gets the first one, unlike SQL Server, which returns each result set of
                    ' a batch in turn.
                    While rd.NextResult()
                    End While
                    r.Affected = rd.RecordsAffected
                End Using
            End Using
        Catch ex As Exception
            SetError(r, ex)
        End Try
        Return r
    End Function

    Private Shared Sub SetError(r As SqlResult, ex As Exception)
        Dim lines = ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        r.ErrorText = If(lines.Length > 0, lines(lines.Length - 1), ex.GetType().Name)
        r.ErrorNumber = 50000
        If r.ErrorText.Contains("no such table") Then r.ErrorNumber = 208
        If r.ErrorText.Contains("no such column") Then r.ErrorNumber = 207
        ' Any message naming a constraint gets 2627, the number SQL Server gives only to a PRIMARY
        ' KEY or UNIQUE violation; SQL Server reports a NULL in a NOT NULL column as 515 and a
        ' foreign key or check conflict as 547.
        If r.ErrorText.Contains("constraint") Then r.ErrorNumber = 2627
    End Sub

    ' Runs SQL that returns nothing; gives the error text, or Nothing when it worked.
    Function Exec(sql As String) As String
        Return Run(sql, Nothing).ErrorText
    End Function

    Function BeginTran() As String
        ' BEGIN IMMEDIATE takes SQLite's write lock on the whole database file, so while one
        ' connection holds a transaction, every other connection's writes are blocked; SQL Server
        ' locks rows and pages instead.
        Dim err = Exec("BEGIN IMMEDIATE")
        If err Is Nothing Then inTran = True
        Return err
    End Function

    Function EndTran(commit As Boolean) As String
        inTran = False
        Return Exec(If(commit, "COMMIT", "ROLLBACK"))
    End Function

    Sub Reset()
        If inTran Then EndTran(False)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Reset()
        cn.Close()
    End Sub
End Class
