Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Module Functions

#Region "Windows Calls"
    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const SC_CONTEXTHELP As Integer = &HF180
    Private Declare Auto Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOMOVE As Integer = 2
    Private Const SWP_NOSIZE As Integer = 1
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Private Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer

    Private Declare Function GetSystemMenu Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal bRevert As Integer) As IntPtr

    Private Const MF_BYPOSITION As Integer = &H400
    Private Const MF_REMOVE As Integer = &H1000
    Private Declare Function GetMenuItemCount Lib "user32.dll" (ByVal hMenu As IntPtr) As Integer
    Private Declare Function DrawMenuBar Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function RemoveMenu Lib "user32.dll" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer

    Private Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer

    Private Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDc As IntPtr, ByVal funct As Integer) As Integer
    Private Const MAX_PATH As Integer = 260

#Region "INI File"
    Private Declare Function GetSystemDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer
    Private Declare Function GetWindowsDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal sSection As String, ByVal sKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Boolean
#End Region

#End Region

#Region "Windows Cleanup"
    ''' <summary>
    ''' PostMessage only queues the command, so help mode starts once the form's message loop
    ''' handles it. A failed post throws.
    ''' </summary>
    Friend Sub WhatsThisMode(ByVal Form As Form)


        'Turn a form to a question form, WinHelp Style.

        If PostMessage(Form.Handle, WM_SYSCOMMAND, SC_CONTEXTHELP, 0) = False Then

            Throw New Win32Exception
        End If

    End Sub

#End Region

#Region "Registry Access"
    'Registry keys can only be accessed with full path names. Except that they cannot start
    ' with a backslash. I do not know why this is.

    Friend Function GetRegistryStringValue(ByVal MachineOrUser As String, ByVal KeyName As String, ByVal ValueName As String, ByVal DefaultValue As String) As String
        Dim RegKey As Microsoft.Win32.RegistryKey

        Select Case MachineOrUser
            Case "HKEY_LOCAL_MACHINE"
                ' OpenSubKey opens the machine key read-only and gives Nothing when it is absent.
                ' For the user hive, CreateSubKey creates the key when absent, so even a lookup
                ' leaves an empty key behind. Under Option Compare Text the hive names
                ' match without regard to case.
                RegKey = My.Computer.Registry.LocalMachine.OpenSubKey(KeyName)
            Case "HKEY_CURRENT_USER"
                RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(KeyName)
            Case Else
                Return DefaultValue
        End Select

        If RegKey Is Nothing Then Return DefaultValue
        Try
            Return CType(RegKey.GetValue(ValueName, DefaultValue), String)
        Finally
            RegKey.Close()
        End Try
    End Function
#End Region

#Region "Screen Location"

    'You don't want a form wandering around the screen between sessions. Store its Left, Top and Heigh and width.

    Friend Sub SetAppScreenLocation(ByVal RegName As String, ByVal frmMain As Form)

        'Store this App's current place on the monitor.
        On Error GoTo Whoops
        Dim RegKey As Microsoft.Win32.RegistryKey

        ' Errors here and in the overload below go to Whoops and are ignored, so saving never
        ' raises.
        RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegName)
        SetAppScreenLocation(RegKey, frmMain)
Whoops:
        If RegKey IsNot Nothing Then RegKey.Close()
    End Sub

    Friend Sub SetAppScreenLocation(ByRef RegKey As Microsoft.Win32.RegistryKey, ByVal frmMain As Form)

        'Store this App's current place on the monitor.

        With RegKey
            ' Minimized is never saved, so the next start does not open minimized. Bounds are
            ' saved only in Normal, so a maximized size never replaces the remembered normal size.
            If frmMain.WindowState <> FormWindowState.Minimized Then
                .SetValue("MainWindowState", frmMain.WindowState)
            End If
            'Save height/width state if not minimized or maximized
            If frmMain.WindowState = FormWindowState.Normal Then
                .SetValue("MainLeft", frmMain.Left.ToString)
                .SetValue("MainTop", frmMain.Top.ToString)
                .SetValue("MainWidth", frmMain.Width.ToString)
                .SetValue("MainHeight", frmMain.Height.ToString)

            End If
        End With

    End Sub

    Friend Sub GetAppScreenLocation(ByVal RegName As String, ByVal frmMain As Form)
        Dim RegKey As Microsoft.Win32.RegistryKey

        'Get this App's stored place on the monitor.

        On Error GoTo Whoops
        ' CreateSubKey creates the key if it is absent, so a first run reads an empty key and gets
        ' the defaults.
        RegKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegName)
        GetAppScreenLocation(RegKey, frmMain)
