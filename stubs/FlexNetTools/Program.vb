''' <summary>
''' Stand-in for the license vendor's command-line tools serveractutil.exe and servercomptranutil.exe
''' (031 copies it under either name: start.sh 031 and the tests). The real tools talk to the license
''' system, which can't be had here, so this one refuses every operation the way the tools report a
''' failure: it prints the command line it got and an "Error" line, writes no request or response
''' file, and ends with exit code 1. A status query (no operation) reports an unconfigured server.
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        Dim tool As String = IO.Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs()(0))
        Console.WriteLine(tool & " " & String.Join(" ", args))
        If args.Length = 0 OrElse (args.Length = 1 AndAlso args(0) = "-new") OrElse String.Join(" ", args) = "-served -gen" Then
            Console.WriteLine("Trusted storage is not configured.")
            Return 0
        End If
        Console.WriteLine("Error: " & args(0) & " refused: the license system cannot be reached (license system stand-in).")
        Return 1
    End Function
End Module
