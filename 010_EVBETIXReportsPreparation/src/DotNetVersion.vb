' Reads the .NET Framework 4.x setup key under HKLM once, in the constructor, and exposes the
' result in three public fields. Release holds the registry Release number or a sentinel. Version
' holds the Version string or "NA". Description holds a readable label. Failures are recorded in
' these fields instead of being thrown.
Imports Microsoft.Win32
Imports System

Public Class DotNetVersion
    Public Version As String
    Public Release As Integer
    Public Description As String

    Sub New()
        Try
            ' Opened read-only. A Nothing result means the v4 Full key is absent, which the outer
            ' Else handles.
            Using ndpKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", False)
            If ndpKey IsNot Nothing Then
                Dim _Release = ndpKey.GetValue("Release")
                If _Release IsNot Nothing Then
                    Release = CInt(_Release)
                    ' Labels are chosen by exact match on the number; for example, 378675 selects
                    ' the 4.5.1 text.
                    Select Case Release
                        Case 394806 ' .NET Framework 4.6.2 for Windows 10 version 1607, Windows Server 2016
                            Description = ".NET Framework 4.6.2 installed"
                        Case 394802 ' .NET Framework 4.6.2 for all OS but Windows 10 version 1607
                            Description = ".NET Framework 4.6.2 installed"
                        Case 394271 ' .NET Framework 4.6.1 for Windows 10 November Update, Windows Server, version 1511
                            Description = ".NET Framework 4.6.1 installed"
                        Case 394254 ' .NET Framework 4.6.1 for all OS but Windows 10 November Update, Windows Server, version 1511
                            Description = ".NET Framework 4.6.1 installed"
                        Case 393297 ' .NET Framework 4.6 for Windows 10
                            Description = ".NET Framework 4.6 installed"
                        Case 393295 ' .NET Framework 4.6 for all OS but Windows 10
                            Description = ".NET Framework 4.6 installed"
                        Case 379893
                            Description = ".NET Framework 4.5.2 installed"
                        Case 378758
                            Description = ".NET Framework 4.5.1 installed"
                        Case 378675
                            Description = ".NET Framework 4.5.1 installed"
                        Case 378389
                            Description = ".NET Framework 4.5 installed"
                        ' Any value not listed above lands here, whether it is larger or smaller
                        ' than the listed ones.
                        Case Else
                            Description = ".NET Framework higher than 4.6.2 installed"
                    End Select
                Else
                    ' When the key exists but has no Release value, 30319 is stored, which is
                    ' below the 378389 threshold in classFunc.DotNetSupported.
                    Release = 30319
                    Description = ".NET Framework 4.0 installed"
                End If
                Dim _Version = ndpKey.GetValue("Version")
                If _Version IsNot Nothing Then
                    Version = CStr(_Version)
                Else
                    Version = "NA"
                End If
            Else
                ' -1 marks a missing key, kept distinct from 0, which is used when reading throws.
                Release = -1
                Version = "NA"
                Description = ".NET Framework 4 is not installed. Please install the correct version."
            End If
            End Using
        Catch ex As Exception
            ' Version is not reset here, so it keeps whatever was assigned before the failure, or
            ' Nothing if none was.
            Release = 0
            Description = ex.Message
        End Try
    End Sub
End Class
