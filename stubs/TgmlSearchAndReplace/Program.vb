Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Stand-in for TgmlSearchAndReplace.exe, the command-line tool that edits the graphics (.tgml) of an
''' EVBETIX server. The server can't be had: its graphics are the .tgml files under the folder named by
''' the environment variable TGML_SERVER_DIR (a subserver's under TGML_SERVER_DIR/subservers/NAME, read
''' only with /includeSubservers). It takes the arguments the GUI passes:
'''   /server:"host:port" /user:"u" /pass:"p" (/search:"s" /replace:"r" [/useregex] | /inputFile:FILE)
'''   /dryrun | /execute [/includeSubservers]
''' FILE holds pairs of lines, search then replace; a search line starting "regex:" is a regular
''' expression. DryRun reports the matches, Execute also changes the files; a log of each run is kept
''' in %APPDATA%\TgmlSearchAndReplace.
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        Dim a As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each arg As String In args
            Dim i As Integer = arg.IndexOf(":"c)
            If i < 0 Then a(arg.TrimStart("/"c)) = "" Else a(arg.Substring(1, i - 1)) = arg.Substring(i + 1)
        Next
        Dim execute As Boolean = a.ContainsKey("execute")
        If Not a.ContainsKey("server") OrElse Not a.ContainsKey("user") OrElse Not a.ContainsKey("pass") OrElse execute = a.ContainsKey("dryrun") Then
            Console.Error.WriteLine("Usage: TgmlSearchAndReplace /server:host:port /user:name /pass:password (/search:text /replace:text [/useregex] | /inputFile:file) (/dryrun | /execute) [/includeSubservers]")
            Return 1
        End If
        Dim root As String = Environment.GetEnvironmentVariable("TGML_SERVER_DIR")
        If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then
            Console.Error.WriteLine("Could not connect to server " & a("server"))
            Return 2
        End If

        ' Each replace: (search, replace, is regex)
        Dim replaces As New List(Of Tuple(Of String, String, Boolean))
        If a.ContainsKey("inputFile") Then
            Dim f As String = a("inputFile")
            If Not File.Exists(f) Then f = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f)
            Dim lines As String() = File.ReadAllLines(f, Text.Encoding.Default)
            For i As Integer = 0 To lines.Length - 2 Step 2
                Dim rx As Boolean = lines(i).StartsWith("regex:")
                replaces.Add(Tuple.Create(If(rx, lines(i).Substring(6), lines(i)), lines(i + 1), rx))
            Next
        ElseIf a.ContainsKey("search") AndAlso a("search") <> "" Then
            replaces.Add(Tuple.Create(a("search"), If(a.ContainsKey("replace"), a("replace"), ""), a.ContainsKey("useregex")))
        Else
            Console.Error.WriteLine("Nothing to search for")
            Return 1
        End If

        Dim work As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TgmlSearchAndReplace")
        Directory.CreateDirectory(work)
        Dim log As New StreamWriter(Path.Combine(work, "TgmlSearchAndReplace.log"), True)
        Dim say = Sub(line As String)
                      Console.WriteLine(line)
                      log.WriteLine(Date.Now.ToString("s") & " " & line)
                  End Sub

        say("Connected to " & a("server") & " as " & a("user") & If(execute, " (execute)", " (dry run)"))
        Dim total As Integer = 0
        For Each file As String In Directory.GetFiles(root, "*.tgml", SearchOption.AllDirectories)
            Dim rel As String = file.Substring(root.TrimEnd(Path.DirectorySeparatorChar).Length + 1)
            If rel.StartsWith("subservers" & Path.DirectorySeparatorChar) AndAlso Not a.ContainsKey("includeSubservers") Then Continue For
            Dim text As String = IO.File.ReadAllText(file)
            Dim count As Integer = 0
            For Each r In replaces
                Dim rx As New Regex(If(r.Item3, r.Item1, Regex.Escape(r.Item1)))
                Dim n As Integer = rx.Matches(text).Count
                If n > 0 Then
                    say(String.Format("Found {0} match(es) of ""{1}"" in {2}", n, r.Item1, rel))
                    count += n
                    text = If(r.Item3, rx.Replace(text, r.Item2), text.Replace(r.Item1, r.Item2))
                End If
            Next
            If count > 0 AndAlso execute Then
                IO.File.WriteAllText(file, text)
                say(String.Format("Replaced {0} match(es) in {1}, saving as filename {1}", count, rel))
            End If
            total += count
        Next
        say(String.Format("Done: {0} match(es){1}", total, If(execute, " replaced", ", nothing changed (dry run)")))
        log.Close()
        Return 0
    End Function
End Module
