' Stand-in for the SQL Server Express installer (setup.exe / SQLEXPRADV_x64_ENU.exe), for the SQL Server
' Installation Helper of 010/023/017 EVBETIXReportsPreparation (README: "Stand-ins in stubs/").
' Installs nothing: it writes the arguments it was started with, one a line, to "<its own file name>.args"
' beside itself (e.g. SQLEXPRADV_x64_ENU.exe.args).
Imports System.IO

Module Program

    Function Main(args As String()) As Integer
        Dim record As String = Reflection.Assembly.GetEntryAssembly().Location & ".args"
        File.WriteAllLines(record, args)
        Return 0
    End Function
End Module
