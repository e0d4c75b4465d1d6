' Holds the checks and setup steps run on a target machine: logging, support tests for OS,
' language and .NET, probes for FIPS and password policy, and the DISM, aspnet_regiis and SetACL
' runs. Init must run before InitLog, DotNetSupported, Dism, AspNet or AccessLevel, because these
' read m_OsInfo and m_DotNetVersion, which Init fills. External tools run through RunProcess,
' which appends their output to m_Result and logs it. Dism also adds its own headers and reports
' progress through the caller's BackgroundWorker.
Imports System
Imports System.IO
Imports System.Diagnostics
Imports System.Text
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.ApplicationServices

Public Class classFunc

#Region "*** Logging ***"

    ''' <summary>
    ''' Appends to debug.log in the application folder. CR is stripped and the text is split on LF,
    ''' so CRLF or LF input gives one timestamped line per source line. An empty string still writes
    ''' one line that holds only the timestamp.
    ''' </summary>
    Public Sub DoDebug(strText As String)
        Dim debug As New StreamWriter(AppDomain.CurrentDomain.BaseDirectory & "debug.log", True, System.Text.Encoding.Default)

        Dim xs As New ArrayList
        xs.AddRange(strText.Replace(vbCr, "").Split(vbLf))

        Dim s As String

        For Each s In xs
            debug.WriteLine(Now & " : " & s)
        Next
        debug.Close()
        debug.Dispose()
    End Sub

    ''' <summary>
    ''' Splits lines the same way as DoDebug, but the file is in the user's temp folder and is
    ''' reopened and closed on every call.
    ''' </summary>
    Public Sub WriteLog(ByVal strText As String)
        Dim log As New StreamWriter(Path.GetTempPath() & "EvbetixReportsPreparation.log", True, System.Text.Encoding.Default)

        Dim xs As New ArrayList
        xs.AddRange(strText.Replace(vbCr, "").Split(vbLf))

        Dim s As String

        For Each s In xs
            log.WriteLine(Now & " : " & s)
        Next
        log.Close()
        log.Dispose()
    End Sub

    ''' <summary>
    ''' Deleting the old file makes each run start a fresh log. The header reads m_OsInfo and
    ''' m_DotNetVersion, so Init must already have run.
    ''' </summary>
    Public Sub InitLog()
        If File.Exists(Path.GetTempPath() & "EvbetixReportsPreparation.log") Then
            File.Delete(Path.GetTempPath() & "EvbetixReportsPreparation.log")
        End If
        WriteLog("*******************************")
        WriteLog("*** EVBETIX Reports Preparation ***")
        WriteLog("*******************************")
        WriteLog("")
        WriteLog("Operating system version: " & m_OsInfo.Version)
        WriteLog("Operating system language: " & m_OsInfo.Language)
        WriteLog("Operating system arhictecture: " & m_OsInfo.Architecture)
        WriteLog(".NET Framework installed: " & m_DotNetVersion.Version)
        WriteLog("")
        WriteLog("")
    End Sub

#End Region

#Region "*** Getinfo about pc"

    Public Sub Init()
        m_OsInfo = New OsInfo()
        m_DotNetVersion = New DotNetVersion()
    End Sub

    Public Function OsSupported() As Boolean
        ' Uses And rather than AndAlso, so both checks run even when the first one fails.
        If OsVersionSupported() And OsLanguageSupported() Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Matches substrings of the live OS name rather than m_OsInfo. For example, "Microsoft Windows
    ''' 10 Pro" passes and "Microsoft Windows 10 Home" does not.
    ''' </summary>
    Public Function OsVersionSupported() As Boolean
        If My.Computer.Info.OSFullName.Contains("2008 R2") Or
           My.Computer.Info.OSFullName.Contains("2012 Sta") Or
           My.Computer.Info.OSFullName.Contains("2012 R2 Sta") Or
           My.Computer.Info.OSFullName.Contains("2012 R2 Dat") Or
           My.Computer.Info.OSFullName.Contains("Windows 7 Pro") Or
           My.Computer.Info.OSFullName.Contains("Windows 8.1 Pro") Or
           My.Computer.Info.OSFullName.Contains("Windows 8.1 Ent") Or
           My.Computer.Info.OSFullName.Contains("Windows 10 Pro") Or
           My.Computer.Info.OSFullName.Contains("Windows 10 Ent") Then
            Return True
        End If
        Return False
    End Function

    Public Function OsLanguageSupported() As Boolean
        ' Tests the current UI culture's display name, so "English (United States)" passes.
        If System.Globalization.CultureInfo.CurrentUICulture.DisplayName.Contains("English") Then
            Return True
        End If
        Return False
    End Function

    Public Function DotNetSupported() As Boolean
        ' 378389 is the lowest Release labelled in DotNetVersion. The sentinels 30319, -1 and 0
        ' all fail this test.
        If m_DotNetVersion.Release >= 378389 Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "*** Functions"

    Public Function IsLocalAdmin() As Boolean
        If Not(My.User.IsInRole(BuiltInRole.Administrator)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when the Enabled value under FipsAlgorithmPolicy equals 1. A missing key,
    ''' a missing value, any other value or an exception gives False.
    ''' </summary>
    Public Function FipsEnabled()
        Dim fipsProper As Boolean = False
        Try
            Using regFipsKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Lsa\FipsAlgorithmPolicy", False)
            If Not (regFipsKey Is Nothing) Then
                Dim regFipsValue As Object = regFipsKey.GetValue("Enabled")
                If Not (regFipsValue Is Nothing) Then
                    If regFipsValue = 1 Then
                        fipsProper = True
                    End If
                End If
            End If
            End Using
        Catch ex As Exception
            'Do nothing. At this point fail, and let us continue to false.
        End Try
        Return fipsProper
    End Function

    Public Function CheckPasswordPolicy()
        ' Starts as True, so failing to run or parse net accounts reports the policy as
        ' acceptable.
        Dim policyOk As Boolean = True
        Dim p As New Process()
        Try

            With p.StartInfo
                .FileName = "net"
                .Arguments = "accounts"
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With
            p.Start()
            ' To avoid deadlocks, always read the output stream first and then wait.
            Dim sOut As System.IO.StreamReader = p.StandardOutput
            Dim sOutput As String = sOut.ReadToEnd()
            p.WaitForExit()
            p.Close()
            Dim xs As New List(Of String)
            ' Only lines that contain a colon are used, and the value is the trimmed text between
            ' the first and second colon.
            xs.AddRange(sOutput.Split(m_nl))

            For Each s In xs
                If Not (s.Contains(":")) Then
                    Continue For
                End If
                Dim values = s.Split(":")(1).Trim()
                ' For example, "Minimum password length:   12" yields 12, which is above 9 and
                ' sets policyOk to False. A value of 8, or a non-numeric one such as "None",
                ' leaves it True.
                If s.Trim().StartsWith("Minimum password length") Then
                    If (IsNumber(values)) AndAlso (CDbl(values) > 9) Then policyOk = False
                End If
            Next
        Catch ex As Exception

        End Try
        Return policyOk
    End Function

    Public Sub Dism(ByRef bgWork As BackgroundWorker, Optional Verbose As Boolean = False)
        Dim _Features As String
        ' NewOs selects the longer list, which adds entries such as NetFX3, NetFx4 and
        ' IIS-ASPNET45.
        If m_OsInfo.NewOs Then
            _Features = "NetFX3;NetFx4;IIS-WebServerRole;IIS-WebServer;IIS-CommonHttpFeatures;IIS-StaticContent;IIS-DefaultDocument;IIS-DirectoryBrowsing;IIS-HttpRedirect;IIS-HttpErrors;IIS-NetFxExtensibility;IIS-NetFxExtensibility45;IIS-ISAPIExtensions;IIS-ISAPIFilter;IIS-ASPNET;IIS-ASPNET45;IIS-ApplicationDevelopment;IIS-HealthAndDiagnostics;IIS-HttpLogging;IIS-RequestMonitor;IIS-BasicAuthentication;IIS-WindowsAuthentication;IIS-DigestAuthentication;IIS-Performance;IIS-HttpCompressionStatic;IIS-WebServerManagementTools;IIS-ManagementConsole;IIS-IIS6ManagementCompatibility;IIS-Metabase;IIS-WMICompatibility;NetFx4Extended-ASPNET45;WCF-HTTP-Activation;WCF-HTTP-Activation45"
        Else
            _Features = "IIS-WebServerRole;IIS-WebServer;IIS-CommonHttpFeatures;IIS-StaticContent;IIS-DefaultDocument;IIS-DirectoryBrowsing;IIS-HttpRedirect;IIS-HttpErrors;IIS-NetFxExtensibility;IIS-ISAPIExtensions;IIS-ISAPIFilter;IIS-ASPNET;IIS-ApplicationDevelopment;IIS-HealthAndDiagnostics;IIS-HttpLogging;IIS-RequestMonitor;IIS-BasicAuthentication;IIS-WindowsAuthentication;IIS-DigestAuthentication;IIS-Performance;IIS-HttpCompressionStatic;IIS-WebServerManagementTools;IIS-ManagementConsole;IIS-IIS6ManagementCompatibility;IIS-Metabase;IIS-WMICompatibility;WCF-HTTP-Activation"
        End If
        For Each Feature As String In _Features.Split(";")
            ' The percent is fixed at 0, and the feature name travels as the user state.
            bgWork.ReportProgress(0, "Enabling: " & Feature)
            m_Result &= m_nl & "Enabling feature: " & Feature & m_nl
            WriteLog("- Enabling feature: " & Feature)
            If m_OsInfo.NewOs Then
                ' On newer systems the DISM call gets the local WinSxS folder as its source and
                ' /All, which also enables parent features. The older call passes only the feature
                ' name.
                RunProcess(Path.Combine(m_OsInfo.SystemDir, "Dism.exe"), "/Online /Enable-Feature /FeatureName:" & Feature & " /Source:C:\Windows\WinSXS /All", Verbose)
            Else
                RunProcess(Path.Combine(m_OsInfo.SystemDir, "Dism.exe"), "/Online /Enable-Feature /FeatureName:" & Feature, Verbose)
            End If
        Next
    End Sub

    Public Sub AspNet(Optional Verbose As Boolean = False)
        ' The 32-bit framework copy is always registered, and the 64-bit copy is registered only
        ' on a 64-bit OS.
        RunProcess(Path.Combine(m_OsInfo.WindowsDir, "Microsoft.NET\Framework\v4.0.30319\aspnet_regiis.exe"), "-i -enable", Verbose)
        If m_OsInfo.x64 Then
            RunProcess(Path.Combine(m_OsInfo.WindowsDir, "Microsoft.NET\Framework64\v4.0.30319\aspnet_regiis.exe"), "-i -enable", Verbose)
        End If
    End Sub

    Public Sub AccessLevel(Optional Verbose As Boolean = False)
        Dim SetACL As Object = My.Resources.SetACL
        ' The embedded tool is written only when absent, so an existing SetACL.exe in the Windows
        ' folder is reused as is.
        If Not File.Exists(Path.Combine(m_OsInfo.WindowsDir, "SetACL.exe")) Then
            File.WriteAllBytes(Path.Combine(m_OsInfo.WindowsDir, "SetACL.exe"), CType(SetACL, Byte()))
        End If
        ' Adds the ACE for the SID in the argument to the 32-bit Temporary ASP.NET Files folder.
        ' On a 64-bit OS the 64-bit folder gets the same ACE.
        RunProcess(Path.Combine(m_OsInfo.WindowsDir, "SetACL.exe"), "-on """ & m_OsInfo.WindowsDir & "\Microsoft.NET\Framework\v4.0.30319\Temporary ASP.NET Files"" -ot file -actn ace -ace ""n:S-1-5-20;p:full;s:y""", Verbose)
        If m_OsInfo.x64 Then
            RunProcess(Path.Combine(m_OsInfo.WindowsDir, "SetACL.exe"), "-on """ & m_OsInfo.WindowsDir & "\Microsoft.NET\Framework64\v4.0.30319\Temporary ASP.NET Files"" -ot file -actn ace -ace ""n:S-1-5-20;p:full;s:y""", Verbose)
        End If
    End Sub

#End Region

#Region "*** Process helpers ***"

    ''' <summary>
    ''' Runs the tool hidden with standard output captured. All output is appended to m_Result. The
    ''' log gets a single summary line when the text contains lowercase "success", and the full
    ''' output otherwise.
    ''' </summary>
    Private Sub RunProcess(ProcessName As String, Arguments As String, Verbose As Boolean)
        Dim p As New Process()
        With p.StartInfo
            .FileName = ProcessName
            .Arguments = Arguments
            .UseShellExecute = False
            .RedirectStandardInput = False
            .CreateNoWindow = True
            .RedirectStandardOutput = True
        End With
        p.Start()
        ' To avoid deadlocks, always read the output stream first and then wait.
        Dim ReadOutput As System.IO.StreamReader = p.StandardOutput
        Dim output As String = p.StandardOutput.ReadToEnd()
        m_Result &= output
        If output.Contains("success") Then
            WriteLog("The operation completed successfully")
        Else
            WriteLog(output) ' log dism output
        End If
        p.WaitForExit()
        p.Close()
    End Sub

    ''' <summary>
    ''' Returns True only for text that parses as a 32-bit Integer, so "9.5" or out-of-range values
    ''' count as non-numeric.
    ''' </summary>
    Private Function IsNumber(number As String)
        Dim s = number
        Dim i As Integer = 0
        If Integer.TryParse(s, i) Then
            Return True
        End If
        Return False
    End Function

#End Region

End Class
