Imports Microsoft.Win32
Imports Xunit

' The DCOM keys are the machine's own (Mono's file registry, written as root): each test creates what it needs
' and removes what it made.
Public Class DcomTests
    ' Written as the program writes them, so that both reach the same open key of Mono's registry.
    Const OleKey = "SOFTWARE\\Microsoft\\Ole"
    ''' <summary>
    ''' The server buttons check for this AppID key and write their launch and access values under
    ''' it.
    ''' </summary>
    Const AppIdKey = "SOFTWARE\\Classes\\AppID\\{AEBCF501-3E5F-11D2-9160-00609717E9F7}"
    ''' <summary>
    ''' Every value named here is deleted by CleanUp, so no test sees another's values.
    ''' </summary>
    Shared ReadOnly OleValues As String() = {"DefaultAccessPermission", "DefaultLaunchPermission", "MachineAccessRestriction", "MachineLaunchRestriction", "EnableDCOM"}

    Private Shared Sub CleanUp()
        ' With False, a key or value that is already missing is not an error, so CleanUp can run
        ' at any point. The Ole key itself is kept.
        Registry.LocalMachine.DeleteSubKeyTree(AppIdKey, False)
        Using ole = Registry.LocalMachine.OpenSubKey(OleKey, True)
            If ole IsNot Nothing Then
                For Each name In OleValues
                    ole.DeleteValue(name, False)
                Next
            End If
        End Using
    End Sub

    <Fact>
    Public Sub WorkstationWritesTheOleValues()
        ' The Ole key is created first, because the program writes its values into it.
        Registry.LocalMachine.CreateSubKey(OleKey).Close()
        Dim w As New DCOM.baseForm
        w.Show()
        Try
            w.btnWS.PerformClick()
            Using ole = Registry.LocalMachine.OpenSubKey(OleKey)
                Assert.Equal("Y", ole.GetValue("EnableDCOM"))
                ' The permission is stored as a binary value. Its length and edge bytes are
                ' compared with what the program produces, without being read further.
                Dim access = CType(ole.GetValue("DefaultAccessPermission"), Byte())
                Assert.Equal(RegistryValueKind.Binary, ole.GetValueKind("DefaultAccessPermission"))
                Assert.Equal(&HB4 + 28, access.Length)
                Assert.Equal({CByte(1), CByte(0), CByte(4), CByte(&H80)}, access.Take(4).ToArray())
                Assert.Equal(CByte(0), access.Last())
            End Using
            Assert.Equal("DCOM set for Workstation", w.lblResult.Text)
            Assert.True(w.picWS_OK.Visible)
        Finally
            w.Close()
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub ServerSetupsNeedTheServersAppIdKey()
        Registry.LocalMachine.CreateSubKey(OleKey).Close()
        ' With the AppID key absent, the server button only reports the error and writes no
        ' EnableDCOM.
        CleanUp()
        Dim w As New DCOM.baseForm
        w.Show()
        Try
            w.btnS_WS.PerformClick()
            Assert.Equal("MELSALIN Vista Server not installed - DCOM not set", w.lblResult.Text)
            Assert.True(w.picS_WS_ERR.Visible)
            Assert.Null(Registry.LocalMachine.OpenSubKey(OleKey).GetValue("EnableDCOM"))
        Finally
            w.Close()
        End Try

        ' Once the AppID key exists, a new form can complete the server setups.
        Registry.LocalMachine.CreateSubKey(AppIdKey).Close()
        w = New DCOM.baseForm
        w.Show()
        Try
            w.btnS_WS_Web.PerformClick()
            Assert.Equal("DCOM set for Server, Workstation, Webstation", w.lblResult.Text)
            Assert.True(w.picS_WS_Web_OK.Visible)
            Assert.False(w.picS_WS_Web_ERR.Visible)
            Using app = Registry.LocalMachine.OpenSubKey(AppIdKey)
                Assert.Equal(&H68 + &H10, CType(app.GetValue("LaunchPermission"), Byte()).Length)
                Assert.NotNull(app.GetValue("AccessPermission"))
            End Using
            Dim launch = CType(Registry.LocalMachine.OpenSubKey(OleKey).GetValue("DefaultLaunchPermission"), Byte())
            ' Byte 4 differs between the web and plain server setups. Pressing the other button
            ' rewrites the value, and only that button's OK picture stays visible.
            Assert.Equal(CByte(&HAC), launch(4))

            w.btnS_WS.PerformClick()
            Assert.Equal("DCOM set for Server, Workstation", w.lblResult.Text)
            Assert.True(w.picS_WS_OK.Visible)
            Assert.False(w.picS_WS_Web_OK.Visible)
            launch = CType(Registry.LocalMachine.OpenSubKey(OleKey).GetValue("DefaultLaunchPermission"), Byte())
            Assert.Equal(CByte(&HA0), launch(4))
        Finally
            w.Close()
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub DanishCultureGivesDanishTextsAndHelpAndAboutOpen()
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is set before the forms are built, so they load Danish texts. The Finally
        ' restores the culture so that later forms are in English again.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("da-DK")
        Try
            CleanUp()
            Dim w As New DCOM.baseForm
            w.Show()
            Try
                Assert.Equal("Vælg en af de følgende", w.gbxSelect.Text)
                w.btnS_WS.PerformClick()
                Assert.Equal("MELSALIN Vista Server ikke installeret - DCOM ikke sat", w.lblResult.Text)
                Dim help As New DCOM.formHelp
                help.Show()
                Assert.StartsWith("DCOM Config er udviklet", help.helpBox.Text)
                help.Close()
            Finally
                w.Close()
            End Try
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try

        Dim main = DCOM.My.MyProject.Forms.baseForm
        main.Show()
        Try
            ' The key handler is private, so it is invoked directly with F1. It shows the default
            ' help instance, which the OK button hides again.
            GetType(DCOM.baseForm).GetMethod("baseForm_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(main, {main, New KeyEventArgs(Keys.F1)})
            Assert.True(DCOM.My.MyProject.Forms.formHelp.Visible)
            Assert.StartsWith("DCOM Config is made to help configure DCOM", DCOM.My.MyProject.Forms.formHelp.helpBox.Text)
            Assert.Equal("DCOM Config - Help", DCOM.My.MyProject.Forms.formHelp.Text)
            DCOM.My.MyProject.Forms.formHelp.OKButton.PerformClick()
            Assert.False(DCOM.My.MyProject.Forms.formHelp.Visible)
            main.menuAbout.PerformClick()
            Assert.True(DCOM.My.MyProject.Forms.frmAbout.Visible)
        Finally
            DCOM.My.MyProject.Forms.frmAbout.Close()
            main.Close()
        End Try
    End Sub
End Class
