Public Class OsInfo
    Public Version, Language, WindowsDir, SystemDir, LoggedInUser As String
    Public Enable, x64 As Boolean
    Public Architecture As String
    Public NewOs As Boolean

    Public Sub New()
        Version = My.Computer.Info.OSFullName.Trim()
        Language = System.Globalization.CultureInfo.CurrentUICulture.DisplayName
        WindowsDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Windows)
        SystemDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        LoggedInUser = Environment.UserDomainName & "\" & Environment.UserName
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
        ' Because this is a substring test, "2008 R2" also makes NewOs False, while names such as
        ' Windows 10 or 2012 make it True.
        If Version.Contains("Windows 7") Or Version.Contains("2008") Then
            NewOs = False
        Else
            NewOs = True
        End If
    End Sub

End Class
