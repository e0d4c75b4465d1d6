' Stand-in for Microsoft's SQLCMD.EXE command-line tool, for 014_RalmeRel (README: "Stand-ins in stubs/").
' Runs the batches of an input file (separated by GO lines) against a server through
' System.Data.SqlClient and prints their messages, result sets, row counts and errors.
'
'   SQLCMD.EXE -S"server" -d"database" [-E | -U user -P password] -i"file"
'
' Mono's SqlClient has no Windows authentication, so -E logs in as the SQL login "sqlcmd"
' (the SQL Server stand-in accepts any login).
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions

Module Program

    Function Main(args As String()) As Integer
        Dim opts As New Dictionary(Of String, String)
        For i As Integer = 0 To args.Length - 1
            If args(i).StartsWith("-") AndAlso args(i).Length >= 2 Then
                Dim key As String = args(i).Substring(1, 1)
                Dim value As String = args(i).Substring(2)
                If value = "" AndAlso key <> "E" AndAlso i + 1 < args.Length Then i += 1 : value = args(i)
                opts(key) = value.Trim(""""c)
            End If
        Next
        If Not opts.ContainsKey("S") OrElse Not opts.ContainsKey("i") Then
            Console.WriteLine("usage: SQLCMD.EXE -S server -d database [-E | -U user -P password] -i file")
            Return 1
        End If
        ' Without -P a password of sqlcmd is sent, whereas SQLCMD.EXE asks for a password when -U
        ' is given without -P.
        Dim csb As New SqlConnectionStringBuilder With {.DataSource = opts("S"), .UserID = If(opts.ContainsKey("U"), opts("U"), "sqlcmd"), .Password = If(opts.ContainsKey("P"), opts("P"), "sqlcmd")}
        If opts.ContainsKey("d") Then csb.InitialCatalog = opts("d")
        Dim script As String
        Try
            script = File.ReadAllText(opts("i"))
        Catch ex As Exception
            Console.WriteLine("Sqlcmd: '" & opts("i") & "': Invalid filename.")
            Return 1
        End Try
        Dim exitCode As Integer = 0
        Try
            Using cn As New SqlConnection(csb.ConnectionString)
                AddHandler cn.InfoMessage, Sub(s, e)
                                               For Each info As SqlError In e.Errors
                                                   Console.WriteLine(info.Message)
                                               Next
                                           End Sub
                cn.Open()
                ' Only a bare GO line separates batches here, whereas SQLCMD.EXE also accepts a
                ' repeat count after GO, such as GO 5.
                For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If batch.Trim = "" Then Continue For
                    Try
                        RunBatch(cn, batch)
                    Catch ex As SqlException
                        For Each er As SqlError In ex.Errors
                            If er.Class <= 10 Then Console.WriteLine(er.Message) : Continue For
                            Console.WriteLine("Msg " & er.Number & ", Level " & er.Class & ", State " & er.State & ", Server " & er.Server & ", Line " & er.LineNumber)
                            Console.WriteLine(er.Message)
                        Next
                        exitCode = 1
                    End Try
                Next
            End Using
        Catch ex As Exception
            Console.WriteLine("Sqlcmd: Error: " & ex.Message)
            Return 1
        End Try
        Return exitCode
    End Function

    Private Sub RunBatch(cn As SqlConnection, batch As String)
        Using cmd As New SqlCommand(batch, cn)
            cmd.CommandTimeout = 0
            AddHandler cmd.StatementCompleted, Sub(s, e) Console.WriteLine("(" & e.RecordCount & " row" & If(e.RecordCount = 1, "", "s") & " affected)" & Environment.NewLine)
            Using rdr As SqlDataReader = cmd.ExecuteReader()
                Do
                    If rdr.FieldCount > 0 Then
                        Dim names = Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr.GetName(i)).ToList()
                        Console.WriteLine(String.Join(" ", names))
                        ' Columns are joined by single spaces and each dash rule is as long as its
                        ' column name, whereas SQLCMD.EXE pads every column to its display width.
                        Console.WriteLine(String.Join(" ", names.Select(Function(n) New String("-"c, Math.Max(n.Length, 1)))))
                        While rdr.Read()
                            Console.WriteLine(String.Join(" ", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) If(rdr.IsDBNull(i), "NULL", rdr(i).ToString))))
                        End While
                        Console.WriteLine()
                    End If
                Loop While rdr.NextResult()
            End Using
        End Using
    End Sub

End Module
