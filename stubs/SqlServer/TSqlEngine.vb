' Part of the SQL Server stand-in (see Program.vb): runs T-SQL batches on SQLite.
' Control-of-flow (DECLARE, SET, IF, WHILE, BEGIN/END, cursors, EXEC, PRINT, stored procedures,
' logins, users and role members) is carried out here; every query and data statement is rewritten
' into SQLite's dialect (TOP, GETDATE, CONVERT, + on strings, dbo., [brackets], QUOTENAME, ...)
' and run by SQLite. What can't be run comes back as a SQL error.
Imports System.Data.SQLite
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Friend Enum ColumnKind
    Text
    Int
    Bit
    Float
    DateTime
End Enum

Friend Class SqlColumn
    Public Name As String
    Public Kind As ColumnKind
    Public Size As Integer
End Class

''' <summary>One answer of a statement: a result set, a row count, a message or an error.</summary>
Friend Class SqlResult
    Public Columns As List(Of SqlColumn)
    Public Rows As New List(Of Object())
    Public RowCount As Integer
    Public IsError As Boolean
    Public Number As Integer
    Public Message As String
End Class

''' <summary>A T-SQL error raised while running a batch.</summary>
Friend Class TSqlException
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(n As Integer, msg As String)
        MyBase.New(msg)
        Number = n
    End Sub
End Class

Friend Class Token
    Public Text As String
    Public Kind As Char         'W word, S string, Q quoted name, N number, X hex, P punctuation
    Public Space As Boolean
    Public Function U() As String
        Return Text.ToUpperInvariant()
    End Function
End Class

Friend Class Stmt
    Public Kind As String
    Public Toks As New List(Of Token)
    Public Items As New List(Of Stmt)
    Public Body As Stmt
    Public ElseBody As Stmt
    Public Name As String
    Public Names As New List(Of String)
    Public Args As New List(Of List(Of Token))
End Class

