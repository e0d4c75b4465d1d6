' Gathers a snapshot of the running OS when constructed: field initializers read the OS name, UI
' language, Windows and system folders and the domain-qualified user, then the constructor derives
' three flags from the OS name and the 64-bit check.
Imports System.Environment
Imports System.Globalization

Public Class OsInfo

    Public Version As String = My.Computer.Info.OSFullName.Trim()
    Public Language As String = CultureInfo.CurrentUICulture.DisplayName
    Public WindowsDir As String = GetEnvironmentVariable("windir")
    Public SystemDir As String = GetFolderPath(SpecialFolder.System)
    Public LoggedInUser As String = UserDomainName & "\" & UserName
    Public Enable As Boolean

    Public x64 As Boolean
    Public Architecture As String

    Public Sub New()
        ' Enable is False only when the full OS name mentions "Windows XP" or "2003".
        If My.Computer.Info.OSFullName.Contains("Windows XP") Or My.Computer.Info.OSFullName.Contains("2003") Then
            Enable = False
        Else
            Enable = True
        End If
        If Environment.Is64BitOperatingSystem Then
            Architecture = "x64"
            x64 = True
        Else
            Architecture = "x86"
            x64 = False
        End If

        ' Version is already set here because field initializers run before the constructor body,
        ' so Windows 7 or 2008 names give NewOs False.
        If Version.Contains("Windows 7") Or Version.Contains("2008") Then
            NewOs = False
            Return
        End If
        NewOs = True
    End Sub

    Public NewOs As Boolean
End Class
