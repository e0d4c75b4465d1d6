' Applies one of three fixed DCOM permission profiles to the local machine registry from a small
' Windows Forms window, with Danish or English texts chosen by the current culture. Each button
' click first calls a profile method that fills the shared string fields with hex text, then
' converts each string two characters at a time into a byte array and writes the arrays as binary
' values under the Ole key, along with the EnableDCOM string. The server and web profiles also
' write two values under the AppID key, and they write nothing at all when that key is missing. A
' result label and a row of five pictures show which profile was applied or that the AppID key was
' missing.
Option Strict On
Imports Microsoft.Win32

''' <summary>
''' The form holds both registry keys for its whole lifetime; they are opened once, when the form
''' instance is built, and not again on each click.
''' </summary>
Public Class baseForm
    ''' <summary>
    ''' Holds the culture name, for example "da-DK" or "en-US", read once at construction;
    ''' baseForm_Load compares it only against the exact name "da-DK", so any other culture,
    ''' including other Danish variants, keeps the English texts.
    ''' </summary>
    Dim local As String = System.Globalization.CultureInfo.CurrentCulture.ToString
    ''' <summary>
    ''' The four result texts start in English and are replaced in baseForm_Load for a Danish
    ''' culture, so the click handlers, which run after Load, show the right language.
    ''' </summary>
    Dim resWS As String = "DCOM set for Workstation"
    Dim resS_WS As String = "DCOM set for Server, Workstation"
    Dim resS_WS_Web As String = "DCOM set for Server, Workstation, Webstation"
    ''' <summary>
    ''' Shown only by the two handlers that need the AppID key, and only when that key could not be
    ''' opened.
    ''' </summary>
    Dim resERR As String = "MELSALIN Vista Server not installed - DCOM not set"
    ''' <summary>
    ''' OpenSubKey returns Nothing when the key does not exist; btnS_WS_Click and btnS_WS_Web_Click
    ''' test for that before writing and treat it as the server product not being installed.
    ''' </summary>
    Dim regKeyApp As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Classes\\AppID\\{AEBCF501-3E5F-11D2-9160-00609717E9F7}", True) 'Open Key Read-Write
    ''' <summary>
    ''' regKeyOle receives the same five value names in every profile, including the workstation
    ''' profile, which never touches regKeyApp.
    ''' </summary>
    Dim regKeyOle As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Ole", True) 'Open Key Read-Write
    ''' <summary>
    ''' These seven fields are the state the profile methods and the click handlers share: a profile
    ''' method assigns hex text, and the handler that called it reads the fields right afterwards. A
    ''' field a profile leaves unset keeps what an earlier click put there, but each handler reads
    ''' only the fields its own profile sets, so no leftover value is written.
    ''' </summary>
    Dim DefaultAccessPermission As String
    Dim DefaultLaunchPermission As String
    Dim MachineAccessRestriction As String
    Dim MachineLaunchRestriction As String
    Dim EnableDCOM As String
    Dim LaunchPermission As String
    Dim AccessPermission As String


    ''' <summary>
    ''' F1 opens the help window, the same action as HelpToolStripMenuItem_Click; every other key is
    ''' ignored.
    ''' </summary>
    Private Sub baseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            formHelp.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Swaps captions and result texts for a Danish culture; for any other culture the Select Case
    ''' matches nothing and the English defaults from the field initializers stay.
    ''' </summary>
    Private Sub baseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Select Case local
            Case "da-DK"
                gbxSelect.Text = "Vælg en af de følgende"
                menuHelp.Text = "&Hjælp"
                menuAbout.Text = "&Om"
                resWS = "DCOM sat for Workstation"
                resS_WS = "DCOM sat for Server, Workstation"
                resS_WS_Web = "DCOM sat for Server, Workstation, Webstation"
                resERR = "MELSALIN Vista Server ikke installeret - DCOM ikke sat"
        End Select

    End Sub

    ''' <summary>
    ''' Workstation profile: sets the four Ole hex strings and EnableDCOM, but not AccessPermission
    ''' or LaunchPermission, because btnWS_Click writes nothing under the AppID key.
    ''' </summary>
    Private Sub workstation()
        DefaultAccessPermission = "0100048098000000b4000000000000001400000002008400060000000000180007000000010200000000000520000000200200000000140007000000010100000000000100000000000014000700000001010000000000050a000000000014000700000001010000000000050b00000000001400030000000101000000000005120000000000140007000000010100000000000507000000010500000000000515000000358a021a1ed1981807e53b2b510e0000010500000000000515000000358a021a1ed1981807e53b2b510e0000"
        DefaultLaunchPermission = "01000480a0000000b0000000000000001400000002008c0006000000000018001f000000010200000000000520000000200200000000140013000000010100000000000507000000000014001300000001010000000000050b0000000000140013000000010100000000000100000000000014001f000000010100000000000504000000000014001f00000001010000000000051200000000000000000000000102000000000005200000002002000001020000000000052000000020020000"
        MachineAccessRestriction = "01000480880000009800000000000000140000000200740005000000000014000700000001010000000000010000000000001800070000000102000000000005200000002f020000000018000700000001020000000000052000000032020000000014000700000001010000000000050b00000000001400070000000101000000000005070000000102000000000005200000002002000001020000000000052000000020020000"
        MachineLaunchRestriction = "01000480a0000000b0000000000000001400000002008c0006000000000014001b000000010100000000000100000000000014001300000001010000000000050b000000000018001f000000010200000000000520000000200200000000140013000000010100000000000507000000000018001f0000000102000000000005200000002f020000000018001f000000010200000000000520000000320200000102000000000005200000002002000001020000000000052000000020020000"
        ' EnableDCOM stays the text "Y" and is written as a string value, not converted to bytes
        ' like the permission strings.
        EnableDCOM = "Y"
    End Sub
    ''' <summary>
    ''' Server profile: sets all seven fields; its five Ole values repeat the workstation text, and
    ''' it adds AccessPermission and LaunchPermission for the AppID key.
    ''' </summary>
    Private Sub server()
        LaunchPermission = "010004805800000068000000000000001400000002004400030000000000140013000000010100000000000507000000000014001900000001010000000000050b00000000001400190000000101000000000005120000000102000000000005200000002002000001020000000000052000000020020000"
        AccessPermission = "0100048088000000a4000000000000001400000002007400050000000000140003000000010100000000000512000000000014000700000001010000000000050a0000000000140007000000010100000000000507000000000014000700000001010000000000050b00000000001400070000000101000000000001000000000000000000000000010500000000000515000000358a021a1ed1981807e53b2b510e0000010500000000000515000000358a021a1ed1981807e53b2b510e0000"
        DefaultLaunchPermission = "01000480a0000000b0000000000000001400000002008c0006000000000018001f000000010200000000000520000000200200000000140013000000010100000000000507000000000014001300000001010000000000050b0000000000140013000000010100000000000100000000000014001f000000010100000000000504000000000014001f00000001010000000000051200000000000000000000000102000000000005200000002002000001020000000000052000000020020000"
        MachineLaunchRestriction = "01000480a0000000b0000000000000001400000002008c0006000000000014001b000000010100000000000100000000000014001300000001010000000000050b000000000018001f000000010200000000000520000000200200000000140013000000010100000000000507000000000018001f0000000102000000000005200000002f020000000018001f000000010200000000000520000000320200000102000000000005200000002002000001020000000000052000000020020000"
        MachineAccessRestriction = "01000480880000009800000000000000140000000200740005000000000014000700000001010000000000010000000000001800070000000102000000000005200000002f020000000018000700000001020000000000052000000032020000000014000700000001010000000000050b00000000001400070000000101000000000005070000000102000000000005200000002002000001020000000000052000000020020000"
        ' The order of assignments inside this method does not change what is written, because the
        ' handler converts the fields only after the method returns and fixes its own write order.
        EnableDCOM = "Y"

        'Hack to set DefaultAccessPermission. Has to be set again because of the parsing in the DCOMCfg utility
        DefaultAccessPermission = "0100048098000000b4000000000000001400000002008400060000000000180007000000010200000000000520000000200200000000140007000000010100000000000100000000000014000700000001010000000000050a000000000014000700000001010000000000050b00000000001400030000000101000000000005120000000000140007000000010100000000000507000000010500000000000515000000358a021a1ed1981807e53b2b510e0000010500000000000515000000358a021a1ed1981807e53b2b510e0000"
    End Sub
    ''' <summary>
    ''' Webstation profile: AccessPermission and LaunchPermission repeat the server text, while the
    ''' four Ole permission strings differ from both other profiles.
    ''' </summary>
    Private Sub webstation()
        LaunchPermission = "010004805800000068000000000000001400000002004400030000000000140013000000010100000000000507000000000014001900000001010000000000050b00000000001400190000000101000000000005120000000102000000000005200000002002000001020000000000052000000020020000"
        AccessPermission = "0100048088000000a4000000000000001400000002007400050000000000140003000000010100000000000512000000000014000700000001010000000000050a0000000000140007000000010100000000000507000000000014000700000001010000000000050b00000000001400070000000101000000000001000000000000000000000000010500000000000515000000358a021a1ed1981807e53b2b510e0000010500000000000515000000358a021a1ed1981807e53b2b510e0000"
        ' String lengths differ between profiles, so every handler sizes its arrays from the
        ' current string's Length and not from a fixed count.
        DefaultLaunchPermission = "01000480ac000000c800000000000000140000000200980007000000000014001f000000010100000000000100000000000014001f00000001010000000000050b000000000014001f000000010100000000000512000000000014000b000000010100000000000514000000000018001f00000001020000000000052000000020020000000014001f000000010100000000000504000000000014001f000000010100000000000507000000010500000000000515000000a05f841f5e2e6b49ce120303f4010000010500000000000515000000a05f841f5e2e6b49ce120303f4010000"
        MachineLaunchRestriction = "01000480a0000000b0000000000000001400000002008c0006000000000014001f000000010100000000000100000000000014001f00000001010000000000050b000000000018001f00000001020000000000052000000020020000000018001f00000001020000000000052000000032020000000014001f000000010100000000000507000000000018001f0000000102000000000005200000002f0200000102000000000005200000002002000001020000000000052000000020020000"
        MachineAccessRestriction = "01000480880000009800000000000000140000000200740005000000000014000700000001010000000000010000000000001800070000000102000000000005200000002f020000000014000700000001010000000000050b00000000001800070000000102000000000005200000003202000000001400070000000101000000000005070000000102000000000005200000002002000001020000000000052000000020020000"
        EnableDCOM = "Y"
        'Hack to set DefaultAccessPermission. Has to be set again because of the parsing in the DCOMCfg utility
        DefaultAccessPermission = "0100048098000000b4000000000000001400000002008400060000000000180007000000010200000000000520000000200200000000140007000000010100000000000100000000000014000700000001010000000000050a000000000014000700000001010000000000050b00000000001400030000000101000000000005120000000000140007000000010100000000000507000000010500000000000515000000bd34ba008d2f2a1f67f731bbf4010000010500000000000515000000bd34ba008d2f2a1f67f731bbf4010000"
    End Sub

    ''' <summary>
    ''' Applies the workstation profile: converts four hex strings to bytes and writes them, plus
    ''' EnableDCOM, under the Ole key; it does not check regKeyApp, so it works whether or not the
    ''' AppID key exists.
    ''' </summary>
    Private Sub btnWS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWS.Click
        workstation()

        'Change hex strings to bytes into new array
        Dim arrDefaultAccPerm(DefaultAccessPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        ' Size example: a 10-character string gives 10 \ 2 - 1 = 4, a five-element Byte array with
        ' one element per pair of hex digits; an odd length drops the last single character from
        ' the size.
        Dim i1 As Integer = 0  ' array index counter
        Dim sSubValue As String
        Dim nValue As Byte
        ' nStndx moves through the string in steps of two, so each pass reads one hex pair, and
        ' nStndx \ 2 maps character position to byte index; for example, position 6 becomes index
        ' 3.
        For nStndx As Integer = i1 To DefaultAccessPermission.Length - 3 Step 2
            sSubValue = DefaultAccessPermission.Substring(nStndx, 2)
            ' AllowHexSpecifier reads the pair as hex with no "0x" prefix, so "ff" gives 255 and
            ' "0a" gives 10; a non-hex character throws FormatException. Because all conversion
            ' comes before the SetValue calls, that stops the handler before any registry write.
            nValue = Byte.Parse(sSubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrDefaultAccPerm(nStndx \ 2) = nValue
        Next

        ' The same conversion repeats for each string with its own counters; the i variables stay
        ' 0 and only set where each loop starts.
        Dim arrDefaultLaunchPerm(DefaultLaunchPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i2 As Integer = 0  ' array index counter
        Dim s2SubValue As String
        Dim n2Value As Byte
        For n2Stndx As Integer = i2 To DefaultLaunchPermission.Length - 3 Step 2
            s2SubValue = DefaultLaunchPermission.Substring(n2Stndx, 2)
            n2Value = Byte.Parse(s2SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrDefaultLaunchPerm(n2Stndx \ 2) = n2Value
        Next

        Dim arrMachineAccRestr(MachineAccessRestriction.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i3 As Integer = 0  ' array index counter
        Dim s3SubValue As String
        Dim n3Value As Byte
        For n3Stndx As Integer = i3 To MachineAccessRestriction.Length - 3 Step 2
            s3SubValue = MachineAccessRestriction.Substring(n3Stndx, 2)
            n3Value = Byte.Parse(s3SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrMachineAccRestr(n3Stndx \ 2) = n3Value
        Next

        Dim arrMachineLaunchRestr(MachineLaunchRestriction.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i4 As Integer = 0  ' array index counter
        Dim s4SubValue As String
        Dim n4Value As Byte
        For n4Stndx As Integer = i4 To MachineLaunchRestriction.Length - 3 Step 2
            s4SubValue = MachineLaunchRestriction.Substring(n4Stndx, 2)
            n4Value = Byte.Parse(s4SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrMachineLaunchRestr(n4Stndx \ 2) = n4Value
        Next

        ' Copied to a local and written unchanged; SetValue with a String and no value kind stores
        ' it as a registry string value.
        Dim bEnableDCOM As String
        bEnableDCOM = EnableDCOM

        'Set 4 binary and 1 string value in HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Ole
        regKeyOle.SetValue("DefaultAccessPermission", arrDefaultAccPerm, RegistryValueKind.Binary)
        ' The values are written one at a time, so if a later SetValue throws, the values written
        ' before it stay in the registry and the result label is not updated.
        regKeyOle.SetValue("DefaultLaunchPermission", arrDefaultLaunchPerm, RegistryValueKind.Binary)
        regKeyOle.SetValue("MachineAccessRestriction", arrMachineAccRestr, RegistryValueKind.Binary)
        regKeyOle.SetValue("MachineLaunchRestriction", arrMachineLaunchRestr, RegistryValueKind.Binary)
        regKeyOle.SetValue("EnableDCOM", bEnableDCOM)

        ' After each handler exactly one of the five status pictures is visible; here it is only
        ' the workstation OK picture.
        lblResult.Text = resWS
        picWS_OK.Visible = True
        picS_WS_OK.Visible = False
        picS_WS_Web_OK.Visible = False
        picS_WS_ERR.Visible = False
        picS_WS_Web_ERR.Visible = False
    End Sub

    ''' <summary>
    ''' Applies the server profile: builds six byte arrays, two for the AppID key and four for the
    ''' Ole key, and writes them only if regKeyApp was opened. Otherwise it shows resERR and the
    ''' server error picture and leaves the Ole key untouched as well.
    ''' </summary>
    Private Sub btnS_WS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS_WS.Click
        server()

        'Change hex strings to bytes into new array
        Dim arrAccPerm(AccessPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        ' AccessPermission and LaunchPermission are converted here even when regKeyApp turns out
        ' to be missing, because the key check comes after all conversions.
        Dim i1 As Integer = 0  ' array index counter
        Dim sSubValue As String
        Dim nValue As Byte
        For nStndx As Integer = i1 To AccessPermission.Length - 3 Step 2
            sSubValue = AccessPermission.Substring(nStndx, 2)
            nValue = Byte.Parse(sSubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrAccPerm(nStndx \ 2) = nValue
        Next

        Dim arrLaunchPerm(LaunchPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i2 As Integer = 0  ' array index counter
        Dim s2SubValue As String
        Dim n2Value As Byte
        For n2Stndx As Integer = i2 To LaunchPermission.Length - 3 Step 2
            s2SubValue = LaunchPermission.Substring(n2Stndx, 2)
            n2Value = Byte.Parse(s2SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrLaunchPerm(n2Stndx \ 2) = n2Value
        Next

        Dim arrDefaultAccPerm(DefaultAccessPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i3 As Integer = 0  ' array index counter
        Dim s3SubValue As String
        Dim n3Value As Byte
        For n3Stndx As Integer = i3 To DefaultAccessPermission.Length - 3 Step 2
            s3SubValue = DefaultAccessPermission.Substring(n3Stndx, 2)
            n3Value = Byte.Parse(s3SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrDefaultAccPerm(n3Stndx \ 2) = n3Value
        Next

        Dim arrDefaultLaunchPerm(DefaultLaunchPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i4 As Integer = 0  ' array index counter
        Dim s4SubValue As String
        Dim n4Value As Byte
        For n4Stndx As Integer = i4 To DefaultLaunchPermission.Length - 3 Step 2
            s4SubValue = DefaultLaunchPermission.Substring(n4Stndx, 2)
            n4Value = Byte.Parse(s4SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrDefaultLaunchPerm(n4Stndx \ 2) = n4Value
        Next

        Dim arrMachineAccRestr(MachineAccessRestriction.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i5 As Integer = 0  ' array index counter
        Dim s5SubValue As String
        Dim n5Value As Byte
        For n5Stndx As Integer = i5 To MachineAccessRestriction.Length - 3 Step 2
            s5SubValue = MachineAccessRestriction.Substring(n5Stndx, 2)
            n5Value = Byte.Parse(s5SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrMachineAccRestr(n5Stndx \ 2) = n5Value
        Next

        Dim arrMachineLaunchRestr(MachineLaunchRestriction.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i6 As Integer = 0  ' array index counter
        Dim s6SubValue As String
        Dim n6Value As Byte
        For n6Stndx As Integer = i6 To MachineLaunchRestriction.Length - 3 Step 2
            s6SubValue = MachineLaunchRestriction.Substring(n6Stndx, 2)
            n6Value = Byte.Parse(s6SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrMachineLaunchRestr(n6Stndx \ 2) = n6Value
        Next

        Dim bEnableDCOM As String
        bEnableDCOM = EnableDCOM

        'Set 2 binary values in HKEY_LOCAL_MACHINE\Software\Classes\AppID\{AEBCF501-3E5F-11D2-9160-00609717E9F7}
        'Set 4 binary and 1 string value in HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Ole

        If regKeyApp Is Nothing Then
            ' A missing AppID key means this handler writes nothing, not even the Ole values, so
            ' the machine keeps its previous DCOM settings.
            lblResult.Text = resERR
            picWS_OK.Visible = False
            picS_WS_OK.Visible = False
            picS_WS_Web_OK.Visible = False
            picS_WS_ERR.Visible = True
            picS_WS_Web_ERR.Visible = False
        Else
            ' The AppID values are written first, then the Ole values, then EnableDCOM; the label
            ' and OK picture change only after all seven writes return without an exception.
            regKeyApp.SetValue("AccessPermission", arrAccPerm, RegistryValueKind.Binary)
            regKeyApp.SetValue("LaunchPermission", arrLaunchPerm, RegistryValueKind.Binary)
            regKeyOle.SetValue("DefaultAccessPermission", arrDefaultAccPerm, RegistryValueKind.Binary)
            regKeyOle.SetValue("DefaultLaunchPermission", arrDefaultLaunchPerm, RegistryValueKind.Binary)
            regKeyOle.SetValue("MachineAccessRestriction", arrMachineAccRestr, RegistryValueKind.Binary)
            regKeyOle.SetValue("MachineLaunchRestriction", arrMachineLaunchRestr, RegistryValueKind.Binary)
            regKeyOle.SetValue("EnableDCOM", bEnableDCOM)

            ' Only the server OK picture stays visible, which clears any picture an earlier click
            ' left showing.
            lblResult.Text = resS_WS
            picWS_OK.Visible = False
            picS_WS_OK.Visible = True
            picS_WS_Web_OK.Visible = False
            picS_WS_ERR.Visible = False
            picS_WS_Web_ERR.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Same flow as btnS_WS_Click with the webstation profile; it differs only in the profile
    ''' method called, the error picture chosen and the success text.
    ''' </summary>
    Private Sub btnS_WS_Web_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS_WS_Web.Click
        webstation()

        'Change hex strings to bytes into new array
        Dim arrAccPerm(AccessPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i1 As Integer = 0  ' array index counter
        Dim sSubValue As String
        Dim nValue As Byte
        For nStndx As Integer = i1 To AccessPermission.Length - 3 Step 2
            sSubValue = AccessPermission.Substring(nStndx, 2)
            nValue = Byte.Parse(sSubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrAccPerm(nStndx \ 2) = nValue
        Next

        Dim arrLaunchPerm(LaunchPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i2 As Integer = 0  ' array index counter
        Dim s2SubValue As String
        Dim n2Value As Byte
        For n2Stndx As Integer = i2 To LaunchPermission.Length - 3 Step 2
            s2SubValue = LaunchPermission.Substring(n2Stndx, 2)
            n2Value = Byte.Parse(s2SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrLaunchPerm(n2Stndx \ 2) = n2Value
        Next

        Dim arrDefaultAccPerm(DefaultAccessPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i3 As Integer = 0  ' array index counter
        Dim s3SubValue As String
        Dim n3Value As Byte
        For n3Stndx As Integer = i3 To DefaultAccessPermission.Length - 3 Step 2
            s3SubValue = DefaultAccessPermission.Substring(n3Stndx, 2)
            n3Value = Byte.Parse(s3SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrDefaultAccPerm(n3Stndx \ 2) = n3Value
        Next

        Dim arrDefaultLaunchPerm(DefaultLaunchPermission.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i4 As Integer = 0  ' array index counter
        Dim s4SubValue As String
        Dim n4Value As Byte
        For n4Stndx As Integer = i4 To DefaultLaunchPermission.Length - 3 Step 2
            s4SubValue = DefaultLaunchPermission.Substring(n4Stndx, 2)
            n4Value = Byte.Parse(s4SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrDefaultLaunchPerm(n4Stndx \ 2) = n4Value
        Next

        Dim arrMachineAccRestr(MachineAccessRestriction.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i5 As Integer = 0  ' array index counter
        Dim s5SubValue As String
        Dim n5Value As Byte
        For n5Stndx As Integer = i5 To MachineAccessRestriction.Length - 3 Step 2
            s5SubValue = MachineAccessRestriction.Substring(n5Stndx, 2)
            n5Value = Byte.Parse(s5SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrMachineAccRestr(n5Stndx \ 2) = n5Value
        Next

        Dim arrMachineLaunchRestr(MachineLaunchRestriction.Length \ 2 - 1) As Byte  ' arrTotal \ 2 - 1 , \ is an integer divison and - 1 for an inclusive index
        Dim i6 As Integer = 0  ' array index counter
        Dim s6SubValue As String
        Dim n6Value As Byte
        For n6Stndx As Integer = i6 To MachineLaunchRestriction.Length - 3 Step 2
            s6SubValue = MachineLaunchRestriction.Substring(n6Stndx, 2)
            n6Value = Byte.Parse(s6SubValue, System.Globalization.NumberStyles.AllowHexSpecifier)
            arrMachineLaunchRestr(n6Stndx \ 2) = n6Value
        Next

        Dim bEnableDCOM As String
        bEnableDCOM = EnableDCOM

        'Set 2 binary values in HKEY_LOCAL_MACHINE\Software\Classes\AppID\{AEBCF501-3E5F-11D2-9160-00609717E9F7}
        'Set 4 binary and 1 string value in HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Ole

        If regKeyApp Is Nothing Then
            ' When the key is missing, this handler shows picS_WS_Web_ERR instead of picS_WS_ERR,
            ' so the error picture shows which button failed.
            lblResult.Text = resERR
            picWS_OK.Visible = False
            picS_WS_OK.Visible = False
            picS_WS_Web_OK.Visible = False
            picS_WS_ERR.Visible = False
            picS_WS_Web_ERR.Visible = True
        Else
            ' Same write order as the server handler: the two AppID values, the four Ole binary
            ' values, then EnableDCOM.
            regKeyApp.SetValue("AccessPermission", arrAccPerm, RegistryValueKind.Binary)
            regKeyApp.SetValue("LaunchPermission", arrLaunchPerm, RegistryValueKind.Binary)
            regKeyOle.SetValue("DefaultAccessPermission", arrDefaultAccPerm, RegistryValueKind.Binary)
            regKeyOle.SetValue("DefaultLaunchPermission", arrDefaultLaunchPerm, RegistryValueKind.Binary)
            regKeyOle.SetValue("MachineAccessRestriction", arrMachineAccRestr, RegistryValueKind.Binary)
            regKeyOle.SetValue("MachineLaunchRestriction", arrMachineLaunchRestr, RegistryValueKind.Binary)
            regKeyOle.SetValue("EnableDCOM", bEnableDCOM)

            ' resS_WS_Web holds the Danish text if baseForm_Load matched "da-DK", so the message
            ' language follows the culture read when the form was built.
            lblResult.Text = resS_WS_Web
            picWS_OK.Visible = False
            picS_WS_OK.Visible = False
            picS_WS_Web_OK.Visible = True
            picS_WS_ERR.Visible = False
            picS_WS_Web_ERR.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Setting Visible to True shows the about window without blocking, so the main form stays
    ''' usable while it is open.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuAbout.Click
        frmAbout.Visible = True
    End Sub

    ''' <summary>
    ''' Same action as pressing F1 in baseForm_KeyDown.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuHelp.Click
        formHelp.Visible = True
    End Sub

End Class