Friend Class TSqlEngine
    Private ReadOnly cn As SQLiteConnection
    Private ReadOnly dbName As String
    Private ReadOnly cursors As New Dictionary(Of String, Cursor)(StringComparer.OrdinalIgnoreCase)
    Private fetchStatus As Integer = -1
    Private rowCount As Integer = 0
    Private Shared ReadOnly Keywords As New HashSet(Of String)({"SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "EXEC", "EXECUTE",
        "PRINT", "IF", "WHILE", "BEGIN", "END", "ELSE", "OPEN", "CLOSE", "DEALLOCATE", "FETCH", "DBCC", "CREATE", "ALTER", "DROP", "TRUNCATE", "USE", "RETURN"})

    Private Class Cursor
        Public Query As Stmt
        Public Rows As List(Of Object())
        Public Pos As Integer
    End Class

    ''' <summary>A variable scope: the batch's or a procedure's.</summary>
    Private Class Scope
        Public Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Results As New List(Of SqlResult)
        Public Returned As Boolean
    End Class

    Public Sub New(file As String, database As String)
        dbName = database
        cn = New SQLiteConnection("Data Source=" & file & ";BusyTimeout=30000;")
        cn.Open()
        Execute("PRAGMA journal_mode=WAL")
        For Each sql As String In {
                "CREATE TABLE IF NOT EXISTS standin_logins (name TEXT PRIMARY KEY COLLATE NOCASE, sid BLOB)",
                "CREATE TABLE IF NOT EXISTS standin_users (name TEXT PRIMARY KEY COLLATE NOCASE, login TEXT COLLATE NOCASE)",
                "CREATE TABLE IF NOT EXISTS standin_rolemembers (role TEXT COLLATE NOCASE, member TEXT COLLATE NOCASE, PRIMARY KEY (role, member))",
                "CREATE TABLE IF NOT EXISTS standin_procedures (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)",
                "CREATE TABLE IF NOT EXISTS standin_windows_accounts (sid BLOB PRIMARY KEY, name TEXT)",
                "CREATE TEMP VIEW sysdatabases AS SELECT '" & dbName.Replace("'", "''") & "' AS name",
                "CREATE TEMP VIEW information_schema_tables AS SELECT '" & dbName.Replace("'", "''") & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%' AND name NOT LIKE 'standin%'"}
            Execute(sql)
        Next
    End Sub

    Public Sub Close()
        cn.Close()
    End Sub

    Friend Sub Execute(sql As String)
        Using cmd As New SQLiteCommand(sql, cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

#Region "Batches and procedures"

    ''' <summary>Runs a batch; vars holds the parameters of a parameterised command.</summary>
    Public Function Run(sql As String, vars As Dictionary(Of String, Object)) As List(Of SqlResult)
        Dim scope As New Scope
        If vars IsNot Nothing Then
            For Each kv In vars
                scope.Vars(kv.Key) = kv.Value
            Next
        End If
        RunIn(sql, scope)
        Return scope.Results
    End Function

    Private Sub RunIn(sql As String, scope As Scope)
        ' The first error ends the rest of the batch, and later statements do not run. SQL Server
        ' instead goes on with the next statement after errors that end only the statement, such
        ' as a constraint violation.
        Try
            For Each s As Stmt In Parse(Tokenize(sql))
                If scope.Returned Then Exit For
                Exec(s, scope)
            Next
        Catch ex As TSqlException
            scope.Results.Add(New SqlResult With {.IsError = True, .Number = ex.Number, .Message = ex.Message})
        Catch ex As SQLiteException
            ' SQLite errors are reported with number 50000 and SQLite's own text. SQL Server would
            ' give its own error number and message for the same failure.
            scope.Results.Add(New SqlResult With {.IsError = True, .Number = 50000, .Message = ex.Message.Replace(vbCr, " ").Replace(vbLf, " ")})
        Catch ex As Exception
            scope.Results.Add(New SqlResult With {.IsError = True, .Number = 50000, .Message = ex.Message})
        End Try
    End Sub

    ''' <summary>Runs a system or stored procedure with its (name, value) parameters.</summary>
    Public Function CallProcedure(name As String, params As List(Of KeyValuePair(Of String, Object))) As List(Of SqlResult)
        Dim scope As New Scope
        Try
            CallIn(name, params, scope)
        Catch ex As TSqlException
            scope.Results.Add(New SqlResult With {.IsError = True, .Number = ex.Number, .Message = ex.Message})
        Catch ex As Exception
            scope.Results.Add(New SqlResult With {.IsError = True, .Number = 50000, .Message = ex.Message})
        End Try
        Return scope.Results
    End Function

    Private Sub CallIn(name As String, params As List(Of KeyValuePair(Of String, Object)), caller As Scope)
        name = name.Split("."c).Last().Trim("["c, "]"c)
        Dim arg = Function(i As Integer, pname As String) As Object
                      Dim named = params.Where(Function(p) p.Key IsNot Nothing AndAlso p.Key.Equals(pname, StringComparison.OrdinalIgnoreCase)).ToList()
                      If named.Count > 0 Then Return named(0).Value
                      If i < params.Count AndAlso String.IsNullOrEmpty(params(i).Key) Then Return params(i).Value
                      Return Nothing
                  End Function
        Select Case name.ToLowerInvariant()
            Case "sp_executesql"
                Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' Only the first value (the statement) is read; the second, the parameter
                ' definition string, is skipped and never checked. Values are bound by their names
                ' alone, so their declared types are not applied as SQL Server would apply them.
                For Each p In params.Skip(2)
                    vars(p.Key) = p.Value
                Next
                caller.Results.AddRange(Run(CStr(params(0).Value), vars))
            Case "sp_addrolemember"
                Dim role As String = CStr(arg(0, "@rolename"))
                Dim member As String = CStr(arg(1, "@membername"))
                If Scalar("SELECT COUNT(*) FROM standin_users WHERE name = @n", member) = 0 Then Throw New TSqlException(15410, "User or role '" & member & "' does not exist in this database.")
                ' The role name is not checked here. Any name is stored as a role, whereas SQL
                ' Server raises an error when the role does not exist in the database.
                Using cmd As New SQLiteCommand("INSERT OR IGNORE INTO standin_rolemembers (role, member) VALUES (@r, @m)", cn)
                    cmd.Parameters.AddWithValue("@r", role)
                    cmd.Parameters.AddWithValue("@m", member)
                    cmd.ExecuteNonQuery()
                End Using
            Case "sp_change_users_login"
                Dim action As String = CStr(arg(0, "@Action"))
                Dim user As String = CStr(arg(1, "@UserNamePattern"))
                Select Case action.ToLowerInvariant()
                    Case "auto_fix"
                        If Scalar("SELECT COUNT(*) FROM standin_users WHERE name = @n", user) = 0 Then Throw New TSqlException(15291, "Terminating this procedure. The User name '" & user & "' is absent or invalid.")
                        If Scalar("SELECT COUNT(*) FROM standin_logins WHERE name = @n", user) = 0 Then Throw New TSqlException(15291, "Terminating this procedure. The Login name '" & user & "' is absent or invalid.")
                        Dim fixedCount As Integer = Scalar("SELECT COUNT(*) FROM standin_users WHERE name = @n AND (login IS NULL OR login <> name)", user)
                        Using cmd As New SQLiteCommand("UPDATE standin_users SET login = name WHERE name = @n", cn)
                            cmd.Parameters.AddWithValue("@n", user)
                            cmd.ExecuteNonQuery()
                        End Using
                        caller.Results.Add(New SqlResult With {.Message = "The number of orphaned users fixed by updating users was " & fixedCount & "."})
                    Case "report"
                        ' The report lists only a UserName column. SQL Server's
                        ' sp_change_users_login 'Report' also returns a UserSID column.
                        Dim r As New SqlResult With {.Columns = New List(Of SqlColumn) From {New SqlColumn With {.Name = "UserName", .Kind = ColumnKind.Text, .Size = 128}}}
                        Using cmd As New SQLiteCommand("SELECT name FROM standin_users WHERE login IS NULL OR login NOT IN (SELECT name FROM standin_logins)", cn)
                            Using rdr = cmd.ExecuteReader()
                                While rdr.Read()
                                    r.Rows.Add(New Object() {rdr(0)})
                                End While
                            End Using
                        End Using
                        caller.Results.Add(r)
                    Case Else
                        Throw New TSqlException(15600, "An invalid parameter or option was specified for procedure 'sys.sp_change_users_login'.")
                End Select
            Case Else
                Dim proc As Object()
                Using cmd As New SQLiteCommand("SELECT params, body FROM standin_procedures WHERE name = @n", cn)
                    cmd.Parameters.AddWithValue("@n", name)
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then Throw New TSqlException(2812, "Could not find stored procedure '" & name & "'.")
                        proc = {rdr(0), rdr(1)}
                    End Using
                End Using
                ' Declared parameters: "@a int, @b varchar(10) = 'x'"; the caller's values by name or position.
                Dim scope As New Scope
                Dim decl As List(Of List(Of Token)) = SplitTop(Tokenize(CStr(proc(0))), ",")
                For i As Integer = 0 To decl.Count - 1
                    If decl(i).Count = 0 Then Continue For
                    Dim pname As String = decl(i)(0).Text
                    Dim eq As Integer = decl(i).FindIndex(Function(t) t.Text = "=")
                    Dim value As Object = arg(i, pname)
                    ' A missing parameter without a default becomes NULL, and a named argument
                    ' that matches no declared parameter is ignored. SQL Server raises an error in
                    ' both cases. Declared types and OUTPUT are not applied.
                    If value Is Nothing Then value = If(eq >= 0, Eval(decl(i).Skip(eq + 1).ToList(), scope), CObj(DBNull.Value))
                    scope.Vars(pname) = value
                Next
                RunIn(CStr(proc(1)), scope)
                caller.Results.AddRange(scope.Results)
        End Select
    End Sub

    Private Function Scalar(sql As String, value As Object) As Long
        Using cmd As New SQLiteCommand(sql, cn)
            cmd.Parameters.AddWithValue("@n", value)
            Return Convert.ToInt64(cmd.ExecuteScalar())
        End Using
    End Function

#End Region

#Region "Tokens and statements"

    Friend Shared Function Tokenize(sql As String) As List(Of Token)
        Dim list As New List(Of Token)
        Dim i As Integer = 0
        Dim space As Boolean = False
        While i < sql.Length
            Dim c As Char = sql(i)
            Dim start As Integer = i
            If Char.IsWhiteSpace(c) Then
                space = True : i += 1 : Continue While
            ElseIf c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                While i < sql.Length AndAlso sql(i) <> vbLf : i += 1 : End While
                space = True : Continue While
            ElseIf c = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                Dim e As Integer = sql.IndexOf("*/", i + 2)
                i = If(e < 0, sql.Length, e + 2)
                space = True : Continue While
            End If
            Dim t As New Token With {.Space = space}
            space = False
            If c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder("'")
                i += 1
                While i < sql.Length
                    If sql(i) = "'"c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = "'"c Then
                            sb.Append("''") : i += 2 : Continue While
                        End If
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                If i >= sql.Length Then Throw New TSqlException(105, "Unclosed quotation mark after the character string '" & sb.ToString.Substring(1) & "'.")
                i += 1
                t.Kind = "S"c : t.Text = sb.Append("'").ToString
            ElseIf c = "["c OrElse c = """"c Then
                Dim close As Char = If(c = "["c, "]"c, """"c)
                Dim sb As New StringBuilder
                i += 1
                While i < sql.Length
                    If sql(i) = close Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                            sb.Append(close) : i += 2 : Continue While
                        End If
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1
                t.Kind = "Q"c : t.Text = """" & sb.ToString.Replace("""", """""") & """"
            ElseIf c = "0"c AndAlso i + 1 < sql.Length AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                i += 2
                While i < sql.Length AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                t.Kind = "X"c : t.Text = "X'" & sql.Substring(start + 2, i - start - 2) & "'"
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < sql.Length AndAlso Char.IsDigit(sql(i + 1))) Then
                While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                If i < sql.Length AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) Then
                    i += 1
                    If i < sql.Length AndAlso (sql(i) = "+"c OrElse sql(i) = "-"c) Then i += 1
                    While i < sql.Length AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                End If
                t.Kind = "N"c : t.Text = sql.Substring(start, i - start)
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".IndexOf(sql(i)) >= 0) : i += 1 : End While
                t.Kind = "W"c : t.Text = sql.Substring(start, i - start)
            Else
                Dim two As String = If(i + 1 < sql.Length, sql.Substring(i, 2), "")
                If two = ">=" OrElse two = "<=" OrElse two = "<>" OrElse two = "!=" OrElse two = "||" Then
                    i += 2 : t.Text = two
                Else
                    i += 1 : t.Text = c
                End If
                t.Kind = "P"c
            End If
            list.Add(t)
        End While
        Return list
    End Function

    Private toks As List(Of Token)
    Private pos As Integer

    Private Function Parse(tokens As List(Of Token)) As List(Of Stmt)
        Dim saveToks = toks, savePos = pos
        toks = tokens : pos = 0
        Dim list As New List(Of Stmt)
        Try
            While SkipSemicolons()
                list.Add(ParseStmt())
            End While
        Finally
            toks = saveToks : pos = savePos
        End Try
        Return list
    End Function

    Private Function SkipSemicolons() As Boolean
        While pos < toks.Count AndAlso toks(pos).Text = ";" : pos += 1 : End While
        Return pos < toks.Count
    End Function

    Private Function Up(offset As Integer) As String
        Return If(pos + offset < toks.Count, toks(pos + offset).U(), "")
    End Function

    Private Function ParseStmt() As Stmt
        SkipSemicolons()
        Dim s As New Stmt
        Select Case Up(0)
            Case "BEGIN"
                If Up(1) = "TRAN" OrElse Up(1) = "TRANSACTION" OrElse Up(1) = "TRY" OrElse Up(1) = "CATCH" Then
                    ' BEGIN TRAN and BEGIN TRY/CATCH only skip their two tokens. No transaction is
                    ' started and no error is caught, unlike SQL Server.
                    pos += 2 : s.Kind = "NOOP" : Return s
                End If
                pos += 1
                s.Kind = "BLOCK"
                While SkipSemicolons() AndAlso Up(0) <> "END"
                    s.Items.Add(ParseStmt())
                End While
                If pos >= toks.Count Then Throw New TSqlException(102, "Incorrect syntax near the end of the batch: END expected.")
                pos += 1
            Case "IF", "WHILE"
                s.Kind = Up(0)
                s.Toks = TakeStatement(True)
                s.Toks.RemoveAt(0)
                s.Body = ParseStmt()
                If s.Kind = "IF" AndAlso SkipSemicolons() AndAlso Up(0) = "ELSE" Then
                    pos += 1
                    s.ElseBody = ParseStmt()
                End If
            Case "DECLARE"
                If Up(2) = "CURSOR" Then
                    s.Kind = "CURSOR" : s.Name = toks(pos + 1).Text
                    While pos < toks.Count AndAlso Up(0) <> "FOR" : pos += 1 : End While
                    pos += 1
                    s.Body = ParseStmt()
                Else
                    s.Kind = "DECLARE"
                    s.Args = SplitTop(TakeStatement(False).Skip(1).ToList(), ",")
                End If
            Case "SET"
                s.Toks = TakeStatement(False)
                If s.Toks.Count > 1 AndAlso s.Toks(1).Text.StartsWith("@") Then
                    s.Kind = "SET" : s.Name = s.Toks(1).Text
                    s.Toks = s.Toks.Skip(3).ToList()
                Else
                    ' SET options such as NOCOUNT or ANSI_NULLS are skipped without effect. SQL
                    ' Server applies them to the session.
                    s.Kind = "NOOP"
                End If
            Case "EXEC", "EXECUTE"
                If toks.Count > pos + 1 AndAlso toks(pos + 1).Text = "(" Then
                    s.Kind = "EXECSQL"
                    s.Toks = TakeStatement(False).Skip(1).ToList()
                Else
                    s.Kind = "EXEC"
                    Dim t As List(Of Token) = TakeStatement(False).Skip(1).ToList()
                    If t.Count > 1 AndAlso t(0).Text.StartsWith("@") AndAlso t(1).Text = "=" Then t = t.Skip(2).ToList()
                    Dim n As Integer = 1
                    While n + 1 < t.Count AndAlso t(n).Text = "." : n += 2 : End While
                    s.Name = String.Concat(t.Take(n).Select(Function(x) x.Text)).Replace("""", "")
                    s.Args = SplitTop(t.Skip(n).ToList(), ",")
                End If
            Case "PRINT"
                s.Kind = "PRINT" : s.Toks = TakeStatement(False).Skip(1).ToList()
            Case "OPEN", "CLOSE", "DEALLOCATE"
                s.Kind = Up(0) : s.Name = toks(pos + 1).Text : pos += 2
            Case "FETCH"
                s.Kind = "FETCH"
                Dim t As List(Of Token) = TakeStatement(False)
                Dim iFrom As Integer = t.FindIndex(Function(x) x.U() = "FROM")
                Dim iInto As Integer = t.FindIndex(Function(x) x.U() = "INTO")
                s.Name = t(iFrom + 1).Text
                s.Names = t.Skip(iInto + 1).Where(Function(x) x.Text <> ",").Select(Function(x) x.Text).ToList()
            Case "DBCC"
                s.Kind = "DBCC" : s.Name = Up(1)
                s.Toks = TakeStatement(False)
                Dim inner As List(Of Token) = s.Toks.Skip(3).Take(Math.Max(0, s.Toks.Count - 4)).ToList()
                s.Args = SplitTop(inner, ",")
            Case "ALTER"
                s.Toks = TakeStatement(False)
                If s.Toks.Count > 2 AndAlso s.Toks(1).U() = "INDEX" Then
                    Dim iOn As Integer = s.Toks.FindIndex(Function(x) x.U() = "ON")
                    Dim iEnd As Integer = s.Toks.FindIndex(Function(x) x.U() = "REBUILD" OrElse x.U() = "REORGANIZE")
                    s.Kind = "REINDEX"
                    s.Name = s.Toks(If(iEnd > 0, iEnd, s.Toks.Count) - 1).Text
                ElseIf s.Toks.Count > 2 AndAlso (s.Toks(1).U() = "PROCEDURE" OrElse s.Toks(1).U() = "PROC") Then
                    ProcDefinition(s)
                Else
                    s.Kind = "SQL"
                End If
            Case "CREATE"
                Select Case Up(1)
                    Case "LOGIN"
                        s.Kind = "CREATELOGIN" : s.Toks = TakeStatement(False) : s.Name = Unquote(s.Toks(2).Text)
                    Case "USER"
                        s.Kind = "CREATEUSER" : s.Toks = TakeStatement(False) : s.Name = Unquote(s.Toks(2).Text)
                        ' CREATE USER without a LOGIN clause leaves the user's login NULL. SQL
                        ' Server maps such a user to the login of the same name.
                        Dim iLogin As Integer = s.Toks.FindIndex(3, Function(x) x.U() = "LOGIN")
                        If iLogin > 0 AndAlso s.Toks(iLogin - 1).U() <> "WITHOUT" Then s.Names.Add(Unquote(s.Toks(iLogin + 1).Text))
                    Case "PROCEDURE", "PROC"
                        ' The procedure takes the rest of the batch, as in SQL Server. However,
                        ' this code does not require CREATE PROCEDURE to be the first statement of
                        ' the batch, which SQL Server does require.
                        s.Toks = toks.Skip(pos).ToList() : pos = toks.Count
                        ProcDefinition(s)
                    Case Else
                        s.Kind = "SQL" : s.Toks = TakeStatement(False)
                End Select
            Case "USE"
                ' USE only skips the database name. The connection stays on the same SQLite file,
                ' unlike SQL Server, which switches database.
                s.Kind = "NOOP" : pos += 2
            Case "RETURN"
                s.Kind = "RETURN" : pos += 1
            Case Else
                s.Kind = "SQL" : s.Toks = TakeStatement(False)
                If s.Toks.Count = 0 Then Throw New TSqlException(156, "Incorrect syntax near the keyword '" & toks(pos).Text & "'.")
        End Select
        Return s
    End Function

    ''' <summary>CREATE / ALTER PROCEDURE name [params] AS body: the rest of the batch.</summary>
    Private Sub ProcDefinition(s As Stmt)
        s.Kind = If(s.Toks(0).U() = "CREATE", "CREATEPROC", "ALTERPROC")
        Dim n As Integer = 3
        While n + 1 < s.Toks.Count AndAlso s.Toks(n).Text = "." : n += 2 : End While
        s.Name = Unquote(s.Toks(n - 1).Text)
        Dim iAs As Integer = s.Toks.FindIndex(n, Function(x) x.U() = "AS")
        If iAs < 0 Then Throw New TSqlException(102, "Incorrect syntax near '" & s.Name & "'.")
        Dim p As List(Of Token) = s.Toks.Skip(n).Take(iAs - n).ToList()
        If p.Count > 1 AndAlso p(0).Text = "(" AndAlso p.Last().Text = ")" Then p = p.Skip(1).Take(p.Count - 2).ToList()
        s.Names = New List(Of String) From {Join(p), Join(s.Toks.Skip(iAs + 1).ToList())}
    End Sub

    ''' <summary>
    ''' The tokens of one statement, from pos up to the next statement at the same level. A
    ''' condition (IF / WHILE) ends where its statement begins.
    ''' </summary>
    Private Function TakeStatement(condition As Boolean) As List(Of Token)
        Dim list As New List(Of Token)
        Dim depth As Integer = 0, caseDepth As Integer = 0
        Dim head As String = Up(0)
        Dim setSeen As Boolean = False
        While pos < toks.Count
            Dim t As Token = toks(pos)
            Dim u As String = t.U()
            If list.Count > 0 AndAlso depth = 0 Then
                If t.Text = ";" Then pos += 1 : Exit While
                If u = "CASE" Then caseDepth += 1
                If u = "END" AndAlso caseDepth > 0 Then
                    caseDepth -= 1
                ElseIf u = "ELSE" AndAlso caseDepth > 0 Then
                ElseIf Keywords.Contains(u) AndAlso t.Kind = "W"c Then
                    Dim prev As String = list.Last().U()
                    Dim belongs As Boolean = False
                    If Not condition Then
                        If u = "SELECT" Then belongs = head = "INSERT" OrElse prev = "UNION" OrElse prev = "ALL" OrElse prev = "EXCEPT" OrElse prev = "INTERSECT"
                        If u = "SET" AndAlso head = "UPDATE" AndAlso Not setSeen Then belongs = True : setSeen = True
                        If (head = "CREATE" OrElse head = "ALTER") AndAlso u <> "END" AndAlso u <> "ELSE" AndAlso list.Count < 3 Then belongs = True
                    End If
                    If Not belongs Then Exit While
                End If
            ElseIf depth = 0 AndAlso u = "CASE" Then
                caseDepth += 1
            End If
            If t.Text = "(" Then depth += 1
            If t.Text = ")" Then depth -= 1
            list.Add(t)
            pos += 1
        End While
        Return list
    End Function

    Private Shared Function SplitTop(list As List(Of Token), sep As String) As List(Of List(Of Token))
        Dim parts As New List(Of List(Of Token)) From {New List(Of Token)}
        Dim depth As Integer = 0
        For Each t As Token In list
            If t.Text = "(" Then depth += 1
            If t.Text = ")" Then depth -= 1
            If depth = 0 AndAlso t.Text = sep Then
                parts.Add(New List(Of Token))
            Else
                parts.Last().Add(t)
            End If
        Next
        If parts.Count = 1 AndAlso parts(0).Count = 0 Then parts.Clear()
        Return parts
    End Function

    Private Shared Function Join(list As IEnumerable(Of Token)) As String
        Dim sb As New StringBuilder
        For Each t As Token In list
            If sb.Length > 0 AndAlso t.Text <> "" AndAlso (t.Space OrElse IsWordChar(sb(sb.Length - 1)) AndAlso IsWordChar(t.Text(0))) Then sb.Append(" ")
            sb.Append(t.Text)
        Next
        Return sb.ToString
    End Function

    Private Shared Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse "_@#$'""".IndexOf(c) >= 0
    End Function

    Private Shared Function Unquote(s As String) As String
        Return If(s.StartsWith("""") AndAlso s.Length > 1, s.Substring(1, s.Length - 2).Replace("""""", """"), s)
    End Function

#End Region

#Region "Execution"

    Private Sub Exec(s As Stmt, scope As Scope)
        Select Case s.Kind
            Case "NOOP"
            Case "BLOCK"
                For Each item As Stmt In s.Items
                    If scope.Returned Then Exit For
                    Exec(item, scope)
                Next
            Case "IF"
                If Truth(s.Toks, scope) Then
                    Exec(s.Body, scope)
                ElseIf s.ElseBody IsNot Nothing Then
                    Exec(s.ElseBody, scope)
                End If
            Case "WHILE"
                Dim guard As Integer = 0
                While Not scope.Returned AndAlso Truth(s.Toks, scope)
                    Exec(s.Body, scope)
                    guard += 1
                    ' SQL Server sets no iteration limit on WHILE. Here, a loop that passes
                    ' 1000000 iterations ends the batch with error 50000.
                    If guard > 1000000 Then Throw New TSqlException(50000, "WHILE loop stopped after 1000000 iterations.")
                End While
            Case "DECLARE"
                For Each part As List(Of Token) In s.Args
                    Dim eq As Integer = part.FindIndex(Function(t) t.Text = "=")
                    ' The declared type is ignored, so a value is stored as given, with no
                    ' conversion or truncation. A repeated DECLARE of the same name just
                    ' overwrites the value. SQL Server converts to the declared type and raises an
                    ' error on a repeated declaration.
                    scope.Vars(part(0).Text) = If(eq > 0, Eval(part.Skip(eq + 1).ToList(), scope), CObj(DBNull.Value))
                Next
            Case "SET"
                If Not scope.Vars.ContainsKey(s.Name) Then Throw New TSqlException(137, "Must declare the scalar variable """ & s.Name & """.")
                scope.Vars(s.Name) = Eval(s.Toks, scope)
            Case "EXECSQL"
                Dim sql As Object = Eval(s.Toks, scope)
                Dim inner As New Scope
                RunIn(ToText(sql), inner)
                scope.Results.AddRange(inner.Results)
                If inner.Results.Any(Function(r) r.IsError) Then Throw New TSqlException(inner.Results.First(Function(r) r.IsError).Number, inner.Results.First(Function(r) r.IsError).Message)
            Case "EXEC"
                Dim params As New List(Of KeyValuePair(Of String, Object))
                For Each a As List(Of Token) In s.Args
                    If a.Count > 2 AndAlso a(0).Text.StartsWith("@") AndAlso a(1).Text = "=" Then
                        params.Add(New KeyValuePair(Of String, Object)(a(0).Text, Eval(a.Skip(2).ToList(), scope)))
                    Else
                        params.Add(New KeyValuePair(Of String, Object)(Nothing, Eval(a, scope)))
                    End If
                Next
                Dim inner As New Scope
                CallIn(s.Name, params, inner)
                scope.Results.AddRange(inner.Results)
                If inner.Results.Any(Function(r) r.IsError) Then Throw New TSqlException(inner.Results.First(Function(r) r.IsError).Number, inner.Results.First(Function(r) r.IsError).Message)
            Case "PRINT"
                scope.Results.Add(New SqlResult With {.Message = ToText(Eval(s.Toks, scope))})
            Case "CURSOR"
                cursors(s.Name) = New Cursor With {.Query = s.Body}
            Case "OPEN"
                Dim c As Cursor = GetCursor(s.Name)
                c.Rows = Query(c.Query.Toks, scope).Rows
                c.Pos = 0
            Case "FETCH"
                Dim c As Cursor = GetCursor(s.Name)
                If c.Rows IsNot Nothing AndAlso c.Pos < c.Rows.Count Then
                    For i As Integer = 0 To s.Names.Count - 1
                        scope.Vars(s.Names(i)) = c.Rows(c.Pos)(i)
                    Next
                    c.Pos += 1
                    fetchStatus = 0
                Else
                    ' FETCH on a cursor that is declared but not open, or that is closed, only
                    ' sets @@FETCH_STATUS to -1. SQL Server raises a "cursor is not open" error
                    ' instead.
                    fetchStatus = -1
                End If
            Case "CLOSE"
                GetCursor(s.Name).Rows = Nothing
            Case "DEALLOCATE"
                cursors.Remove(s.Name)
            Case "DBCC"
                ' Only SHRINKDATABASE (run as VACUUM) and DBREINDEX (run as REINDEX of the table)
                ' are accepted. Any extra DBREINDEX arguments, such as an index name or fill
                ' factor, are ignored.
                Select Case s.Name
                    Case "SHRINKDATABASE"
                        Execute("VACUUM")
                    Case "DBREINDEX"
                        Execute("REINDEX " & Unquote(ToText(Eval(s.Args(0), scope)).Split("."c).Last().Trim("["c, "]"c)).Insert(0, """") & """")
                    Case Else
                        Throw New TSqlException(2526, "Incorrect DBCC statement. Check the documentation for the correct DBCC syntax and options.")
                End Select
                scope.Results.Add(New SqlResult With {.Message = "DBCC execution completed. If DBCC printed error messages, contact your system administrator."})
            Case "REINDEX"
                Execute("REINDEX """ & Unquote(s.Name).Replace("""", """""") & """")
            Case "CREATELOGIN"
                If Scalar("SELECT COUNT(*) FROM standin_logins WHERE name = @n", s.Name) > 0 Then Throw New TSqlException(15025, "The server principal '" & s.Name & "' already exists.")
                Using cmd As New SQLiteCommand("INSERT INTO standin_logins (name, sid) VALUES (@n, (SELECT sid FROM standin_windows_accounts WHERE name = @n))", cn)
                    cmd.Parameters.AddWithValue("@n", s.Name)
                    cmd.ExecuteNonQuery()
                End Using
            Case "CREATEUSER"
                If Scalar("SELECT COUNT(*) FROM standin_users WHERE name = @n", s.Name) > 0 Then Throw New TSqlException(15023, "User, group, or role '" & s.Name & "' already exists in the current database.")
                Dim login As Object = If(s.Names.Count > 0, s.Names(0), Nothing)
                If login IsNot Nothing AndAlso Scalar("SELECT COUNT(*) FROM standin_logins WHERE name = @n", login) = 0 Then Throw New TSqlException(15007, "'" & login & "' is not a valid login or you do not have permission.")
                Using cmd As New SQLiteCommand("INSERT INTO standin_users (name, login) VALUES (@n, @l)", cn)
                    cmd.Parameters.AddWithValue("@n", s.Name)
                    cmd.Parameters.AddWithValue("@l", If(login, DBNull.Value))
                    cmd.ExecuteNonQuery()
                End Using
            Case "CREATEPROC", "ALTERPROC"
                If s.Kind = "CREATEPROC" AndAlso Scalar("SELECT COUNT(*) FROM standin_procedures WHERE name = @n", s.Name) > 0 Then Throw New TSqlException(2714, "There is already an object named '" & s.Name & "' in the database.")
                Using cmd As New SQLiteCommand("INSERT OR REPLACE INTO standin_procedures (name, params, body) VALUES (@n, @p, @b)", cn)
                    cmd.Parameters.AddWithValue("@n", s.Name)
                    cmd.Parameters.AddWithValue("@p", s.Names(0))
                    cmd.Parameters.AddWithValue("@b", s.Names(1))
                    cmd.ExecuteNonQuery()
                End Using
            Case "RETURN"
                scope.Returned = True
            Case Else
                Dim r As SqlResult = Query(s.Toks, scope)
                ' @@ROWCOUNT is set only by query and data statements and keeps its value across
                ' other statements and batches. In SQL Server, statements such as SET, PRINT and
                ' CLOSE also change it.
                If r.Columns Is Nothing Then rowCount = r.RowCount Else rowCount = r.Rows.Count
                scope.Results.Add(r)
        End Select
    End Sub

    Private Function GetCursor(name As String) As Cursor
        If Not cursors.ContainsKey(name) Then Throw New TSqlException(16916, "A cursor with the name '" & name & "' does not exist.")
        Return cursors(name)
    End Function

    Private Function Truth(cond As List(Of Token), scope As Scope) As Boolean
        Dim t As New List(Of Token) From {New Token With {.Text = "CASE", .Kind = "W"c}, New Token With {.Text = "WHEN", .Kind = "W"c, .Space = True}}
        t.AddRange(cond)
        t.AddRange(Tokenize(" THEN 1 ELSE 0 END"))
        Return Convert.ToInt64(Eval(t, scope)) = 1
    End Function

    Private Function Eval(expr As List(Of Token), scope As Scope) As Object
        Dim t As New List(Of Token) From {New Token With {.Text = "SELECT", .Kind = "W"c}}
        t.AddRange(expr)
        Dim r As SqlResult = Query(t, scope)
        If r.Rows.Count = 0 Then Return DBNull.Value
        Return r.Rows(0)(0)
    End Function

    ''' <summary>Runs one query or data statement on SQLite.</summary>
    Private Function Query(stmt As List(Of Token), scope As Scope) As SqlResult
        Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim sql As String = Rewrite(stmt, scope, params)
        Using cmd As New SQLiteCommand(sql, cn)
            For Each kv In params
                cmd.Parameters.AddWithValue(kv.Key, ToSqlite(kv.Value))
            Next
            Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                Dim r As New SqlResult
                If rdr.FieldCount = 0 Then
                    r.RowCount = Math.Max(0, rdr.RecordsAffected)
                    Return r
                End If
                r.Columns = New List(Of SqlColumn)
                Dim decl As New List(Of String)
                For i As Integer = 0 To rdr.FieldCount - 1
                    r.Columns.Add(New SqlColumn With {.Name = rdr.GetName(i)})
                    Dim d As String = ""
                    Try
                        d = If(rdr.GetDataTypeName(i), "").ToUpperInvariant()
                    Catch ex As Exception
                    End Try
                    decl.Add(d)
                Next
                While rdr.Read()
                    Dim row(rdr.FieldCount - 1) As Object
                    For i As Integer = 0 To rdr.FieldCount - 1
                        Try
                            row(i) = rdr.GetValue(i)
                        Catch ex As Exception
                            row(i) = rdr.GetString(i)
                        End Try
                    Next
                    r.Rows.Add(row)
                End While
                For i As Integer = 0 To r.Columns.Count - 1
                    Dim ci As Integer = i
                    Dim values = r.Rows.Select(Function(x) x(ci)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
                    Dim col As SqlColumn = r.Columns(i)
                    Dim d As String = decl(i)
                    If d.Contains("BIT") OrElse (values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is Boolean)) Then
                        col.Kind = ColumnKind.Bit
                    ElseIf d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.Contains("GUID") OrElse d.Contains("UNIQUE") Then
                        col.Kind = ColumnKind.Text
                    ElseIf d.Contains("DATE") OrElse d.Contains("TIME") OrElse (values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is DateTime)) Then
                        col.Kind = ColumnKind.DateTime
                    ElseIf (d.Contains("INT") OrElse d = "") AndAlso values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte) Then
                        col.Kind = ColumnKind.Int
                        col.Size = If(d.Contains("BIGINT") OrElse values.Any(Function(v) Convert.ToInt64(v) > Integer.MaxValue OrElse Convert.ToInt64(v) < Integer.MinValue), 8, 4)
                    ElseIf values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single) Then
                        col.Kind = ColumnKind.Float
                    End If
                    If col.Kind = ColumnKind.Text Then col.Size = If(values.Any(Function(v) ToText(v).Length > 4000), 8000, 4000)
                Next
                Return r
            End Using
        End Using
    End Function

#End Region

#Region "Rewriting T-SQL into SQLite"

    Private Function Rewrite(stmt As List(Of Token), scope As Scope, params As Dictionary(Of String, Object)) As String
        Dim output As New List(Of Token)
        Dim limits As New Dictionary(Of Integer, List(Of Token))
        Dim depth As Integer = 0
        Dim i As Integer = 0
        Dim emit = Sub(text As String, space As Boolean) output.Add(New Token With {.Text = text, .Space = space, .Kind = "W"c})
        While i < stmt.Count
            Dim t As Token = stmt(i)
            Dim u As String = t.U()
            Dim nextText As String = If(i + 1 < stmt.Count, stmt(i + 1).Text, "")
            If t.Text = "(" Then depth += 1
            If t.Text = ")" Then
                If limits.ContainsKey(depth) Then
                    emit(" LIMIT", True) : output.AddRange(limits(depth)) : limits.Remove(depth)
                End If
                depth -= 1
            End If
            If (t.Kind = "W"c AndAlso (u = "DBO" OrElse u = "MASTER") OrElse (t.Kind = "W"c OrElse t.Kind = "Q"c) AndAlso i + 2 < stmt.Count AndAlso stmt(i + 2).U() = "INFORMATION_SCHEMA") AndAlso nextText = "." AndAlso i + 2 < stmt.Count Then
                stmt(i + 2).Space = stmt(i + 2).Space OrElse t.Space
                i += 2 : Continue While
            ElseIf u = "INFORMATION_SCHEMA" AndAlso nextText = "." AndAlso i + 2 < stmt.Count AndAlso stmt(i + 2).U() = "TABLES" Then
                emit("information_schema_tables", t.Space) : i += 3 : Continue While
            ElseIf u = "SELECT" AndAlso (If(i + 1 < stmt.Count, stmt(i + 1).U(), "") = "TOP" OrElse (If(i + 1 < stmt.Count, stmt(i + 1).U(), "") = "DISTINCT" AndAlso If(i + 2 < stmt.Count, stmt(i + 2).U(), "") = "TOP")) Then
                output.Add(t)
                If stmt(i + 1).U() = "DISTINCT" Then output.Add(stmt(i + 1)) : i += 1
                i += 2
                Dim limit As New List(Of Token)
                If stmt(i).Text = "(" Then
                    Dim e As Integer = MatchParen(stmt, i)
                    limit = stmt.Skip(i).Take(e - i + 1).ToList()
                    i = e + 1
                Else
                    limit.Add(stmt(i)) : i += 1
                End If
                limits(depth) = Tokenize(" " & Rewrite(limit, scope, params))
                Continue While
            ElseIf t.Kind = "W"c AndAlso t.Text.StartsWith("@@") Then
                Dim value As Object
                Select Case u
                    Case "@@FETCH_STATUS" : value = fetchStatus
                    Case "@@ROWCOUNT" : value = rowCount
                    Case "@@VERSION" : value = "SQL Server stand-in (T-SQL on SQLite " & cn.ServerVersion & ")"
                    Case "@@SERVERNAME" : value = Environment.MachineName & "\STANDIN"
                    Case "@@MICROSOFTVERSION" : value = (12L << 24) + 2000
                    Case Else : Throw New TSqlException(195, "'" & t.Text & "' is not a recognized built-in function name.")
                End Select
                Dim pname As String = "@__" & t.Text.Substring(2)
                params(pname) = value
                emit(pname, t.Space)
            ElseIf t.Kind = "W"c AndAlso t.Text.StartsWith("@") Then
                If Not scope.Vars.ContainsKey(t.Text) Then Throw New TSqlException(137, "Must declare the scalar variable """ & t.Text & """.")
                params(t.Text) = scope.Vars(t.Text)
                emit(t.Text, t.Space)
            ElseIf t.Kind = "W"c AndAlso nextText = "(" AndAlso IsFunction(u) Then
                Dim e As Integer = MatchParen(stmt, i + 1)
                Dim args As List(Of List(Of Token)) = SplitTop(stmt.Skip(i + 2).Take(e - i - 2).ToList(), ",")
                Dim a = Function(n As Integer) Rewrite(args(n), scope, params)
                Dim text As String
                Select Case u
                    Case "GETDATE", "CURRENT_TIMESTAMP", "SYSDATETIME" : text = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
                    Case "GETUTCDATE", "SYSUTCDATETIME" : text = "strftime('%Y-%m-%d %H:%M:%f','now')"
                    Case "ISNULL" : text = "IFNULL(" & a(0) & ", " & a(1) & ")"
                    Case "LEN" : text = "LENGTH(RTRIM(" & a(0) & "))"
                    Case "POWER" : text = "pow(" & a(0) & ", " & a(1) & ")"
                    ' QUOTENAME here always uses brackets and accepts any length. SQL Server also
                    ' takes a quote character argument and returns NULL for input longer than 128
                    ' characters.
                    Case "QUOTENAME" : text = "('[' || REPLACE(" & a(0) & ", ']', ']]') || ']')"
                    Case "SUSER_SNAME" : text = "(SELECT name FROM standin_windows_accounts WHERE sid = " & a(0) & ")"
                    Case "SERVERPROPERTY"
                        Dim prop As String = ToText(Eval(args(0), scope)).ToLowerInvariant()
                        ' SERVERPROPERTY answers only these five properties, with fixed text. Any
                        ' other property gives NULL.
                        Dim value As Object = If(prop = "edition", "Stand-in Edition", If(prop = "productlevel", "RTM", If(prop = "productversion", "12.0.2000.8", If(prop = "servername", Environment.MachineName & "\STANDIN", If(prop = "instancename", "STANDIN", CObj(DBNull.Value))))))
                        params("@__prop" & params.Count) = value
                        text = "@__prop" & (params.Count - 1)
                    Case Else  'CONVERT(type, expr [, style])
                        Dim type As String = args(0)(0).U()
                        Dim typeLength As List(Of Token) = args(0).Where(Function(x) x.Kind = "N"c).ToList()
                        Dim style As String = If(args.Count > 2, args(2).Last().Text, "")
                        ' Only styles 20, 120 and 23 are honoured; any other style is ignored and
                        ' the value is simply cast. A CHAR type without a length is not cut to 30
                        ' characters, whereas SQL Server's CONVERT uses 30 as the default length.
                        If type.Contains("CHAR") AndAlso (style = "20" OrElse style = "120") Then
                            text = "strftime('%Y-%m-%d %H:%M:%S', " & a(1) & ")"
                        ElseIf type.Contains("CHAR") AndAlso (style = "23") Then
                            text = "date(" & a(1) & ")"
                        ElseIf type = "DATE" Then
                            text = "date(" & a(1) & ")"
                        ElseIf type.Contains("DATE") Then
                            text = "strftime('%Y-%m-%d %H:%M:%f', " & a(1) & ")"
                        Else
                            text = "CAST(" & a(1) & " AS " & Join(args(0)) & ")"
                        End If
                        If type.Contains("CHAR") AndAlso typeLength.Count > 0 Then text = "substr(" & text & ", 1, " & typeLength(0).Text & ")"
                End Select
                emit(text, t.Space)
                i = e + 1
                Continue While
            ElseIf t.Text = "+" AndAlso IsText(output.LastOrDefault(), scope, stmt, i - 1) OrElse t.Text = "+" AndAlso IsText(If(i + 1 < stmt.Count, stmt(i + 1), Nothing), scope, stmt, i + 1) Then
                emit("||", True)
            ElseIf u = "TRUNCATE" AndAlso nextText.ToUpperInvariant() = "TABLE" Then
                emit("DELETE FROM", t.Space) : i += 2 : Continue While
            ElseIf u = "WITH" AndAlso nextText = "(" AndAlso i + 2 < stmt.Count AndAlso stmt(i + 2).U() = "NOLOCK" Then
                i = MatchParen(stmt, i + 1) + 1 : Continue While
            Else
                output.Add(t)
            End If
            i += 1
        End While
        If limits.ContainsKey(0) Then
            emit(" LIMIT", True) : output.AddRange(limits(0))
        End If
        Return Join(output)
    End Function

    Private Shared Function IsFunction(u As String) As Boolean
        Return {"GETDATE", "CURRENT_TIMESTAMP", "SYSDATETIME", "GETUTCDATE", "SYSUTCDATETIME", "ISNULL", "LEN", "POWER", "QUOTENAME", "SUSER_SNAME", "SERVERPROPERTY", "CONVERT"}.Contains(u)
    End Function

    ''' <summary>A string literal, a text variable or a text function's result beside a + makes it concatenation.</summary>
    Private Shared Function IsText(t As Token, scope As Scope, stmt As List(Of Token), index As Integer) As Boolean
        If t Is Nothing Then Return False
        If t.Kind = "S"c Then Return True
        If t.Text.StartsWith("'") OrElse t.Text.StartsWith("('[") OrElse t.Text.StartsWith("strftime(") OrElse t.Text.StartsWith("substr(") OrElse t.Text.StartsWith("CAST(") AndAlso t.Text.ToUpperInvariant().Contains("CHAR") Then Return True
        If t.Kind = "W"c AndAlso t.Text.StartsWith("@") AndAlso Not t.Text.StartsWith("@@") AndAlso scope.Vars.ContainsKey(t.Text) Then Return TypeOf scope.Vars(t.Text) Is String
        Return False
    End Function

    Private Shared Function MatchParen(stmt As List(Of Token), open As Integer) As Integer
        Dim depth As Integer = 0
        For j As Integer = open To stmt.Count - 1
            If stmt(j).Text = "(" Then depth += 1
            If stmt(j).Text = ")" Then depth -= 1
            If depth = 0 Then Return j
        Next
        Throw New TSqlException(102, "Incorrect syntax: missing ')'.")
    End Function

#End Region

#Region "Values"

    Friend Shared Function ToDate(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CType(v, DateTime)
        Return DateTime.Parse(ToText(v), CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function ToText(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        If TypeOf v Is DateTime Then
            Dim d As DateTime = CType(v, DateTime)
            Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
        End If
        If TypeOf v Is Byte() Then Return "0x" & BitConverter.ToString(CType(v, Byte())).Replace("-", "")
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Parameter values as SQLite keeps them: dates as ISO text, flags as 0 / 1.</summary>
    Private Shared Function ToSqlite(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return ToText(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return v
    End Function

#End Region

End Class