Whoops:
        If RegKey IsNot Nothing Then RegKey.Close()
    End Sub

    Friend Sub GetAppScreenLocation(ByVal RegKey As Microsoft.Win32.RegistryKey, ByRef frmMain As Form)

        'Get this App's stored place on the monitor.

        On Error GoTo Whoops
        Dim ScreenW As Integer
        Dim ScreenH As Integer




        With RegKey
            ' Only the text "Maximized" restores a maximized window. A missing value or any other
            ' state, including Minimized, gives Normal.
            Select Case CType(.GetValue("MainWindowState", "Normal"), String)
                Case "Maximized"
                    frmMain.WindowState = FormWindowState.Maximized
                Case Else
                    frmMain.WindowState = FormWindowState.Normal
            End Select
            ScreenW = Screen.PrimaryScreen.Bounds.Width
            ScreenH = Screen.PrimaryScreen.Bounds.Height
            With frmMain
                ' Each stored value is clamped to the primary screen, so a position saved on a
                ' monitor that is no longer there still lands on view. On a 1920x1080 screen, Left
                ' stays in 0..1728, Top in 0..972, Width in 192..1920 and Height in 108..1080.
                .Left = iBound(0, CInt(RegKey.GetValue("MainLeft", 0)), CInt(0.9 * ScreenW))
                .Top = iBound(0, CInt(RegKey.GetValue("MainTop", 0)), CInt(0.9 * ScreenH))
                .Width = iBound(CInt(0.1 * ScreenW), CInt(RegKey.GetValue("MainWidth", 600)), ScreenW)
                .Height = iBound(CInt(0.1 * ScreenH), CInt(RegKey.GetValue("MainHeight", 300)), ScreenH)
            End With
        End With

        Return

' Any failure lands here, such as a stored value that CInt cannot convert. Properties not yet set
' keep their current values.
Whoops:


    End Sub

