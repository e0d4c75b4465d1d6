' Gathers general helpers for the program: Win32 calls for window, system-menu, printer and timer
' work, registry and INI settings access, saving and restoring window placement, clamping and
' min/max helpers, and string, number and hex formatting. The helpers are mostly independent.
' Shared state is limited to the flag read by MyBeep and the three fields behind ElapsedTime.
' SetAppScreenLocation and GetAppScreenLocation pair up through the same registry value names, and
' GetAppScreenLocation relies on iBound to pull stored bounds back onto the primary screen. Option
' Compare Text makes string comparisons and Select Case matches in this module case-insensitive.
Option Compare Text

Module Functions

#Region "Public Declares, Types, and Constants"

    Private Const WM_SYSCOMMAND As Integer = 274 '0x112
    Private Const SC_CONTEXTHELP As Integer = 61824 '0xF180

    ''' <summary>
    ''' HWND_TOPMOST and HWND_NOTOPMOST are insert-after values for SetWindowPos. The SWP flags used
    ''' in TopMostest keep the window's position and size unchanged.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOACTIVATE As Integer = &H10S
    Private Const SWP_SHOWWINDOW As Integer = &H40S

    ''' <summary>
    ''' MF_BYPOSITION makes RemoveMenu treat its second argument as a zero-based item position
    ''' rather than a command ID.
    ''' </summary>
    Private Const MF_BYPOSITION As Integer = &H400S
    Private Const MF_REMOVE As Integer = &H1000S 'From C:\Program Files\Microsoft SDK\include\winuser.h
    Private Const MAX_PATH As Integer = 260

#End Region

#Region "Windows API Function Declarations"

    ''' <summary>
    ''' PostMessage queues the message and returns at once, so WhatsThisMode does not wait for help
    ''' mode to start.
    ''' </summary>
    Private Declare Auto Function PostMessage Lib "user32.dll" Alias "PostMessage" _
        (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal _
        lParam As Integer) As Boolean
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, _
    ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, _
    ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Private Declare Function SetForegroundWindow Lib "user32.dll" _
              (ByVal hWnd As IntPtr) As Integer

    Private Declare Function GetSystemMenu Lib "user32.dll" _
               (ByVal hWnd As IntPtr, ByVal bRevert As Integer) As IntPtr

    Private Declare Function GetMenuItemCount Lib "user32.dll" _
               (ByVal hMenu As IntPtr) As Integer

    Private Declare Function DrawMenuBar Lib "user32.dll" _
              (ByVal hWnd As IntPtr) As Integer

    Private Declare Function RemoveMenu Lib "user32.dll" _
              (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" _
            (ByRef pTo As Integer, ByRef uFrom As Integer, ByVal lSize As Integer)
    Private Declare Function QueryPerformanceCounter Lib "kernel32" _
            (ByRef X As Long) As Boolean
    Private Declare Function QueryPerformanceFrequency Lib "kernel32" _
            (ByRef X As Long) As Boolean
    Private Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer

    Private Declare Function GetDeviceCaps Lib "gdi32.dll" _
            (ByVal hDc As IntPtr, ByVal funct As Integer) As Integer

    ''' <summary>
    ''' The ANSI declarations take preallocated buffer strings that the API writes into.
    ''' GetSystemDirectory, GetWindowsDirectory and ReadINIString size those buffers before the
    ''' call.
    ''' </summary>
    Private Declare Function GetSystemDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer

    Private Declare Function GetWindowsDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer

    Private Declare Function GetPrivateProfileString Lib "kernel32" _
             Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As _
            String, ByVal lpKeyName As String, ByVal lpDefault _
                    As String, ByVal lpReturnedString As String, ByVal _
                    nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As _
        String, ByVal lpKeyName As String, ByVal nDefault As _
        Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal sSection As String, ByVal sKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Boolean

#End Region

