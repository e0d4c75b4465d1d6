Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit
Imports App = VelriVik

''' <summary>
''' A license server install standing in for the real one: the tools' stand-in (which refuses every
''' operation) as InstallDir\servercomptranutil.exe and as the work folder's serveractutil.exe, found
''' through HKLM; removed afterwards with the stored customer data.
''' </summary>
Public Class Setup031
    Implements IDisposable
    ''' <summary>
    ''' Unique per fixture, using eight hex characters of a GUID. It holds the install folder the
    ''' registry entry points to, and Dispose deletes it.
    ''' </summary>
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "velrivik-tests-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' A fixed folder under temp. The tests expect the program to find serveractutil.exe here and
    ''' to write Request.data and the request XML files here.
    ''' </summary>
    Public ReadOnly WorkPath As String = Path.Combine(Path.GetTempPath(), "VelriVik")
    Private Const Root As String = "SOFTWARE\Schneider Electric"
    ''' <summary>
    ''' Read as the fixture is built, before the constructor adds keys, so it records whether the
    ''' root key existed beforehand.
    ''' </summary>
    Private ReadOnly ownRoot As Boolean = Registry.LocalMachine.OpenSubKey(Root) Is Nothing

    Public Sub New()
        ' The tool is copied from the test output folder under both expected names, so either
        ' program call runs it. Passing True lets a rerun overwrite earlier copies.
        Dim tool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FlexNetTool.exe")
        IO.Directory.CreateDirectory(Dir)
        IO.Directory.CreateDirectory(WorkPath)
        File.Copy(tool, Path.Combine(Dir, "servercomptranutil.exe"), True)
        File.Copy(tool, Path.Combine(WorkPath, "serveractutil.exe"), True)
        ' CreateSubKey makes any missing keys along the path. InstallDir tells the program which
        ' folder holds servercomptranutil.exe.
        Using k As RegistryKey = Registry.LocalMachine.CreateSubKey(Root & "\StruxureWare 9.31\License Server")
            k.SetValue("InstallDir", Dir)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the whole root only when this fixture created it. Otherwise it removes only the
        ' version subkey, leaving other entries under the root as they were.
        If ownRoot Then
            Registry.LocalMachine.DeleteSubKeyTree(Root, False)
        Else
            Using k As RegistryKey = Registry.LocalMachine.OpenSubKey(Root, True)
                k.DeleteSubKeyTree("StruxureWare 9.31", False)
            End Using
        End If
        ' DeleteSetting raises ArgumentException when nothing is stored under the program's name.
        ' That happens here whenever no test left customer data behind.
        Try
            DeleteSetting("VelriVik")
        Catch ex As ArgumentException
        End Try
        IO.Directory.Delete(Dir, True)
    End Sub
End Class

''' <summary>
''' xUnit builds one Setup031 for the whole class but a new FrmBaseTests for each test. The registry
''' entries and files are therefore shared, while the form field starts empty every time.
''' </summary>
Public Class FrmBaseTests
    Implements IClassFixture(Of Setup031), IDisposable
    Private ReadOnly s As Setup031
    Private f As App.frmBase

    Public Sub New(ByVal setup As Setup031)
        s = setup
    End Sub

    ''' <summary>Opens the main form as the start does; the stand-in reports an unconfigured server.</summary>
    Private Function Open() As App.frmBase
        f = App.My.MyProject.Forms.frmBase
        ' Showing the form runs its start check. DoEvents lets the resulting message box open
        ' inside the Answer call, and the first dialog returned is that box.
        Dim box As Form = Answer(Sub()
                                     f.Show()
                                     Application.DoEvents()
                                 End Sub, Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.Equal("License server needs configuration", box.Text)
        Assert.Equal("EVBETIX version: 9.31 - FNP version: 1.0.0.0", f.lblStatus.Text)
        Return f
    End Function

    ''' <summary>
    ''' Fills every field a request needs. Only the email varies, so passing an empty one triggers
    ''' the required-field check.
    ''' </summary>
    Private Sub Fill(ByVal email As String)
        f.txtActId.Text = "ACT-1"
        f.nudCopies.Value = 2
        ' The embedded quotes are expected to be dropped: the request reads
        ' vendor{EndUserOrganization="Org A"}.
        f.txtEndUserOrg.Text = "Org ""A"""
        f.txtSalesContactName.Text = "Sam"
        f.txtSalesContactEmail.Text = email
        ' In the expected request, index 1 appears as Education and the checked items 0 and 2 as
        ' HVAC,Lighting.
        f.cbxProjectSegment.SelectedIndex = 1
        f.chkType.SetItemChecked(0, True)
        f.chkType.SetItemChecked(2, True)
    End Sub

    ''' <summary>Clicks and returns the message box that follows (Nothing if none).</summary>
    Private Shared Function Box(ByVal click As Action) As Form
        ' Answers the next dialog with OK and returns it. FirstOrDefault gives Nothing when the
        ' click opens no dialog, which the Cancel check relies on.
        Return Answer(click, Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
    End Function

    Private Shared Sub Key(ByVal form As Form, ByVal k As Keys)
        ' Finds the form's key handler by its _KeyDown suffix and calls it directly, so the key
        ' arrives without focus or a real key press. First throws if the form has no such handler.
        Dim m As MethodInfo = form.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic).First(Function(x) x.Name.EndsWith("_KeyDown"))
        m.Invoke(form, {form, New KeyEventArgs(k)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the default instance makes the next test's Open build a new form rather than
        ' reuse this one.
        App.My.MyProject.Forms.frmBase = Nothing
        DisposeForms()
    End Sub

    <Fact>
    Public Sub Start_ShowsTheStoredCustomerData()
        ' Seeded before Open because the form reads stored customer data as it starts.
        ' ProjectSegment 3 is expected to show as Healthcare, and TypeSecurity as the only checked
        ' type, Security.
        SaveSetting("VelriVik", "CustomerData", "EndUserOrganization", "Stored Org")
        SaveSetting("VelriVik", "CustomerData", "ProjectSegment", "3")
        SaveSetting("VelriVik", "CustomerData", "TypeSecurity", "True")
        Try
            Open()
            Assert.Equal("Stored Org", f.txtEndUserOrg.Text)
            Assert.Equal("Healthcare", f.cbxProjectSegment.SelectedItem)
            Assert.Equal({"Security"}, f.chkType.CheckedItems.Cast(Of String))
        Finally
            ' Removed right away, so the later check that a refused request stores nothing is not
            ' misled by these values.
            DeleteSetting("VelriVik")
        End Try
    End Sub

    <Fact>
    Public Sub Generate_EmptyRequiredField_IsRefusedBeforeTheTool()
        Open()
        Fill("")
        ' Deleting the file first means the absence check below proves that this click wrote
        ' nothing.
        File.Delete(Path.Combine(s.WorkPath, "Request.data"))
        Assert.Equal("Information needed", Box(Sub() f.btnGenerate.PerformClick()).Text)
        Assert.False(File.Exists(Path.Combine(s.WorkPath, "Request.data")))
    End Sub

    <Fact>
    Public Sub Generate_SendsTheRequestAndReportsTheRefusal()
        Open()
        Fill("sam@example.com")
        Dim refusal As Form = Box(Sub() f.btnGenerate.PerformClick())

        Assert.Equal("Error generating request", refusal.Text)
        Assert.Contains("Error: -new refused", ModalDialogs.MessageText(refusal))
        Assert.Equal("Something went wrong", f.lblStatus.Text)
        ' The request file holds the tool's command line. The output XML is named after the
        ' activation ID, hybrid=2 comes from the copies field, and the vendor fields appear in
        ' name order.
        Assert.Equal("-new """ & Path.Combine(s.WorkPath, "ACT-1.xml") & """ -activate ACT-1 hybrid=2 vendor{EndUserOrganization=""Org A""} vendor{ProjectSegment=""Education""} vendor{ProjectType=""HVAC,Lighting""} vendor{SalesContactEmail=""sam@example.com""} vendor{SalesContactName=""Sam""} -yes",
                     File.ReadAllText(Path.Combine(s.WorkPath, "Request.data")))
        ' A refused request stores no customer data.
        Assert.Equal("", GetSetting("VelriVik", "CustomerData", "EndUserOrganization", ""))
    End Sub

    <Fact>
    Public Sub Process_ReportsTheRefusal()
        Open()
        ' A minimal response file in the fixture folder, chosen through Browse before processing.
        Dim response As String = Path.Combine(s.Dir, "response.xml")
        File.WriteAllText(response, "<Response/>")
        Answer(Sub() f.btnBrowse.PerformClick(), Sub(d) ModalDialogs.ChooseFile(d, response))
        Assert.Equal(response, f.txtFileName.Text)
        Dim refusal As Form = Box(Sub() f.btnProcess.PerformClick())

        Assert.Equal("Error processing file", refusal.Text)
        ' The refusal text is expected to report that the XML was found, and then the tool's
        ' refusal of -process.
        Assert.Contains("XML located: True", ModalDialogs.MessageText(refusal))
        Assert.Contains("Error: -process refused", ModalDialogs.MessageText(refusal))
    End Sub

    <Fact>
    Public Sub ReturnCancelAndPending()
        Open()
        ' Special Operations and the other menus lie on the strip at the window's designed size.
        Assert.All(f.MenuStrip1.Items.Cast(Of ToolStripItem)(), Sub(i) Assert.True(i.Placement = ToolStripItemPlacement.Main AndAlso i.Bounds.Right <= f.MenuStrip1.ClientSize.Width, i.Text))
        Dim messages As New List(Of String)
        Dim returnForm As Form = Answer(
            Sub() f.ReturnLicenseToolStripMenuItem.PerformClick(),
            Sub(d)
                ' The return dialog is modal, so all of its steps run inside this handler before
                ' Answer returns.
                Dim r As App.frmReturn = CType(d, App.frmReturn)
                r.txtFID.Text = "FID-7"
                messages.Add(ModalDialogs.MessageText(Box(Sub() r.btnGenerate.PerformClick())))
                ' F7 on the return dialog is expected to reveal the Cancel and Pending buttons.
                Key(r, Keys.F7)
                Assert.True(r.btnCancel.Visible And r.btnPending.Visible)
                ' Cancel goes through serveractutil, which reports nothing back.
                Assert.Null(Box(Sub() r.btnCancel.PerformClick()))
                ' The pending dialog's request list holds the tool's reply to -listRequests.
                ' Cancel All then yields the third message.
                Answer(Sub() r.btnPending.PerformClick(),
                       Sub(p)
                           Dim pending As App.frmPending = CType(p, App.frmPending)
                           messages.Add(pending.txtRequests.Text)
                           messages.Add(ModalDialogs.MessageText(Box(Sub() pending.btnCancelAll.PerformClick())))
                           pending.Close()
                       End Sub)
                r.Close()
            End Sub).FirstOrDefault()

        Assert.IsType(Of App.frmReturn)(returnForm)
        ' The generate message echoes the command, with an output file named after the FID and a
        ' -return of that FID.
        Assert.Contains("servercomptranutil -new " & Path.Combine(s.WorkPath, "FID-7.xml") & " -return FID-7 -yes", messages(0))
        Assert.Contains("Error: -new refused", messages(0))
        Assert.Contains("Error: -listRequests refused", messages(1))
        Assert.Contains("Error: -cancelAll refused", messages(2))
    End Sub

    <Fact>
    Public Sub Repair_ReportsTheRefusal()
        Open()
        Dim message As String = Nothing
        Answer(Sub() f.RepairLicenseToolStripMenuItem.PerformClick(),
               Sub(d)
                   Dim r As App.frmRepair = CType(d, App.frmRepair)
                   r.txtFID.Text = "FID-8"
                   message = ModalDialogs.MessageText(Box(Sub() r.btnGenerate.PerformClick()))
                   r.Close()
               End Sub)
        ' Repair is expected to issue the same -new request, with -repair in place of -return.
        Assert.Contains("-repair FID-8 -yes", message)
        Assert.Contains("Error: -new refused", message)
    End Sub

    <Fact>
    Public Sub Help_FlowChartInstructionsSpecialHelpAndAbout()
        Open()
        Dim copy As String = Path.Combine(s.Dir, "flow.pdf")
        ' The flow chart is saved through a save dialog into the fixture folder. A PDF file begins
        ' with %PDF.
        Answer(Sub() f.GraphicalFlowChartToolStripMenuItem.PerformClick(), Sub(d) ModalDialogs.ChooseFile(d, copy))
        Assert.StartsWith("%PDF", File.ReadAllText(copy))

        ' F1 goes through the main form's key handler and opens the help window.
        Dim help As Form = Answer(Sub() Key(f, Keys.F1), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.Equal("EVBETIX Offline Activation Tool - Help", help.Text)
        Assert.Contains("Activation ID", CType(help, App.formHelp).helpBox.Text)
        Dim special As Form = Answer(Sub() f.SpecialOperationsToolStripMenuItem1.PerformClick(), Sub(d) ModalDialogs.Click(d, "OK")).FirstOrDefault()
        Assert.Contains("Return License", CType(special, App.frmHelpSpecial).helpBox.Text)
        Assert.IsType(Of App.frmAbout)(Box(Sub() f.AboutToolStripMenuItem.PerformClick()))
    End Sub
End Class
