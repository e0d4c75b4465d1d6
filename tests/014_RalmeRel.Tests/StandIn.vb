Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The SQL Server stand-in of stubs/SqlServer on a free port with a freshly seeded database, and
''' the SQLCMD.EXE stand-in on the PATH, as start.sh 014 sets them up.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Private ReadOnly server As Process
    Public ReadOnly ConnectionString As String

    Public Sub New()
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim dir As String = Path.Combine(stubs, "SqlServer", "bin", "Debug")
        Dim db As String = Path.Combine(Ui.NewFolder(), "ReportsDB.sqlite")
        ' The stand-in ends when its standard input closes: with this process at the latest.
        server = Process.Start(New ProcessStartInfo("mono", "SqlServer.exe " & port & " """ & db & """ seed.sql") With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardInput = True})
        Environment.SetEnvironmentVariable("PATH", Path.Combine(stubs, "SqlCmd", "bin", "Debug") & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        ConnectionString = "Data Source=127.0.0.1," & port & ";Initial Catalog=ReportsDB;User ID=appuser;Password=appuser;Connect Timeout=5"
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>Runs SQL on the stand-in (to seed rows) and returns the first value.</summary>
    Public Function Sql(text As String) As Object
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(text, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.StandardInput.Close()
        server.WaitForExit()
    End Sub

End Class