#Region "Miscellaneous Subs and Functions"

    ''' <summary>
    ''' Read only by MyBeep. While it is False, every MyBeep call sounds.
    ''' </summary>
    Private m_MasterSilencer As Boolean = False

    ''' <summary>
    ''' Posts the context-help system command to the form's own window, putting it into the mode
    ''' where the next click is taken as a help request. A failed post raises a Win32Exception.
    ''' </summary>
    Friend Sub WhatsThisMode(ByVal Form As Form) 'Activate the WhatsThisMode associated with Form

        If Not PostMessage(Form.Handle, WM_SYSCOMMAND, SC_CONTEXTHELP, 0) Then _
            Throw New System.ComponentModel.Win32Exception

    End Sub

    ''' <summary>
    ''' Behaves like the Form overload for any control with a window handle. A Form argument binds
    ''' to the Form overload because that is the more specific type.
    ''' </summary>
    Friend Sub WhatsThisMode(ByVal Form As Control) 'Activate the WhatsThisMode associated with Form

        If Not PostMessage(Form.Handle, WM_SYSCOMMAND, SC_CONTEXTHELP, 0) Then _
            Throw New System.ComponentModel.Win32Exception

    End Sub

    ''' <summary>
    ''' Repeats space trimming and removal of one leading and one trailing tab until a pass leaves
    ''' the length unchanged, so mixed layers peel off in turn. For example, " &lt;tab&gt; x
    ''' &lt;tab&gt; " loses its outer spaces, then its tabs, then its inner spaces, and ends as "x".
    ''' An all-blank string ends empty.
    ''' </summary>
    Friend Function SuperTrim(ByVal Str As String) As String

        Dim L As Integer

        Do
            L = Len(Str) 'Initialize the exit condition and get the current length
            Str = Trim(Str) 'Get rid of all hanging spaces
            If Left(Str, 1) = vbTab Then Str = Mid(Str, 2)  'Get rid of tab leaders
            If Right(Str, 1) = vbTab Then Str = Left(Str, Len(Str) - 1) 'Get rid of tab trailers

        Loop While L <> Len(Str) 'If the length changed, repeat this over again

        Return Str

    End Function

    ''' <summary>
    ''' Returns DefaultValue for an unrecognised hive name, a missing key or a missing value.
    ''' Otherwise it returns the stored value converted with CStr.
    ''' </summary>
    Friend Function GetRegistryStringValue(ByVal MachineOrUser As String, ByVal KeyName As String, _
            ByVal ValueName As String, ByVal DefaultValue As String) As String

        Dim RegKey As Microsoft.Win32.RegistryKey

        Select Case MachineOrUser
            Case "HKEY_LOCAL_MACHINE"
                ' OpenSubKey opens the key read-only and returns Nothing if the key is missing.
                RegKey = My.Computer.Registry.LocalMachine.OpenSubKey(KeyName)

            Case "HKEY_CURRENT_USER"
                ' CreateSubKey opens the key writable and creates it if absent, so reading from
                ' the current-user hive can leave an empty key behind.
                RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(KeyName)

            Case Else
                Return DefaultValue

        End Select

        If RegKey Is Nothing Then Return DefaultValue
        Try
            Return CStr(RegKey.GetValue(ValueName, DefaultValue))
        Finally
            ' Finally closes the key even when CStr fails on a value it cannot convert.
            RegKey.Close()
        End Try

    End Function

#Region "CheckScreenLocation"

    ''' <summary>
    ''' Opens or creates RegName under the current user and hands it to the key overload. On Error
    ''' GoTo L0 jumps to the cleanup if opening or writing fails, and the Nothing check covers a key
    ''' that was never opened.
    ''' </summary>
    Friend Sub SetAppScreenLocation(ByVal RegName As String, ByVal frmMain As Form)

        'My original CheckScreenLocation asserted that the screen hasn't changed size (or number)
        'since the last run.  I opted (for laziness) to find the absolute primary screen size
        'and give the user's configuration the benefid of the doubt.  If the screen isn't bigger
        'than primary screen then no need to reach offscreen.

        On Error GoTo L0
        Dim RegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegName)
        SetAppScreenLocation(RegKey, frmMain)
L0:
        If RegKey IsNot Nothing Then RegKey.Close()
    End Sub
    ''' <summary>
    ''' Writes the values that GetAppScreenLocation reads back, under the same names.
    ''' </summary>
    Friend Sub SetAppScreenLocation(ByRef RegKey As Microsoft.Win32.RegistryKey, ByVal frmMain As Form)

        With RegKey

            ' A minimized state is never saved, so the next start restores the last normal or
            ' maximized state instead of opening minimized.
            If frmMain.WindowState <> FormWindowState.Minimized Then _
                .SetValue("MainWindowState", frmMain.WindowState)

            ' Bounds are written only in the normal state, so a maximized window keeps the
            ' previously saved restore bounds. Values are stored as strings and converted back
            ' with CInt when read.
            If frmMain.WindowState = FormWindowState.Normal Then
                .SetValue("MainLeft", frmMain.Left.ToString)
                .SetValue("MainTop", frmMain.Top.ToString)
                .SetValue("MainWidth", frmMain.Width.ToString)
                .SetValue("MainHeight", frmMain.Height.ToString)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Mirror of the string overload of SetAppScreenLocation: opens the key, reads through the key
    ''' overload, and closes the key even after an error.
    ''' </summary>
    Friend Sub GetAppScreenLocation(ByVal RegName As String, ByVal frmMain As Form)

        'My original CheckScreenLocation asserted that the screen hasn't changed size (or number)
        'since the last run.  I opted (for laziness) to find the absolute primary screen size
        'and give the user's configuration the benefid of the doubt.  If the screen isn't bigger
        'than primary screen then no need to reach offscreen.

        On Error GoTo L0
        Dim RegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegName)
        GetAppScreenLocation(RegKey, frmMain)
L0:
        If RegKey IsNot Nothing Then RegKey.Close()
    End Sub
    ''' <summary>
    ''' Applies the window state first, then the bounds. Any error, such as a non-numeric stored
    ''' value, jumps to L0 and leaves whatever was already applied.
    ''' </summary>
    Friend Sub GetAppScreenLocation(ByVal RegKey As Microsoft.Win32.RegistryKey, ByRef frmMain As Form)
        On Error GoTo L0

        With RegKey

            ' The stored state is compared as text. Anything other than "Maximized", including a
            ' missing value, yields Normal.
            Select Case .GetValue("MainWindowState", "Normal")
                Case "Maximized"
                    frmMain.WindowState = FormWindowState.Maximized

                Case Else
                    frmMain.WindowState = FormWindowState.Normal

            End Select

            ' Only the primary screen sets the limits, so a window saved far onto a secondary
            ' monitor is pulled back onto the primary one.
            Dim cxScreen As Integer = Screen.PrimaryScreen.Bounds.Width
            Dim cyScreen As Integer = Screen.PrimaryScreen.Bounds.Height

            ' Left and top are held between 0 and 90% of the primary screen, so part of the window
            ' stays visible; for example, a 1920-wide screen with a saved MainLeft of 2500 gives
            ' Left 1728. Width and height are held between 10% and 100% of the screen and default
            ' to 600 by 300 when unset.
            frmMain.Left = iBound(0, CInt(.GetValue("MainLeft", 0)), CInt(0.9 * cxScreen))
            frmMain.Top = iBound(0, CInt(.GetValue("MainTop", 0)), CInt(0.9 * cyScreen))
            frmMain.Width = iBound(CInt(0.1 * cxScreen), CInt(.GetValue("MainWidth", 600)), cxScreen)
            frmMain.Height = iBound(CInt(0.1 * cyScreen), CInt(.GetValue("MainHeight", 300)), cyScreen)

        End With
L0:
    End Sub

#End Region

#End Region

#Region "Debug - Related Functions"

    ''' <summary>
    ''' True whenever any debugger is attached, not only the IDE.
    ''' </summary>
    Friend Function RunningUnderIDE() As Boolean
        'Support found here: http://stackoverflow.com/questions/192553/vb-net-how-to-determine-if-program-is-run-from-visual-studio-ide
        Return System.Diagnostics.Debugger.IsAttached
    End Function