#End Region

    Friend Function RunningUnderIDE() As Boolean

        ' This is True whenever any managed debugger is attached, not only under the IDE.
        Return System.Diagnostics.Debugger.IsAttached
    End Function

    Friend Sub GetHardMargins(ByVal hDC As IntPtr, ByRef LeftMargin As Integer, ByRef TopMargin As Integer, ByRef RightMargin As Integer, ByRef BottomMargin As Integer)

        'Purpose: Return hard margins for current printer, in %

        'To translate
        '  X% to pixels:   PixelsWide = X / 100 * LogPixelsX (  see GetDeviceCaps above for definitons)
        '  Y% to pixels:   PixelsHigh = Y / 100 * LogPixelsY
        'To translate pixels to %
        '  Percent wide = PixelsWide / LogPixelsX * 100
        '  Percent high = PixelsHigh / LogPixelsY * 100


        Const LOGPIXELSX As Integer = 88      'Logical pixels/inch in X
        Const LOGPIXELSY As Integer = 90      'Logical pixels/inch in Y
        Const PHYSICALOFFSETX As Integer = 112 'Physical Printable Area x margin
        Const PHYSICALOFFSETY As Integer = 113 'Physical Printable Area y margin
        Const PHYSICALWIDTH As Integer = 110  'Physical Width in device units
        Const PHYSICALHEIGHT As Integer = 111  'Physical Height in device units
        Const HORZRES As Integer = 8          'Width, in pixels, of the screen
        Const VERTRES As Integer = 10         'Height, in raster lines, of the screen

        Dim lngColumns, lngRows As Integer    'Logical pixels/inch in X, Y
        Dim offsetX, offsetY As Integer       'Left and top margin
        Dim PhysWidth, PhysHeight As Integer 'Height and width of paper in printer device unit
        Dim HorRez, VertRez As Integer
        offsetX = GetDeviceCaps(hDC, PHYSICALOFFSETX)
        lngColumns = GetDeviceCaps(hDC, LOGPIXELSX)
        ' The result is the offset divided by pixels per inch, times 100, which is hundredths of
        ' an inch: 150 device units at 600 per inch gives 25. A zero from LOGPIXELSX makes CInt
        ' throw an OverflowException.
        LeftMargin = CInt(offsetX / lngColumns * 100)

        PhysWidth = GetDeviceCaps(hDC, PHYSICALWIDTH)
        HorRez = GetDeviceCaps(hDC, HORZRES)
        ' This is what is left of the paper width after the left offset and the printable width.
        ' With 5100 wide, 150 offset and 4800 printable at 600 per inch, the right margin is 25.
        RightMargin = CInt((PhysWidth - offsetX - HorRez) / lngColumns * 100)

        offsetY = GetDeviceCaps(hDC, PHYSICALOFFSETY)
        lngRows = GetDeviceCaps(hDC, LOGPIXELSY)
        TopMargin = CInt(offsetY / lngRows * 100)

        PhysHeight = GetDeviceCaps(hDC, PHYSICALHEIGHT)
        VertRez = GetDeviceCaps(hDC, VERTRES)
        BottomMargin = CInt((PhysHeight - offsetY - VertRez) / lngRows * 100)

    End Sub

    ''' <summary>
    ''' Only one window can be locked at a time, and each call must be paired with UnlockWindow.
    ''' </summary>
    Friend Sub LockWindow(ByVal ctl As Control)

        LockWindowUpdate(ctl.Handle.ToInt32)

    End Sub

    Friend Sub UnlockWindow()

        'Note: One and only one thread within a program can have a window locked at any time.
        LockWindowUpdate(0)
    End Sub

#Region "English letters"

    Friend Function SIfPlural(ByVal N As Integer) As String

        'Purpose: if necessary to anglicize the si suffix for counts N.

        ' A count of zero is plural: 0 gives "s" and 1 gives "".
        Return IIf(N = 1, "", "s")
    End Function
#End Region

    Friend Function iMax(ByVal ParamArray LongsIn() As Integer) As Integer
        Dim I, Ubnd, Temp As Integer
        'Purpose: Return the largest value from the list of input variables
        Ubnd = UBound(LongsIn)
        ' The list must hold at least one value, or LongsIn(0) throws.
        Temp = LongsIn(0)
        For I = 1 To Ubnd
            If LongsIn(I) > Temp Then
                Temp = LongsIn(I)
            End If
        Next I
        Return Temp
    End Function


    Friend Function iMin(ByVal ParamArray LongsIn() As Integer) As Integer

        'Purpose: Return the smallest value from the list of input variables
        Dim I, Ubnd, Temp As Integer


        Ubnd = UBound(LongsIn)
        ' As in iMax, an empty list makes LongsIn(0) throw.
        Temp = LongsIn(0)
        For I = 1 To Ubnd
            If LongsIn(I) < Temp Then
                Temp = LongsIn(I)
            End If
        Next I
        Return Temp
    End Function


    ''' <summary>
    ''' Value is ByRef, so when the caller passes a variable, that variable is clamped too. If
    ''' LowLimit exceeds HighLimit, a value below LowLimit returns LowLimit and any other value
    ''' returns HighLimit.
    ''' </summary>
    Friend Function iBound(ByVal LowLimit As Integer, ByRef Value As Integer, ByVal HighLimit As Integer) As Integer

        'Purpose; Limit Value to limits.

        If Value < LowLimit Then
            Value = LowLimit
        ElseIf Value > HighLimit Then
            Value = HighLimit
        End If
        Return Value
    End Function


    Friend Function dMax(ByVal X As Double, ByVal Y As Double) As Double
        'Purpose: Return the bigger number
        Return IIf(X > Y, X, Y)
    End Function
    Friend Function dMin(ByVal X As Double, ByVal Y As Double) As Double
        'Purpose: Return the smaller number
        Return IIf(X < Y, X, Y)
    End Function
    Friend Function sMax(ByVal X As Single, ByVal Y As Single) As Single
        'Purpose: Return the bigger number
        Return IIf(X > Y, X, Y)
    End Function
    Friend Function sMin(ByVal X As Single, ByVal Y As Single) As Single
        'Purpose: Return the smaller number
        Return IIf(X < Y, X, Y)
    End Function

    Friend Function fBound(ByVal LowLimit As Single, ByVal Value As Single, ByVal HighLimit As Single) As Single

        'Purpose; Limit F to limits.

        If Value < LowLimit Then
            Return LowLimit
        ElseIf Value > HighLimit Then
            Return HighLimit
        Else
            Return Value
        End If

    End Function
    Friend Function dBound(ByVal LowLimit As Double, ByVal Value As Double, ByVal HighLimit As Double) As Double

        'Purpose; Limit F to limits.

        If Value < LowLimit Then
            Return LowLimit

        ElseIf Value > HighLimit Then
            Return HighLimit

        Else


            Return Value

        End If

    End Function

    Friend Function FloatOut(ByVal Value As Single, Optional ByVal MinDigits As Integer = 1, Optional ByVal MaxDigits As Integer = 2) As String

        Dim k As Integer

        ' The format has MaxDigits decimals, up to six, so MaxDigits 2 gives "0.00". At most
        ' MaxDigits - MinDigits trailing zeros are then cut: 3.5 gives "3.50" then "3.5", and 2
        ' gives "2.0" with MinDigits 1 or "2" with MinDigits 0.
        FloatOut = Format(Value, Left("0.000000", 2 + MaxDigits))
        'Strip any trailing zeros
        For k = MaxDigits To MinDigits + 1 Step -1
            If Microsoft.VisualBasic.Right(FloatOut, 1) <> "0" Then Exit For
            FloatOut = Left(FloatOut, Len(FloatOut) - 1)
        Next
        If Microsoft.VisualBasic.Right(FloatOut, 1) = "." Then
            FloatOut = Left(FloatOut, Len(FloatOut) - 1)
        End If
    End Function

    Private m_MasterSilencer As Boolean = False

    Friend Sub MyBeep()
        If m_MasterSilencer = False Then Beep()

    End Sub

    Friend Function ExtractStringFromString(ByVal lpName As String) As String

        Dim i As Integer
        i = InStr(lpName, Chr(0))
        If i = 0 Then
            Return lpName
        Else
            Return Left(lpName, i - 1)
        End If

    End Function

    Friend Function ExtractFileNameFromPath(ByVal FullPath As String, Optional ByVal Extension As Boolean = False) As String
        'Given the full path of a file, return its name
        'If you do not want the extension, specity Extension = False.

        Dim FileName As String
        Dim LastBackSlash As Integer

        FileName = ExtractStringFromString(FullPath)

        LastBackSlash = InStrRev(FileName, "\")
        If LastBackSlash > 0 Then
            FileName = Microsoft.VisualBasic.Right(FileName, Len(FileName) - LastBackSlash)
        End If
        If Not Extension Then
            ' This cuts at the last dot of the name only, since the folders were removed first:
            ' "a.tar.gz" gives "a.tar" and ".profile" gives an empty string.
            LastBackSlash = InStrRev(FileName, ".")
            If LastBackSlash > 0 Then
                FileName = Left(FileName, LastBackSlash - 1)
            End If
        End If
        Return FileName
    End Function

    Friend Function ExtractStringFromBytes(ByRef lpName() As Byte, Optional ByVal StartIndex As Integer = -1) As String

        If StartIndex < 0 Then StartIndex = LBound(lpName)

        Dim i, j As Integer
        Dim lTemp As String = ""
        j = UBound(lpName)

        ' Reading stops at the first zero byte or after the last element. Chr maps each
        ' byte through the current ANSI code page.
        For i = StartIndex To j
            If lpName(i) = 0 Then Exit For
            lTemp = lTemp & Chr(lpName(i))
        Next i

        Return lTemp

    End Function

    Friend Function HexOut(ByVal Value As Integer, Optional ByVal Length As Integer = 8) As String
        ' Hex gives two's complement for negatives, and Right keeps the low digits: HexOut(255, 4)
        ' is "00FF" and HexOut(-1, 4) is "FFFF".
        Return Microsoft.VisualBasic.Right(StrDup(Length, "0") & Hex(Value), Length)
    End Function

    Friend Function HexIn(ByVal HexString As String) As Object

        'Purpose: Convert a string in  hex (that is, one where each character represents 4 bits)`
        '         to an array of bytes.

        'Analysis: it's already an array of one byte. But we can return a smaller array if possible.
        '          So we only will accept an even number of digits. If it's odd, assume a leading 0.

        Dim ipb, ipc As Integer
        Dim cc As Byte
        Dim hdc As String
        ' An odd count gets a leading 0, so "ABC" becomes "0ABC" and yields the bytes &H0A, &HBC.
        ' An empty string yields an empty array.
        If Len(HexString) Mod 2 <> 0 Then
            HexString = "0" & HexString
        End If
        ipc = Len(HexString) \ 2
        Dim ByteArray(ipc - 1) As Byte
        For ipb = 0 To ipc - 1
            hdc = Mid$(HexString, 1 + 2 * ipb, 1)
            cc = Asc(hdc)
            If 48 <= cc And cc <= 57 Then
                'An Arabic numeral
                ByteArray(ipb) = CByte((16) * (cc - 48))
            ElseIf 97 <= cc And cc <= 102 Then
                'A lowercase Roman numeral
                ByteArray(ipb) = CByte((16) * (cc - 97 + 10))
            ElseIf 65 <= cc And cc <= 70 Then
                'An uppercase Roman numeral
                ByteArray(ipb) = CByte((16) * (cc - 65 + 10))
            Else
                ' A character that is not a hex digit calls MyBeep and stops the loop. Later bytes
                ' stay zero, and the array keeps its full length.
                MyBeep()
                Exit For
            End If
            cc = Asc(Mid$(HexString, 1 + 2 * ipb + 1, 1))
            If 48 <= cc And cc <= 57 Then
                'An Arabic numeral
                ByteArray(ipb) = CByte(ByteArray(ipb) + (cc - 48))
            ElseIf 97 <= cc And cc <= 102 Then
                'A lowercase Roman numeral
                ByteArray(ipb) = CByte(ByteArray(ipb) + (cc - 97 + 10))
            ElseIf 65 <= cc And cc <= 70 Then
                'An uppercase Roman numeral
                ByteArray(ipb) = CByte(ByteArray(ipb) + (cc - 65 + 10))
            Else
                MyBeep()
                Exit For
            End If
        Next ipb
        Return ByteArray
    End Function

    Friend Function ExtractPathFromFullFileName(ByVal FullFileName As String) As String

        Dim LastBackSlash As Integer

        LastBackSlash = InStrRev(FullFileName, "\")
        If LastBackSlash = 0 Then
            Return ""
        End If
        ' The trailing backslash is dropped, so "C:\a\file.txt" gives "C:\a". A name without a
        ' backslash gives an empty string.
        Return Microsoft.VisualBasic.Left(FullFileName, LastBackSlash - 1)
    End Function

    Friend Function ExtractDirectoryFromFullFileName(ByVal FullFileName As String) As String

        Dim LastBackSlash As Integer
        Dim Dir As String

        LastBackSlash = InStrRev(FullFileName, "\")
        If LastBackSlash = 0 Then
            Return ""
        End If
        Dir = Microsoft.VisualBasic.Left(FullFileName, LastBackSlash - 1)
        LastBackSlash = InStrRev(Dir, "\")
        If LastBackSlash = 0 Then
            Return Dir
        End If
        ' "C:\a\b\file.txt" gives "b", and "C:\file.txt" gives "C:".
        Return Microsoft.VisualBasic.Mid(Dir, LastBackSlash + 1)
    End Function

    Friend Function ShrinkTilItFits(ByVal FullPath As String, ByRef lbl As Label, Optional ByVal Slash As Char = "\") As String

        Dim gr As Graphics
        Dim TryWidth As Integer
        Dim SlashLoc As Long


        'Block the first "DirectoryName\" if TheDirectory is too long for the label
        gr = lbl.CreateGraphics
        TryWidth = lbl.ClientSize.Width


        ' Each pass drops everything up to and including the first Slash and prefixes "...":
        ' "C:\Users\me\file.txt" becomes "...Users\me\file.txt", then "...me\file.txt". The "..."
        ' holds no Slash, so if even the file name does not fit, the loop ends at an empty string.
        Do While gr.MeasureString(FullPath, lbl.Font).Width > TryWidth
            SlashLoc = InStr(FullPath, Slash)
            If SlashLoc > 0 Then
                FullPath = "..." & Microsoft.VisualBasic.Right(FullPath, Len(FullPath) - SlashLoc)
            Else
                FullPath = ""
            End If


        Loop

        gr.Dispose()
        Return FullPath

    End Function
    Friend Function CardinalNumber(ByVal N As Integer) As String

        Select Case N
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
            ' The exact tens above are matched first, so this range only sees values with a units
            ' digit: 47 gives "forty-seven".
            Case 21 To 99 : Return CardinalNumber(Int(N / 10) * 10) & "-" & CardinalNumber(N Mod 10)
            ' Case order matters here. Exact hundreds must come before 101 To 999, which would
            ' otherwise add "and zero".
            Case 100, 200, 300, 400, 500, 600, 700, 800, 900 : Return CardinalNumber(Int(N / 100)) & " hundred"
            Case 101 To 999 : Return CardinalNumber(Int(N / 100)) & " hundred and " & CardinalNumber(N Mod 100)
            Case 1000, 2000, 3000, 4000, 5000, 6000, 7000, 8000, 9000 : Return CardinalNumber(Int(N / 1000)) & " thousand"
            ' Only the x001 to x099 ranges use "and": 1050 gives "one thousand and fifty", while
            ' 1234 gives "one thousand, two hundred and thirty-four".
            Case 1001 To 1099, 2001 To 2099, 3001 To 3099, 4001 To 4099, 5001 To 5099, 6001 To 6099, 7001 To 7099, 8001 To 8099, 9001 To 9099 : Return CardinalNumber(Int(N / 1000)) & " thousand and " & CardinalNumber(N Mod 1000)
            Case 1100 To 9999 : Return CardinalNumber(Int(N / 1000)) & " thousand, " & CardinalNumber(N Mod 1000)
            ' Values of 10000 and above come here.
            Case Else : Return "whole bunches"
        End Select

    End Function

    Friend Sub RemoveCloseButton(ByVal frmForm As Form)
        Dim pMenu As IntPtr

        pMenu = GetSystemMenu(frmForm.Handle, 0)

        If Not pMenu.Equals(IntPtr.Zero) Then
            Dim iCount As Integer

            iCount = GetMenuItemCount(pMenu)

            If (iCount > 0) Then
                ' The last item is removed first so that position iCount - 2 still names the same item
                ' for the second call.
                RemoveMenu(pMenu, iCount - 1, MF_BYPOSITION Or MF_REMOVE)
                RemoveMenu(pMenu, iCount - 2, MF_BYPOSITION Or MF_REMOVE)
                DrawMenuBar(frmForm.Handle)
            End If
        End If
    End Sub

    Friend Sub GoToSleep(ByVal Seconds As Single)
        Dim x As Integer

        ' Assigning to an Integer rounds to whole milliseconds, so 1.5 seconds sleeps 1500 ms.
        ' Sleep blocks the calling thread, so on the UI thread the form stops repainting for that
        ' time.
        x = Seconds * 1000!
        Sleep(x)
    End Sub

    Friend Sub Noop()
        'No Operation subroutine. 

    End Sub

    Friend Sub GutTheSystemMenu(ByVal frmForm As Form)
        'System menus have 7 options.
        Dim pMenu As IntPtr
        Dim MenuItemCount As Integer

        pMenu = GetSystemMenu(frmForm.Handle, 0)
        MenuItemCount = GetMenuItemCount(pMenu)

        ' Only a menu of exactly 7 items is changed. Positions are removed from highest to lowest,
        ' so each removal leaves the lower positions where they were.
        If MenuItemCount = 7 Then
            RemoveMenu(pMenu, 4, MF_BYPOSITION Or MF_REMOVE)
            RemoveMenu(pMenu, 2, MF_BYPOSITION Or MF_REMOVE)
            RemoveMenu(pMenu, 1, MF_BYPOSITION Or MF_REMOVE)
            RemoveMenu(pMenu, 0, MF_BYPOSITION Or MF_REMOVE)
            DrawMenuBar(frmForm.Handle)
        End If
    End Sub

    ''' <summary>
    ''' Making the form topmost and then clearing the flag lifts it above the other normal windows
    ''' without keeping it pinned above windows opened later.
    ''' </summary>
    Friend Sub TopMostest(ByVal frmForm As Form)

        ' Set Form as a TOPMOST Window
        'Sub to set form as topmost

        SetWindowPos(frmForm.Handle.ToInt32, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
        'Set non-topmost (ie avoid problems caused with other TOPMOST windows)
        SetWindowPos(frmForm.Handle.ToInt32, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)

    End Sub

    Friend Function IsDigits(ByVal str As String) As Boolean

        Dim I As Integer
        Dim ch As String

        If Len(str) = 0 Then Return False

        For I = 1 To Len(str)
            ch = Mid(str, I, 1)
            ' Signs, spaces and decimal points make the result False, as does an empty string.
            If ch < "0" Or ch > "9" Then Return False
        Next I
        Return True

    End Function

    Friend Function GetSystemDirectory() As String
        Dim temp As String
        Dim RetVal As Long

        temp = New String(Chr(0), MAX_PATH + 1)
        RetVal = GetSystemDirectoryA(temp, Len(temp))
        ' RetVal is the length copied, not counting the null. It is 0 on failure, which gives an
        ' empty string.
        Return Left(temp, RetVal)
    End Function

    Friend Function GetWindowsDirectory() As String
        Dim temp As String
        Dim RetVal As Long

        temp = New String(Chr(0), MAX_PATH + 1)
        RetVal = GetWindowsDirectoryA(temp, Len(temp))
        Return Left(temp, RetVal)
    End Function

    Friend Function ReadINIString(ByVal Filename As String, _
        ByVal SectionName As String, _
        ByVal KeyName As String, _
        Optional ByVal DefStr As String = "") As String
        Dim RetVal As Integer

        Dim temp As String
        ' Values longer than this buffer are cut to fit, and the text ends at the first null.
        temp = Space(256)
        RetVal = GetPrivateProfileString(SectionName, KeyName, DefStr, temp, Len(temp), Filename)
        Return ExtractStringFromString(temp)
    End Function

    Friend Sub WriteINIString(ByVal Filename As String, _
        ByVal SectionName As String, _
        ByVal KeyName As String, _
        ByVal Value As String)
        Call WritePrivateProfileString(SectionName, KeyName, Value, Filename)
    End Sub

    Friend Sub WriteINISection(ByVal SectionName As String, ByVal WholeSection As String, ByVal Filename As String)
        Call WritePrivateProfileSection(SectionName, WholeSection, Filename)
    End Sub

    Friend Function ReadINIInt(ByVal Filename As String, _
            ByVal SectionName As String, _
            ByVal KeyName As String, _
            Optional ByVal DefLong As Long = -1) As Long
        ' A missing key returns DefLong, but a value that does not start with digits returns 0.
        Return GetPrivateProfileInt(SectionName, KeyName, DefLong, Filename)
    End Function

    Friend Function BytesToString(ByVal Bytes() As Byte, ByVal Start As Integer, ByVal Length As Integer) As String
        ' Unicode here is UTF-16 little-endian, so Length counts bytes, two per character: 6 bytes
        ' give 3 characters.
        Return System.Text.Encoding.Unicode.GetString(Bytes, Start, Length)
    End Function
End Module
