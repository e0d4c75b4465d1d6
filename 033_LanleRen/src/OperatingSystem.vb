' Turns the Windows version reported by kernel32's GetVersionEx into a readable operating system
' name. OSName sizes an OSVERSIONINFOEX structure, passes it to the call, and then branches on
' platform id, then major and minor version, and for version 6 also on product type. Unrecognised
' values return a text starting with "Error", or the bare version for unknown 6.x, instead of
' raising an exception.
Option Compare Text

Module OperatingSystem
    ''' <summary>
    ''' The ANSI alias marshals the service pack text as single-byte characters; a zero return means
    ''' the call failed.
    ''' </summary>
    Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" _
                (ByRef lpVersionInformation As OSVERSIONINFOEX) As Short

    Private Structure OSVERSIONINFOEX
        Public dwOSVersionInfoSize As Integer
        Public dwMajorVersion As Integer
        Public dwMinorVersion As Integer
        Public dwBuildNumber As Integer
        Public dwPlatformId As Integer
        ''' <summary>
        ''' The fixed length of 128 keeps the layout matching the native structure, so the service
        ''' pack and product type fields that follow land at the right offsets.
        ''' </summary>
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)>
        Public szCSDVersion As String
        Public wServicePackMajor As Short
        Public wServicePackMinor As Short
        Public wSuiteMask As Short
        Public wProductType As Byte
        Public wReserved As Byte
    End Structure

    ''' <summary>
    ''' Only the workstation value is compared below, so domain controllers and servers both take
    ''' the server branch.
    ''' </summary>
    Private Const VER_NT_DOMAIN_CONTROLLER As Integer = 2
    Private Const VER_NT_SERVER As Integer = 3
    Private Const VER_NT_WORKSTATION As Integer = 1

    Friend Function OSName() As String

        Dim osvi As OSVERSIONINFOEX
        osvi = New OSVERSIONINFOEX()
        ' GetVersionEx reads this size to know which structure it was given, so it must be set
        ' before the call.
        osvi.dwOSVersionInfoSize = Len(osvi)

        If GetVersionEx(osvi) = 0 Then
            OSName = "Error calling GetVersionEx"
        Else
            Select Case osvi.dwPlatformId
                ' The 9x family is told apart by minor version alone: 4.10 gives "Windows 98".
                Case 1
                    Select Case osvi.dwMinorVersion
                        Case 0
                            OSName = "Windows 95"
                        Case 10
                            OSName = "Windows 98"
                        Case 90
                            OSName = "Windows Me"
                        Case Else
                            OSName = "Error - MinorVersion = " & osvi.dwMinorVersion
                    End Select
                Case 2
                    Select Case osvi.dwMajorVersion
                        Case 3
                            OSName = "Windows NT 3.51"
                        Case 4
                            OSName = "Windows NT 4.0"
                        Case 5
                            Select Case osvi.dwMinorVersion
                                Case 0
                                    OSName = "Windows 2000"
                                Case 1
                                    OSName = "Windows XP"
                                Case 2
                                    OSName = "Windows Server 2003"
                                Case Else
                                    OSName = "Error - Version = " & osvi.dwMajorVersion & "." & osvi.dwMinorVersion
                            End Select
                        Case 6
                            Select Case osvi.dwMinorVersion
                                Case 0
                                    ' Versions 6.0 and 6.1 share numbers between client and server
                                    ' editions: 6.1 with product type 3 gives "Windows Server 2008
                                    ' R2".
                                    If osvi.wProductType = VER_NT_WORKSTATION Then
                                        OSName = "Windows Vista"
                                    Else
                                        OSName = "Windows Server 2008"
                                    End If
                                Case 1
                                    If osvi.wProductType = VER_NT_WORKSTATION Then
                                        OSName = "Windows 7"
                                    Else
                                        OSName = "Windows Server 2008 R2"
                                    End If
                                Case Else
                                    ' An unknown 6.x returns only the version text, such as "6.2",
                                    ' with no "Error" prefix.
                                    OSName = "6." & osvi.dwMinorVersion
                            End Select
                        Case Else
                            OSName = "Error - MajorVersion = " & osvi.dwMajorVersion
                    End Select
                Case Else
                    OSName = "Error - PlatformID = " & osvi.dwPlatformId
            End Select
        End If
    End Function
End Module
