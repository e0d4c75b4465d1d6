Option Compare Text

Imports System.Runtime.InteropServices

Module Functions

    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const SC_CONTEXTHELP As Integer = &HF180
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOMOVE As Integer = 2
    Private Const SWP_NOSIZE As Integer = 1
    Private Const SWP_NOACTIVATE As Integer = 16
    Private Const SWP_SHOWWINDOW As Integer = 64
    Private Const MF_BYPOSITION As Integer = &H400
    Private Const MF_REMOVE As Integer = &H1000
    Private Const MAX_PATH As Integer = 260

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
    End Function

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function GetSystemMenu Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal bRevert As Integer) As IntPtr
    Private Declare Function GetMenuItemCount Lib "user32.dll" (ByVal hMenu As IntPtr) As Integer
    Private Declare Function DrawMenuBar Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function RemoveMenu Lib "user32.dll" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer
    Public Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDc As IntPtr, ByVal funct As Integer) As Integer
    Private Declare Function GetSystemDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer
    Private Declare Function GetWindowsDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal sSection As String, ByVal sKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Private m_MasterSilencer As Boolean = False

    Friend Sub WhatsThisMode(ByVal Form As Form)
        ' PostMessage only queues the request and returns at once, so the form enters help mode
        ' after this call returns. A False result raises a Win32Exception built from the last
        ' Win32 error.
        If PostMessage(Form.Handle, WM_SYSCOMMAND, SC_CONTEXTHELP, 0&) = 0 Then
            Throw New System.ComponentModel.Win32Exception()
        End If
    End Sub

    ''' <summary>
    ''' A stored value that fails to convert jumps to the label, which leaves the remaining
    ''' properties as they were, so a bad registry entry never stops startup.
    ''' </summary>
    Friend Sub GetAppScreenLocation(ByVal RegName As String, ByVal frmMain As Form)
        Dim ScreenWidth As Integer, ScreenHeight As Integer

        'Get the window location (not really security sensitive because the
        'worst positioning they could do is put the window off screen; so we
        'won't use GetAppSetting() to guard against tampering with the registry

        On Error GoTo Err_GetLocation

        frmMain.WindowState = GetSetting(RegName, "Settings", "MainWindowState", FormWindowState.Normal)
        ScreenWidth = Screen.PrimaryScreen.Bounds.Width
        ScreenHeight = Screen.PrimaryScreen.Bounds.Height
        ' Each stored value is clamped to the primary screen. On a 1920 by 1080 screen, Left stays
        ' within 0 to 1728 and Width within 192 to 1920, so the window cannot be restored wholly
        ' off screen or shrunk to nothing.
        frmMain.Left = iBound(0&, GetSetting(RegName, "Settings", "MainLeft", 0&), 0.9 * ScreenWidth)
        frmMain.Top = iBound(0&, GetSetting(RegName, "Settings", "MainTop", 0&), 0.9 * ScreenHeight)
        frmMain.Width = iBound(0.1 * ScreenWidth, GetSetting(RegName, "Settings", "MainWidth", 400), ScreenWidth)
        frmMain.Height = iBound(0.1 * ScreenHeight, GetSetting(RegName, "Settings", "MainHeight", 300), ScreenHeight)