#End Region

#Region "Windows Print Related Stuff"

    ''' <summary>
    ''' Converts each edge distance from device units by dividing by the cxDPI or cyDPI value and
    ''' scaling by 100. For example, a cxOffset of 50 with a cxDPI of 600 gives a LeftMargin of
    ''' CInt(8.33) = 8.
    ''' </summary>
    Friend Sub GetHardMargins(ByVal hDC As IntPtr, ByRef LeftMargin As Integer, ByRef TopMargin As Integer, ByRef RightMargin As Integer, ByRef BottomMargin As Integer)

        Dim cxOffset As Integer = GetDeviceCaps(hDC, 112)
        Dim cxDPI As Integer = GetDeviceCaps(hDC, 88)
        LeftMargin = CInt(cxOffset / cxDPI * 100)
        Dim cxPhys As Integer = GetDeviceCaps(hDC, 110)
        ' The right margin is what remains of cxPhys after removing the left offset and the width
        ' returned by the index-8 query. For example, cxPhys 5100, cxOffset 100, a width of 4800
        ' and cxDPI 600 give 200 / 600 * 100, which rounds to 33.
        RightMargin = CInt((cxPhys - cxOffset - GetDeviceCaps(hDC, 8)) / cxDPI * 100)

        Dim cyOffset As Integer = GetDeviceCaps(hDC, 113)
        Dim cyDPI As Integer = GetDeviceCaps(hDC, 90)
        TopMargin = CInt(cyOffset / cyDPI * 100)
        Dim cyPhys As Integer = GetDeviceCaps(hDC, 111)
        ' The bottom margin is worked out the same way from the vertical queries.
        BottomMargin = CInt((cyPhys - cyOffset - GetDeviceCaps(hDC, 10)) / cyDPI * 100)

    End Sub

#End Region

#Region "Screen - Related Functions"

    ''' <summary>
    ''' Suspends drawing of the control's window until UnlockWindow is called. Windows locks only
    ''' one window at a time, so LockWindow calls do not nest.
    ''' </summary>
    Friend Sub LockWindow(ByVal ctl As Control)
        LockWindowUpdate(ctl.Handle.ToInt32)
    End Sub

    Friend Sub UnlockWindow()
        ' Passing 0 releases whichever window is currently locked.
        LockWindowUpdate(0)
    End Sub

    ''' <summary>
    ''' Returns "s" for every count except 1, so 0 and negative counts read as plural, as in "0
    ''' items".
    ''' </summary>
    Friend Function SIfPlural(ByVal N As Integer) As String
        Return CStr(IIf(N = 1, "", "s"))
    End Function

#End Region

#Region "Numeric Utility Functions"

    ''' <summary>
    ''' Needs at least one argument, because element 0 seeds the maximum before the loop. A single
    ''' argument is returned as is.
    ''' </summary>
    Friend Function iMax(ByVal ParamArray LongsIn() As Integer) As Integer

        Dim lCnt As Integer
        Dim lSize As Integer

        lSize = UBound(LongsIn)
        iMax = LongsIn(0)

        For lCnt = 1 To lSize
            If LongsIn(lCnt) > iMax Then iMax = LongsIn(lCnt)
        Next lCnt

    End Function

    ''' <summary>
    ''' Mirror of iMax that keeps the smallest value. HexDump uses it to cap the last byte at the
    ''' end of its row.
    ''' </summary>
    Friend Function iMin(ByVal ParamArray LongsIn() As Integer) As Integer

        Dim lCnt As Integer
        Dim lSize As Integer

        lSize = UBound(LongsIn)
        iMin = LongsIn(0)

        For lCnt = 1 To lSize
            If LongsIn(lCnt) < iMin Then iMin = LongsIn(lCnt)
        Next lCnt

    End Function

    ''' <summary>
    ''' Value is ByRef, so a variable passed in is clamped in place as well as returned.
    ''' Expressions, such as the registry reads in GetAppScreenLocation, are passed as temporaries,
    ''' and only the returned value is used. The low limit is tested first.
    ''' </summary>
    Friend Function iBound(ByVal LowLimit As Integer, ByRef Value As Integer, ByVal HighLimit As Integer) As Integer
        If Value < LowLimit Then
            Value = LowLimit
        ElseIf Value > HighLimit Then
            Value = HighLimit
        End If
        Return Value
    End Function

    ''' <summary>
    ''' IIf evaluates both arguments and boxes the result, hence the CDbl. When X and Y are equal,
    ''' or either one is NaN, Y is returned.
    ''' </summary>
    Friend Function dMax(ByVal X As Double, ByVal Y As Double) As Double
        Return CDbl(IIf(X > Y, X, Y))
    End Function

    Friend Function dMin(ByVal X As Double, ByVal Y As Double) As Double
        Return CDbl(IIf(X < Y, X, Y))
    End Function

    ''' <summary>
    ''' Single-precision versions of dMax and dMin, with the same handling of ties and NaN.
    ''' </summary>
    Friend Function sMax(ByVal X As Single, ByVal Y As Single) As Single
        Return CSng(IIf(X > Y, X, Y))
    End Function

    Friend Function sMin(ByVal X As Single, ByVal Y As Single) As Single
        Return CSng(IIf(X < Y, X, Y))
    End Function

    ''' <summary>
    ''' Unlike iBound, fBound and dBound leave the argument untouched and only return the clamped
    ''' value.
    ''' </summary>
    Friend Function fBound(ByVal LowLimit As Single, ByVal Value As Single, ByVal HighLimit As Single) As Single
        If Value < LowLimit Then
            Return LowLimit
        ElseIf Value > HighLimit Then
            Return HighLimit
        Else
            Return Value
        End If
    End Function

    Friend Function dBound(ByVal LowLimit As Double, ByVal Value As Double, ByVal HighLimit As Double) As Double
        If Value < LowLimit Then
            Return LowLimit
        ElseIf Value > HighLimit Then
            Return HighLimit
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Formats with the current culture's group separators and right-aligns in W characters; a
    ''' result wider than W becomes W asterisks. For example, 1234567 is "1,234,567", which is 9
    ''' characters, so W 8 gives "********" and W 10 gives " 1,234,567".
    ''' </summary>
    Friend Function FmtInt(ByVal Value As Integer, ByVal W As Integer) As String
        Dim Str As String = Format(Value, "###,###,##0")
        If Len(Str) > W Then
            Return New String("*"c, W)
        Else
            Return New String(" "c, W - Len(Str)) & Str
        End If
    End Function

    Friend Function FloatOut(ByVal Value As Single, Optional ByVal MinDigits As Integer = 1, Optional ByVal MaxDigits As Integer = 2) As String
        'E.g., to preserve numeric fidelity, FloatOut(Value,MinDigits:=3,MaxDigits:=6)
        Dim N As Integer
        ' The pattern is "0." plus MaxDigits zeros, cut from an eight-character template, so
        ' MaxDigits above 6 acts as 6. MaxDigits 2 gives "0.00".
        Dim Str As String = Format(Value, Left("0.000000", 2 + MaxDigits))
        N = MaxDigits
        ' Drops trailing zeros but keeps at least MinDigits decimals. For example, 3.5 formats as
        ' "3.50" and ends as "3.5". With MinDigits 0, 3 goes to "3.00", then "3.", and the bare
        ' point is removed on the next line.
        Do While N > MinDigits
            If Right(Str, 1) <> "0" Then Exit Do
            Str = Left(Str, Len(Str) - 1)
            N -= 1
        Loop
        If Right(Str, 1) = "." Then Str = Left(Str, Len(Str) - 1)
        Return Str
    End Function

    Friend Sub MyBeep()
        ' HexIn calls this to signal a bad hex digit.
        If Not m_MasterSilencer Then Beep()
    End Sub

    ''' <summary>
    ''' Cuts the string at its first NUL, which is how the API buffers in ReadINIString end their
    ''' text. A string without a NUL comes back whole.
    ''' </summary>
    Friend Function ExtractStringFromString(ByVal lpName As String) As String
        Dim I As Integer
        I = InStr(lpName, Chr(0))
        If I = 0 Then
            Return lpName
        Else
            Return Left(lpName, I - 1)
        End If
    End Function

    Friend Function GetFileNames(ByVal Directory As String, _
                                 Optional ByVal Pattern As String = "*.*", _
                                 Optional ByVal Extension As Boolean = False) As String()

        'Return the collection of filenames in Directory.  If Pattern presented, apply it to
        'wildcard matching - default is all files.  If Extension is not specified or is false,
        'remove the extension using ExtractFileNameFromPath

        Dim Files As ObjectModel.ReadOnlyCollection(Of String) = _
            My.Computer.FileSystem.GetFiles(Directory, _
            FileIO.SearchOption.SearchTopLevelOnly, New String() {Pattern})

        ' The array has Files.Count + 1 slots. Names fill indexes 1 to Count and index 0 stays
        ' Nothing, so an empty directory yields a one-element array holding Nothing.
        ReDim GetFileNames(Files.Count)

        For I As Integer = 0 To Files.Count - 1
            GetFileNames.SetValue(ExtractFileNameFromPath(Files(I), Extension), I + 1)
        Next

    End Function

    ''' <summary>
    ''' Removes any NUL tail, keeps the text after the last separator and, unless Extension is True,
    ''' drops everything from the last dot. For example, "C:\a\b.tar.gz" gives "b.tar", and ".ini"
    ''' becomes empty.
    ''' </summary>
    Friend Function ExtractFileNameFromPath(ByVal FullPath As String, Optional ByVal Extension As Boolean = False) As String
        Dim I As Integer
        ExtractFileNameFromPath = ExtractStringFromString(FullPath)
        I = InStrRev(ExtractFileNameFromPath, IO.Path.DirectorySeparatorChar)
        If I > 0 Then ExtractFileNameFromPath = Right(ExtractFileNameFromPath, Len(ExtractFileNameFromPath) - I)
        If Not Extension Then
            I = InStrRev(ExtractFileNameFromPath, ".")
            If I > 0 Then ExtractFileNameFromPath = Left(ExtractFileNameFromPath, I - 1)
        End If
    End Function

    ''' <summary>
    ''' Reads from StartIndex, which defaults to the array's lower bound, up to the first zero byte
    ''' or the end of the array. Each byte is turned into a character with Chr, so bytes above 127
    ''' go through the current ANSI code page.
    ''' </summary>
    Friend Function ExtractStringFromBytes(ByRef lpName() As Byte, Optional ByVal StartIndex As Integer = -1) As String
        Dim I As Integer
        If StartIndex < 0 Then StartIndex = LBound(lpName)
        ExtractStringFromBytes = ""
        For I = StartIndex To UBound(lpName)
            If lpName(I) = 0 Then Exit For
            ExtractStringFromBytes = ExtractStringFromBytes & Chr(lpName(I))
        Next I
    End Function

    ''' <summary>
    ''' Formats one 16-byte row: the row address rounded down to a multiple of 16, then hex pairs,
    ''' then the printable characters between asterisks. Bytes before iStart or after iLast are
    ''' shown blank, and iLast never passes the row's end. For example, iStart &amp;H13 with Length
    ''' 5 prints row 00000010 with only bytes &amp;H13 to &amp;H17 filled in.
    ''' </summary>
    Friend Function HexDump(ByVal ByteArray() As Byte, ByVal iStart As Integer, ByVal Length As Integer) As String
        Dim iAddr As Integer = (iStart \ &H10S) * &H10S
        Dim iLast As Integer = iMin(iStart + Length - 1, iAddr + &HFS)
        Dim I As Integer
        Dim iByte As Integer
        HexDump = HexOut(iAddr) & "  "
        For I = iAddr To iAddr + &HFS
            If I < iStart Or I > iLast Then
                HexDump = HexDump & "  "
            Else
                HexDump = HexDump & HexOut(ByteArray(I), 2)
            End If
            ' Separates the row into groups of four bytes, with a wider gap after the eighth byte.
            Select Case I
                Case iAddr + 7
                    HexDump = HexDump & "   "
                Case iAddr + 3, iAddr + 11
                    HexDump = HexDump & "  "
                Case Else
                    HexDump = HexDump & " "
            End Select
        Next I
        HexDump = HexDump & "    *"
        For I = iAddr To iAddr + &HFS
            If I < iStart Or I > iLast Then
                HexDump = HexDump & " "
            ElseIf ByteArray(I) >= 32 And ByteArray(I) <= 126 Then
                HexDump = HexDump & Chr(ByteArray(I))
            Else
                HexDump = HexDump & "."
            End If
        Next I
        HexDump = HexDump & "*"
    End Function

    ''' <summary>
    ''' Pads with zeros and keeps the rightmost Length digits, so longer values are truncated. For
    ''' example, 255 with Length 2 is "FF", and &amp;H1FF with Length 2 is also "FF". Negative
    ''' values come out as their 32-bit two's-complement digits.
    ''' </summary>
    Friend Function HexOut(ByVal Value As Integer, Optional ByVal Length As Integer = 8) As String
        Return Right(StrDup(Length, "0") & Hex(Value), Length)
    End Function

    ''' <summary>
    ''' Parses pairs of hex digits into a byte array, returned as Object. An odd-length string gets
    ''' a leading zero first, so "ABC" becomes &amp;H0A, &amp;HBC.
    ''' </summary>
    Friend Function HexIn(ByVal HexString As String) As Object
        If Len(HexString) Mod 2 <> 0 Then HexString = "0" & HexString
        Dim Length As Integer = Len(HexString) \ 2
        ' An empty string gives a zero-length array.
        Dim byBuf(Length - 1) As Byte
        Dim I As Integer
        Dim c As Byte
        Dim StrDigit As String
        For I = 0 To Length - 1
            StrDigit = Mid$(HexString, 1 + 2 * I, 1)
            c = CByte(Asc(StrDigit))
            ' The codes 48-57, 97-102 and 65-70 are the characters 0-9, a-f and A-F. The first
            ' digit of a pair becomes the high nibble. On a non-hex character the function beeps
            ' and stops; that byte keeps only what was already added, and all later bytes stay
            ' zero.
            If 48 <= c And c <= 57 Then
                byBuf(I) = CByte(&H10S * (c - 48))
            ElseIf 97 <= c And c <= 102 Then
                byBuf(I) = CByte(&H10S * (c - 97 + 10))
            ElseIf 65 <= c And c <= 70 Then
                byBuf(I) = CByte(&H10S * (c - 65 + 10))
            Else
                MyBeep()
                Exit For
            End If
            c = CByte(Asc(Mid(HexString, 1 + 2 * I + 1, 1)))
            If 48 <= c And c <= 57 Then
                byBuf(I) = CByte(byBuf(I) + (c - 48))
            ElseIf 97 <= c And c <= 102 Then
                byBuf(I) = CByte(byBuf(I) + (c - 97 + 10))
            ElseIf 65 <= c And c <= 70 Then
                byBuf(I) = CByte(byBuf(I) + (c - 65 + 10))
            Else
                MyBeep()
                Exit For
            End If
        Next I
        Return byBuf
    End Function

    Friend Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String

        ' The result has no trailing path separator. "C:\a\b\f.txt" gives "C:\a\b" on Windows.
        Dim I As Integer = InStrRev(FullFileName, IO.Path.DirectorySeparatorChar)
        ' Without any separator, the result is empty.
        If I = 0 Then Return ""
        Return Left(FullFileName, I - 1)

    End Function

    ''' <summary>
    ''' Returns only the innermost directory name and splits on a literal backslash. For example,
    ''' "C:\a\b\f.txt" gives "b", "b\f.txt" gives "b", and a bare file name gives "".
    ''' </summary>
    Friend Function ExtractDirectoryFromFullFileName(ByVal FullFileName As String) As String

        Dim I As Integer = InStrRev(FullFileName, "\")
        If I = 0 Then Return ""

        ExtractDirectoryFromFullFileName = Left(FullFileName, I - 1)

        I = InStrRev(ExtractDirectoryFromFullFileName, "\")
        If I = 0 Then Return ExtractDirectoryFromFullFileName

        Return Mid(ExtractDirectoryFromFullFileName, I + 1)

    End Function

    ''' <summary>
    ''' Drops leading path segments up to the first Slash and prefixes "..." until the label's font
    ''' measurement fits its client width. For example, "C:\a\b\file" tries "...a\b\file", then
    ''' "...b\file", then "...file". If that is still too wide, the text becomes empty, which ends
    ''' the loop.
    ''' </summary>
    Friend Function ShrinkTilItFits(ByVal FullPath As String, ByRef lbl As System.Windows.Forms.Label, _
            Optional ByVal Slash As Char = "\"c) As String

        Dim FormGraphics As System.Drawing.Graphics = lbl.CreateGraphics()
        Dim ClientW As Integer = lbl.ClientSize.Width
        Dim N As Long

        Do While FormGraphics.MeasureString(FullPath, lbl.Font).Width > ClientW
            N = InStr(FullPath, Slash)
            If N > 0 Then
                FullPath = "..." & Microsoft.VisualBasic.Right(FullPath, Len(FullPath) - N)
            Else
                FullPath = ""
            End If
        Loop

        FormGraphics.Dispose()
        Return FullPath

    End Function

    ''' <summary>
    ''' Spells an integer in English words by recursion. Exact tens, hundreds and thousands are
    ''' matched before the ranges, so they never get a "-zero" or "and zero" tail. For example, 42
    ''' is "forty-two", 305 is "three hundred and five", and 1050 is "one thousand and fifty".
    ''' </summary>
    Friend Function CardinalNumber(ByVal N As Integer) As String
        Select Case N
            ' Negative numbers recurse on the absolute value, so -7 gives "minus seven".
            Case Is < 0 : Return "minus " & CardinalNumber(-N)
            Case 0 : Return "zero"
            Case 1 : Return "one"
            Case 2 : Return "two"
            Case 3 : Return "three"
            Case 4 : Return "four"
            Case 5 : Return "five"
            Case 6 : Return "six"
            Case 7 : Return "seven"
            Case 8 : Return "eight"
            Case 9 : Return "nine"
            Case 10 : Return "ten"
            Case 11 : Return "eleven"
            Case 12 : Return "twelve"
            Case 13 : Return "thirteen"
            Case 14 : Return "fourteen"
            Case 15 : Return "fifteen"
            Case 16 : Return "sixteen"
            Case 17 : Return "seventeen"
            Case 18 : Return "eighteen"
            Case 19 : Return "nineteen"
            Case 20 : Return "twenty"
            Case 30 : Return "thirty"
            Case 40 : Return "forty"
            Case 50 : Return "fifty"
            Case 60 : Return "sixty"
            Case 70 : Return "seventy"
            Case 80 : Return "eighty"
            Case 90 : Return "ninety"
            Case 21 To 99 : Return CardinalNumber(Int(N \ 10) * 10) & "-" & CardinalNumber(N Mod 10)
            Case 100, 200, 300, 400, 500, 600, 700, 800, 900 : Return CardinalNumber(Int(N \ 100)) & " hundred"
            Case 101 To 999 : Return CardinalNumber(Int(N \ 100)) & " hundred and " & CardinalNumber(N Mod 100)
            Case 1000, 2000, 3000, 4000, 5000, 6000, 7000, 8000, 9000 : Return CardinalNumber(Int(N \ 1000)) & " thousand"
            ' Thousands with a remainder under 100 join with "and". Larger remainders join with a
            ' comma, so 2345 is "two thousand, three hundred and forty-five".
            Case 1001 To 1099, 2001 To 2099, 3001 To 3099, 4001 To 4099, 5001 To 5099, 6001 To 6099, 7001 To 7099, 8001 To 8099, 9001 To 9099 : Return CardinalNumber(Int(N \ 1000)) & " thousand and " & CardinalNumber(N Mod 1000)
            Case 1100 To 9999 : Return CardinalNumber(Int(N \ 1000)) & " thousand, " & CardinalNumber(N Mod 1000)
        End Select
        ' Reached for 10000 and above, which no case covers.
        Return "whole bunches"
    End Function

#End Region

#Region "Time Function"

    ''' <summary>
    ''' m_ElapsedTimeZero holds the counter reading from the previous ElapsedTime call.
    ''' m_ClockFrequency holds the counts per second, read once.
    ''' </summary>
    Private m_ElapsedTimeZero As Long
    ''' <summary>
    ''' Works as the first-call flag: it is set True once the frequency has been queried.
    ''' </summary>
    Private m_PerformanceCounterSupported As Boolean
    Private m_ClockFrequency As Long

    ''' <summary>
    ''' With Incremental True, returns seconds since the previous call. Otherwise, and always on the
    ''' first call, the zero point is reset to 0, so the result is the raw counter in seconds. Each
    ''' successful read moves the zero point to now. For example, a frequency of 10,000,000 and
    ''' 25,000,000 counts since the last call return 2.5.
    ''' </summary>
    Friend Function ElapsedTime(Optional ByVal Incremental As Boolean = True) As Double
        Dim lCounter As Long
        If Not m_PerformanceCounterSupported Then
            QueryPerformanceFrequency(m_ClockFrequency)
            m_PerformanceCounterSupported = True
            Incremental = False
        End If
        If QueryPerformanceCounter(lCounter) Then
            If Not Incremental Then m_ElapsedTimeZero = 0
            ElapsedTime = CDbl(lCounter - m_ElapsedTimeZero) / CDbl(m_ClockFrequency)
            m_ElapsedTimeZero = lCounter
        Else
            ' If the counter cannot be read, 0 is returned and the zero point is left unchanged.
            ElapsedTime = 0
        End If
    End Function

#End Region

#Region "SysMenu - Related Functions"

    ''' <summary>
    ''' Removes the last two entries of the form's system menu by position, the last one first so
    ''' the second position is still valid. It then redraws the menu bar so the change shows.
    ''' </summary>
    Friend Sub RemoveCloseButton(ByVal frmForm As Form)

        ' A bRevert of 0 asks for the window's modifiable copy of the menu rather than resetting
        ' it.
        Dim hSystemMenu As IntPtr = GetSystemMenu(frmForm.Handle, 0)

        If Not hSystemMenu.Equals(IntPtr.Zero) Then

            Dim iMenuItemCount As Integer = GetMenuItemCount(hSystemMenu)

            If iMenuItemCount > 0 Then

                RemoveMenu(hSystemMenu, iMenuItemCount - 1, MF_BYPOSITION Or MF_REMOVE)
                RemoveMenu(hSystemMenu, iMenuItemCount - 2, MF_BYPOSITION Or MF_REMOVE)

                DrawMenuBar(frmForm.Handle)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Blocks the calling thread. Seconds is converted to whole milliseconds, so 0.25 gives 250.
    ''' </summary>
    Friend Sub GoToSleep(ByVal Seconds As Single)
        Sleep(CInt(Seconds * 1000))
    End Sub

    Friend Sub Noop()
    End Sub

    Friend Sub GutTheSystemMenu(ByVal frmForm As Form)

        Dim hSystemMenu As IntPtr = GetSystemMenu(frmForm.Handle, 0)

        ' Acts only when the system menu has exactly seven entries. Positions are removed from
        ' highest to lowest, so each removal leaves the lower positions where they were.
        If GetMenuItemCount(hSystemMenu) = 7 Then

            RemoveMenu(hSystemMenu, 4, MF_BYPOSITION Or MF_REMOVE) 'Remove Close
            RemoveMenu(hSystemMenu, 2, MF_BYPOSITION Or MF_REMOVE) 'Remove Restore
            RemoveMenu(hSystemMenu, 1, MF_BYPOSITION Or MF_REMOVE) 'Remove Move
            RemoveMenu(hSystemMenu, 0, MF_BYPOSITION Or MF_REMOVE) 'Remove Size
            'And then don't you break a fingernail checking that code!
            DrawMenuBar(frmForm.Handle)

        End If

    End Sub

    Friend Sub TopMostest(ByVal frmForm As Form)

        'To raise this form above all the other stuff of our app (even other forms)
        'Very similar services as AlwaysOnTop except (if necessary) this Form is lifted above other
        'Forms within the application.

        SetWindowPos(CInt(frmForm.Handle), HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        ' Setting topmost and then not-topmost brings the window to the front of the z-order
        ' without leaving it permanently above other windows. The zero coordinates are ignored
        ' because of SWP_NOMOVE and SWP_NOSIZE.
        SetWindowPos(CInt(frmForm.Handle), HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)

    End Sub

#End Region

#Region "Windows INI - Related Functions"

    Friend Function IsDigits(ByVal str As String) As Boolean
        'True if string is 1 or more digits 0-9, False otherwise
        Dim S As String

        'False if no string (0 digits)
        If Len(str) = 0 Then Return False

        'Look at each character in the string.  If all are
        'digits, this string is a digit like its sisters
        For i As Integer = 1 To Len(str)
            S = Mid$(str, i, 1) 'Look at each character in the string
            If S < "0" Or S > "9" Then Return False 'Not a digit, not this party
        Next

        Return True

    End Function

    ''' <summary>
    ''' Fills a NUL buffer of MAX_PATH + 1 characters and keeps the number of characters the API
    ''' reports. A return of 0 yields an empty string.
    ''' </summary>
    Friend Function GetSystemDirectory() As String

        Dim x As Long
        Dim FullSysDir As String

        FullSysDir = New String(vbNullChar, MAX_PATH + 1)
        x = GetSystemDirectoryA(FullSysDir, Len(FullSysDir))
        Return Left(FullSysDir, CInt(x))

    End Function

    ''' <summary>
    ''' Uses the same buffer and trimming approach as GetSystemDirectory.
    ''' </summary>
    Friend Function GetWindowsDirectory() As String

        Dim x As Long
        Dim FullWinDir As String

        FullWinDir = New String(vbNullChar, MAX_PATH + 1)
        x = GetWindowsDirectoryA(FullWinDir, Len(FullWinDir))
        Return Left(FullWinDir, CInt(x))

    End Function

    ''' <summary>
    ''' Reads into a 256-space buffer and cuts at the NUL the API writes after the text, so longer
    ''' values come back truncated. A missing key yields DefStr.
    ''' </summary>
    Friend Function ReadINIString(ByVal Filename As String, _
            ByVal SectionName As String, _
            ByVal KeyName As String, Optional ByVal DefStr As String = "") As String

        Dim Str As String

        Str = Space(256)
        GetPrivateProfileString(SectionName, KeyName, DefStr, _
              Str, Len(Str), Filename)
        ReadINIString = ExtractStringFromString(Str)

    End Function

    ''' <summary>
    ''' Writes one key; the API creates the file or section if it does not exist.
    ''' </summary>
    Friend Sub WriteINIString(ByVal Filename As String, _
            ByVal SectionName As String, _
                   ByVal KeyName As String, _
                   ByVal Value As String)

        WritePrivateProfileString(SectionName, KeyName, _
                 Value, Filename)

    End Sub

    ''' <summary>
    ''' WholeSection is passed through unchanged and replaces the section's contents, so it must
    ''' already be NUL-separated key=value strings. The argument order here differs from
    ''' WriteINIString, with Filename last.
    ''' </summary>
    Friend Sub WriteINISection(ByVal SectionName As String, _
            ByVal WholeSection As String, ByVal Filename As String)

        WritePrivateProfileSection(SectionName, WholeSection, _
                 Filename)

    End Sub

    ''' <summary>
    ''' DefLong is narrowed with CInt, so a default outside the Integer range raises an overflow. A
    ''' missing key returns the default.
    ''' </summary>
    Friend Function ReadINIInt(ByVal Filename As String, _
            ByVal SectionName As String, _
            ByVal KeyName As String, Optional ByVal DefLong As Long = -1) As Long
        Return GetPrivateProfileInt(SectionName, KeyName, CInt(DefLong), Filename)
    End Function

#End Region

    ''' <summary>
    ''' Decodes Length bytes starting at Start as UTF-16 little-endian, so Length counts bytes, two
    ''' per character.
    ''' </summary>
    Friend Function BytesToString(ByVal Bytes() As Byte, ByVal Start As Integer, ByVal Length As Integer) As String
        Return System.Text.Encoding.Unicode.GetString(Bytes, Start, Length)
    End Function

End Module