Err_GetLocation:

    End Sub

    Friend Sub SetAppScreenLocation(ByVal RegName As String, ByVal frmMain As Form)

        ' A minimized state is never saved, so the next start never opens minimized.
        If frmMain.WindowState <> FormWindowState.Minimized Then
            SaveSetting(RegName, "Settings", "MainWindowState", frmMain.WindowState)
        End If
        ' Bounds are saved only in the normal state, so maximizing keeps the last normal size and
        ' position for the next restore.
        If frmMain.WindowState = FormWindowState.Normal Then
            SaveSetting(RegName, "Settings", "MainLeft", frmMain.Left)
            SaveSetting(RegName, "Settings", "MainTop", frmMain.Top)
            SaveSetting(RegName, "Settings", "MainWidth", frmMain.Width)
            SaveSetting(RegName, "Settings", "MainHeight", frmMain.Height)
        End If

    End Sub

    '''<summary>Returns True if running in the interpretive environment (Visual Studio .NET)</summary>
    Public Function RunningUnderIDE() As Boolean
        Return Debugger.IsAttached
    End Function

    '''<summary> Deal with printer's stupid hard margins </summary>
    Public Sub GetHardMargins(ByVal hDC As IntPtr, ByRef LeftMargin As Integer, ByRef TopMargin As Integer, ByRef RightMargin As Integer, ByRef BottomMargin As Integer)
        Dim xdpi As Integer, ydpi As Integer
        Dim xFixed As Integer, yFixed As Integer
        Dim xMaxPrintable As Integer, ymaxPrintable As Integer

        xFixed = GetDeviceCaps(hDC, 112)
        xdpi = GetDeviceCaps(hDC, 88)
        ' Each margin is a device value divided by the dpi value and then multiplied by 100. With
        ' xFixed 150 and xdpi 600 the left margin is 0.25 times 100, which is 25. A zero dpi value
        ' gives a quotient that fails on conversion to Integer.
        LeftMargin = (xFixed / xdpi) * 100
        xMaxPrintable = GetDeviceCaps(hDC, 110)
        Dim xMarginReserved As Integer
        xMarginReserved = GetDeviceCaps(hDC, 8)
        ' The right margin is what is left of xMaxPrintable after xFixed and xMarginReserved,
        ' scaled the same way. For example, 5100 minus 150 minus 4800 is 150, and 150 over 600
        ' gives 25.
        RightMargin = ((xMaxPrintable - xFixed - xMarginReserved) / xdpi) * 100

        yFixed = GetDeviceCaps(hDC, 113)
        ydpi = GetDeviceCaps(hDC, 90)
        TopMargin = (yFixed / ydpi) * 100
        ymaxPrintable = GetDeviceCaps(hDC, 111)
        Dim ymarginReserved As Integer
        ymarginReserved = GetDeviceCaps(hDC, 10)
        BottomMargin = (ymaxPrintable - yFixed - ymarginReserved) / ydpi * 100
    End Sub

    '''<summary> Sets Windows update lock on the specified control; normally this is the main form </summary>
    Friend Sub LockWindow(ByVal ctl As Control)
        ' Windows allows only one locked window at a time, so each call must be paired with
        ' UnlockWindow before another window is locked.
        LockWindowUpdate(ctl.Handle.ToInt32)
    End Sub

    '''<summary> Unlocks Windows update lock </summary>
    Friend Sub UnlockWindow()
        LockWindowUpdate(0)
    End Sub

    '''<summary>Returns "" or "s" depending on whether N is one or plural, for words such as File(s)</summary>
    ''' <param name="N">The number of things, e.g. files, or files selected.</param>
    ''' <returns>English plural suffix "s" or empty string for one.</returns>
    ''' <remarks>For English-speaking countries only.</remarks>
    Friend Function SIfPlural(ByVal N As Integer) As String
        ' Only exactly 1 is singular. Zero and negative counts get "s", as in "0 files".
        Return IIf(N = 1, "", "s")
    End Function

    ''' <summary>Returns largest item in an array of Longs</summary>
    Friend Function iMax(ByVal ParamArray LongsIn() As Integer) As Integer
        Dim Index As Integer, Max As Integer

        ' An empty argument list fails on LongsIn(0) with an index error, so at least one value is
        ' required.
        Max = UBound(LongsIn)
        iMax = LongsIn(0)
        For Index = 1 To Max
            If LongsIn(Index) > iMax Then iMax = LongsIn(Index)
        Next Index
    End Function

    '''<summary>Returns smallest item in an array of Longs</summary>
    Friend Function iMin(ByVal ParamArray LongsIn() As Integer) As Integer
        Dim Index As Integer, Max As Integer

        ' As in iMax, at least one value is required.
        Max = UBound(LongsIn)
        iMin = LongsIn(0)
        For Index = 1 To Max
            If LongsIn(Index) < iMin Then iMin = LongsIn(Index)
        Next Index
    End Function

    '''<summary>Forces Value to be between LowLimit and HighLimit inclusive</summary>
    Friend Function iBound(ByVal LowLimit As Integer, ByRef Value As Integer, ByVal HighLimit As Integer) As Integer
        ' Value is ByRef, so a variable passed in is clamped in place as well as returned.
        If Value < LowLimit Then
            Value = LowLimit
        ElseIf Value > HighLimit Then
            Value = HighLimit
        End If
        Return Value
    End Function

    '''<summary> Returns the bigger of two doubles </summary>
    Friend Function dMax(ByVal X As Double, ByVal Y As Double) As Double
        Return IIf(X > Y, X, Y)
    End Function

    '''<summary>Returns the smaller of two doubles</summary>
    Friend Function dMin(ByVal X As Double, ByVal Y As Double) As Double
        Return IIf(X < Y, X, Y)
    End Function

    '''<summary> Returns the bigger of two singles </summary>
    Friend Function sMax(ByVal X As Single, ByVal Y As Single) As Single
        Return IIf(X > Y, X, Y)
    End Function

    '''<summary>Returns the smaller of two singles</summary>
    Friend Function sMin(ByVal X As Single, ByVal Y As Single) As Single
        Return IIf(X < Y, X, Y)
    End Function

    '''<summary>Returns a Value if it's between LowLimit and HighLimit, or returns the limit that Value is beyond.</summary>
    Friend Function fBound(ByVal LowLimit As Single, ByVal Value As Single, ByVal HighLimit As Single) As Single
        If Value < LowLimit Then Return LowLimit
        If Value > HighLimit Then Return HighLimit
        Return Value
    End Function

    '''<summary>Returns a Value if it's between LowLimit and HighLimit, or returns the limit that Value is beyond.</summary>
    Friend Function dBound(ByVal LowLimit As Double, ByVal Value As Double, ByVal HighLimit As Double) As Double
        If Value < LowLimit Then Return LowLimit
        If Value > HighLimit Then Return HighLimit
        Return Value
    End Function

    '''<summary>Formats a float string nicely, with a guaranteed minimum and maximum number of digits after the decimal point.</summary>
    ''' <param name="Value">The decimal value to format.</param>
    ''' <param name="MinDigits">The minimum number of digits to display after the decimal point. Trailing zeros will be added to make up the minimum number of digits.</param>
    ''' <param name="MaxDigits">The maximum number of digits to show after the decimal point, will round up when necessary.</param>
    ''' <remarks>This function doesn't try to emulate the other number formatting functions; it just makes pretty decimal points.</remarks>
    Friend Function FloatOut(ByVal Value As Single, Optional ByVal MinDigits As Integer = 1, Optional ByVal MaxDigits As Integer = 2) As String
        Dim Index As Integer

        ' Left cuts "0.000000" to 2 + MaxDigits characters. MaxDigits 2 gives the pattern "0.00",
        ' and anything above 6 still gives six places.
        FloatOut = Format(Value, Left("0.000000", 2 + MaxDigits))
        ' Trailing zeros are dropped down to MinDigits places. With the defaults, 3.5 becomes
        ' "3.50" and then "3.5". With MinDigits 0, 3 becomes "3.00", then "3.", and then "3".
        For Index = MaxDigits To MinDigits + 1 Step -1
            If Right(FloatOut, 1) <> "0" Then Exit For
            FloatOut = Left(FloatOut, Len(FloatOut) - 1)
        Next Index
        If Right(FloatOut, 1) = "." Then FloatOut = Left(FloatOut, Len(FloatOut) - 1)
    End Function

    '''<summary>Beeps unless silences is turned on</summary>
    Friend Sub MyBeep()
        If Not m_MasterSilencer Then Beep()
    End Sub

    '''<summary>If a string is null-terminated, this returns the string up to the terminator.
    ''' Useful for converting API output to usable form.</summary>
    Friend Function ExtractStringFromString(ByVal lpName As String) As String
        Dim nullpos As Integer

        'Find the null character at the end if it's there
        nullpos = InStr(lpName, Chr(0), CompareMethod.Text)
        If nullpos = 0 Then
            Return lpName
        Else
            Return Left(lpName, nullpos - 1)
        End If
    End Function

    '''<summary>Extracts the file name from a full path, also removes the extension if asked to.</summary>
    ''' <param name="FullPath">The full path from which to extract the name</param>
    Friend Function ExtractFileNameFromPath(ByVal FullPath As String, Optional ByVal Extension As Boolean = False) As String
        Dim TempPath As String
        Dim Index As Integer

        ' Text after an embedded null is dropped before searching, so API buffers can be passed in
        ' directly.
        TempPath = ExtractStringFromString(FullPath)
        ' Only a backslash separates folders. "C:\a\b.txt" gives "b", or "b.txt" when Extension is
        ' True. A name whose only dot comes first, such as ".ini", becomes empty.
        Index = InStrRev(TempPath, "\", , CompareMethod.Text)
        If Index > 0 Then TempPath = Right(TempPath, Len(TempPath) - Index)
        If Not Extension Then
            Index = InStrRev(TempPath, ".", , CompareMethod.Text)
            If Index > 0 Then TempPath = Left(TempPath, Index - 1)
        End If
        Return TempPath
    End Function

    '''<summary>Converts a number into hex, and pads it with zeros so the format stays consistent. May RETURN FEWER DIGITS THAN LENGTH.</summary>
    ''' <param name="Value">The number to convert to hex, reading ignored left of binary point.</param>
    ''' <param name="Length">The minimum number of desired digits.</param>
    Friend Function HexOut(ByVal Value As Integer, Optional ByVal Length As Integer = 8) As String
        ' Right keeps the low-order digits, so a longer hex result is cut rather than padded.
        ' HexOut(255, 4) is "00FF", but HexOut(&H12345, 4) is "2345". A negative value such as -1
        ' starts as "FFFFFFFF" before cutting.
        Return Right(StrDup(Length, "0") & Hex(Value), Length)
    End Function

    ''' <summary>Converts a string of pairs of hexadecimal digits into a byte array. Use BytesToString to convert back to a string.</summary>
    Friend Function HexIn(ByVal HexString As String) As Object
        Dim ByteCount As Integer, Index As Integer, Value As Byte
        Dim c As String

        'If the hex is out of sync (missing a left zero) add it
        If Len(HexString) Mod 2 <> 0 Then
            ' "ABC" becomes "0ABC" and yields the bytes &H0A and &HBC.
            HexString = "0" & HexString
        End If
        'Set the required array size based on the length of the string
        ByteCount = Len(HexString) \ 2
        ' An empty string gives ByteCount 0 and an empty array.
        Dim Bytes(0 To ByteCount - 1) As Byte
        For Index = 0 To ByteCount - 1
            c = Mid(HexString, 1 + 2 * Index, 1)
            'First Hex digit
            Value = Asc(c)
            If Asc("0") <= Value And Value <= Asc("9") Then
                Bytes(Index) = 16 * (Value - Asc("0"))
            ElseIf Asc("a") <= Value And Value <= Asc("f") Then
                Bytes(Index) = 16 * (Value - Asc("a") + 10)
            ElseIf Asc("A") <= Value And Value <= Asc("F") Then
                Bytes(Index) = 16 * (Value - Asc("A") + 10)
            Else
                ' The array keeps its full length, and this byte and all later ones stay zero.
                Call MyBeep()
                Exit For
            End If
            ' Second Hex digit
            Value = Asc(Mid(HexString, 1 + 2 * Index + 1, 1))
            If Asc("0") <= Value And Value <= Asc("9") Then
                Bytes(Index) = Bytes(Index) + (Value - Asc("0"))
            ElseIf Asc("a") <= Value And Value <= Asc("f") Then
                Bytes(Index) = Bytes(Index) + (Value - Asc("a") + 10)
            ElseIf Asc("A") <= Value And Value <= Asc("F") Then
                Bytes(Index) = Bytes(Index) + (Value - Asc("A") + 10)
            Else
                ' This byte keeps only its first digit's value, and all later bytes stay zero.
                Call MyBeep()
                Exit For
            End If
        Next Index
        ' BytesToString decodes UTF-16, so the round trip works on little-endian pairs. For
        ' example, "4100" gives &H41 and &H00, which decode to "A".
        Return Bytes
    End Function

    '''<summary> Extracts the path from a full file name </summary>
    Friend Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String
        Dim Index As Integer

        ' The result has no trailing backslash. "C:\a\b.txt" gives "C:\a", "C:\b.txt" gives "C:",
        ' and a name with no backslash gives "".
        Index = InStrRev(FullFileName, "\", , CompareMethod.Text)
        If Index = 0 Then
            Return ""
        Else
            Return Left(FullFileName, Index - 1)
        End If
    End Function

    '''<summary> Extracts the topmost directory from a full file name </summary>
    Friend Function ExtractDirectoryFromFullFileName(ByVal FullFileName As String) As String
        Dim Index As Integer, s1 As String

        ' This returns the name of the folder holding the file. "C:\a\b.txt" gives "a", and
        ' "C:\b.txt" gives "C:".
        Index = InStrRev(FullFileName, "\", , CompareMethod.Text)
        If Index = 0 Then
            Return ""
        Else
            s1 = Left(FullFileName, Index - 1)
            Index = InStrRev(s1, "\", , CompareMethod.Text)
            If Index = 0 Then
                Return s1
            Else
                Return Mid(s1, Index + 1)
            End If
        End If
    End Function

    '''<summary> Shortens a full path string so that it will fit as a label on a fixed length text control</summary>
    Friend Function ShrinkTilItFits(ByVal FullPath As String, ByRef lbl As Label, Optional ByVal Slash As Char = "\"c) As String
        Dim gr As Graphics, Width As Integer, Index As Long

        gr = lbl.CreateGraphics()
        Width = lbl.ClientSize.Width
        ' Each pass removes everything up to and including the first Slash and prefixes "...". So
        ' "C:\a\b.txt" becomes "...a\b.txt" and then "...b.txt". With no Slash left, the text
        ' becomes "", which ends the loop.
        Do While gr.MeasureString(FullPath, lbl.Font).Width > Width
            Index = InStr(FullPath, Slash, CompareMethod.Text)
            If Index > 0 Then
                FullPath = "..." & Right(FullPath, Len(FullPath) - Index)
            Else
                FullPath = ""
            End If
        Loop
        gr.Dispose()
        Return FullPath
    End Function

    '''<summary> Returns a string with the number (up to nine thousand nine hundred ninety-nine) spelled out in English. </summary>
    ''' <remarks>Somebody really should write a version of this for languages that are more complicated than English.</remarks>
    Friend Function CardinalNumber(ByVal N As Integer) As String

        ' Case order matters here. Exact tens, hundreds and thousands must match before the 21 To
        ' 99, 101 To 999 and 1100 To 9999 ranges. For example, 1050 gives "one thousand and
        ' fifty", and 1234 gives "one thousand, two hundred and thirty-four". Above 9999 the
        ' result is "whole bunches", and below -9999 it is "minus whole bunches".
        Select Case N
            Case Is < 0
                Return "minus " & CardinalNumber(-N)
            Case 0
                Return "zero"
            Case 1
                Return "one"
            Case 2
                Return "two"
            Case 3
                Return "three"
            Case 4
                Return "four"
            Case 5
                Return "five"
            Case 6
                Return "six"
            Case 7
                Return "seven"
            Case 8
                Return "eight"
            Case 9
                Return "nine"
            Case 10
                Return "ten"
            Case 11
                Return "eleven"
            Case 12
                Return "twelve"
            Case 13
                Return "thirteen"
            Case 14
                Return "fourteen"
            Case 15
                Return "fifteen"
            Case 16
                Return "sixteen"
            Case 17
                Return "seventeen"
            Case 18
                Return "eighteen"
            Case 19
                Return "nineteen"
            Case 20
                Return "twenty"
            Case 30
                Return "thirty"
            Case 40
                Return "forty"
            Case 50
                Return "fifty"
            Case 60
                Return "sixty"
            Case 70
                Return "seventy"
            Case 80
                Return "eighty"
            Case 90
                Return "ninety"
            Case 21 To 99
                Return CardinalNumber(Int(N \ 10) * 10) & "-" & CardinalNumber(N Mod 10)
            Case 100, 200, 300, 400, 500, 600, 700, 800, 900
                Return CardinalNumber(Int(N \ 100)) & " hundred"
            Case 101 To 999
                Return CardinalNumber(Int(N \ 100)) & " hundred and " & CardinalNumber(N Mod 100)
            Case 1000, 2000, 3000, 4000, 5000, 6000, 7000, 8000, 9000
                Return CardinalNumber(Int(N \ 1000)) & " thousand"
            Case 1001 To 1099, 2001 To 2099, 3001 To 3099, 4001 To 4099, 5001 To 5099, 6001 To 6099, 7001 To 7099, 8001 To 8099, 9001 To 9099
                Return CardinalNumber(Int(N \ 1000)) & " thousand and " & CardinalNumber(N Mod 1000)
            Case 1100 To 9999
                Return CardinalNumber(Int(N \ 1000)) & " thousand, " & CardinalNumber(N Mod 1000)
            Case Else
                Return "whole bunches"
        End Select

    End Function

    ''' <summary>If you remove the system menu (not advisable) this code disables the close button</summary>
    Friend Sub RemoveCloseButton(ByVal frmForm As Form)
        Dim hMenu As IntPtr
        Dim MenuItemCount As Integer

        hMenu = GetSystemMenu(frmForm.Handle, 0)
        If Not hMenu.Equals(IntPtr.Zero) Then
            MenuItemCount = GetMenuItemCount(hMenu)
            If MenuItemCount > 0 Then
                ' Remove menu and redraw menu bar
                RemoveMenu(hMenu, MenuItemCount - 1, MF_BYPOSITION Or MF_REMOVE)
                RemoveMenu(hMenu, MenuItemCount - 2, MF_BYPOSITION Or MF_REMOVE)
                Call DrawMenuBar(frmForm.Handle)
            End If
        End If
    End Sub

    '''<summary>Allows other tasks to run for approximately the specified length of time as the current task is suspended.</summary>
    ''' <remarks>Somewhere, somehow, Microsoft managed to lose the original Sleep function. Windows 8 will resurrect it;
    ''' until then, we can resurrect it ourselves.</remarks>
    Friend Sub GoToSleep(ByVal Seconds As Single)
        ' This blocks the calling thread. 0.25 seconds becomes 250 milliseconds, and a call on the
        ' UI thread freezes the window for that time.
        Sleep(Seconds * 1000F)
    End Sub

    '''<summary>This subroutine shows how to remove menu items from the system menu
    ''' so that closing the program will ONLY be accomplished by something the programmer
    ''' allows. Its use isn't recommended. One alternative is to leave the system menu
    ''' functional for the most part, but put a Closing method on the form so you get stuck
    ''' in the program until you intentionally press some button Closes the form. Or, naturally
    ''' you could use a custom control menu altogether and totally remove the system menu,
    ''' but that probably isn't friendly to power users. Having the system menu functional
    ''' lets the user save short cuts on the desktop to particular files, so pressing the
    ''' file will start the program and open that file, bringing up the program if it's already
    ''' running.
    ''' </summary>
    Friend Sub GutTheSystemMenu(ByVal frmForm As Form)
        Dim hMenu As IntPtr

        hMenu = GetSystemMenu(frmForm.Handle, 0)
        ' A menu without exactly seven items is left untouched, because removal by position would
        ' otherwise hit different items.
        If GetMenuItemCount(hMenu) <> 7 Then Return
        ' Positions are removed highest first, so the lower positions do not shift between calls.
        RemoveMenu(hMenu, 4, MF_BYPOSITION Or MF_REMOVE)
        RemoveMenu(hMenu, 2, MF_BYPOSITION Or MF_REMOVE)
        RemoveMenu(hMenu, 1, MF_BYPOSITION Or MF_REMOVE)
        RemoveMenu(hMenu, 0, MF_BYPOSITION Or MF_REMOVE)
        Call DrawMenuBar(frmForm.Handle)
    End Sub

    ''' <remarks>Sometimes you want to bring the form to the front of the screen.</remarks>
    Friend Sub TopMostest(ByVal frmForm As Form)
        ' Making the window topmost and then clearing that raises it to the top of the normal
        ' z-order without leaving it always on top. SWP_NOMOVE and SWP_NOSIZE stop the zero
        ' coordinates from being applied.
        SetWindowPos(frmForm.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        SetWindowPos(frmForm.Handle, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    '''<summary>Returns True if the entire string consists of digits.</summary>
    Friend Function IsDigits(ByVal str As String) As Boolean
        ' An empty string counts as not all digits.
        If Len(str) = 0 Then Return False
        For i = 1 To Len(str)
            Dim c As String
            c = Mid(str, i, 1)
            If c < "0" Or c > "9" Then Return False
        Next
        Return True
    End Function

    '''<summary>Gets the System Directory, which includes such things as the TaskManager (.exe), cmd (command line) dlls, etc.</summary>
    Public Function GetSystemDirectory() As String
        Dim RetVal As Long
        Dim TempStr As String

        ' 261 characters leaves room for a MAX_PATH path plus its terminator. The return value is
        ' the copied length, so Left drops the padding, and a failed call returning 0 gives "".
        TempStr = New String(Chr(0), 261)
        RetVal = GetSystemDirectoryA(TempStr, Len(TempStr))
        GetSystemDirectory = Left$(TempStr, RetVal)
    End Function

    '''<summary>Gets the Windows directory, which is usually C:\WINDOWS but could be C:/WINNT, etc..</summary>
    Public Function GetWindowsDirectory() As String
        Dim RetVal As Long
        Dim TempStr As String

        ' This uses the same buffer rule as GetSystemDirectory.
        TempStr = New String(Chr(0), 261)
        RetVal = GetWindowsDirectoryA(TempStr, Len(TempStr))
        GetWindowsDirectory = Left$(TempStr, RetVal)
    End Function

    '''<summary>Reads a string value from a section/key of an INI file</summary>
    Public Function ReadINIString(ByVal Filename As String, ByVal SectionName As String, ByVal KeyName As String, Optional ByVal DefStr As String = "") As String
        Dim Ret As String

        ' Values longer than the 256-character buffer holds are cut short, and a missing key
        ' yields DefStr.
        Ret = Space(256)
        GetPrivateProfileString(SectionName, KeyName, DefStr, Ret, Len(Ret), Filename)
        Return ExtractStringFromString(Ret)
    End Function


    '''<summary>Writes a string value to a section/key of an INI file</summary>
    Public Sub WriteINIString(ByVal Filename As String, ByVal SectionName As String, ByVal KeyName As String, ByVal Value As String)
        WritePrivateProfileString(SectionName, KeyName, Value, Filename)
    End Sub


    '''<summary>Reads an integer value from a section/key of an INI file</summary>
    Public Function ReadINIInt(ByVal Filename As String, ByVal SectionName As String, ByVal KeyName As String, Optional ByVal DefLong As Long = -1) As Long
        Dim Ret As Long

        ' A missing key returns DefLong.
        Ret = GetPrivateProfileInt(SectionName, KeyName, DefLong, Filename)
        Return Ret
    End Function

    '''<summary> Maps Length bytes, starting at Start, of an unsigned array
    ''' of bytes to a string. </summary>
    Public Function BytesToString(ByVal Bytes() As Byte, ByVal Start As Integer, ByVal Length As Integer) As String
        ' Bytes are read as UTF-16, two per character, so 4 bytes give 2 characters. An odd Length
        ' leaves a final half character, which decodes as a replacement character.
        Return System.Text.Encoding.Unicode.GetString(Bytes, Start, Length)
    End Function


End Module
