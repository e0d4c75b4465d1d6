' Runs the main window for creating activation request files and processing response files through
' a single FlexeraApi instance that is created on Load and then checked on Shown. The Shown checks
' either enable the request and browse controls or leave them off and show the error. Generate and
' Process each follow the same order: disable the inputs, call the API, show the API's status and
' message through Notify, then re-enable the inputs. Customer details pass between the form and
' the shared CustomerData store through ReadCustomerData and WriteCustomerData.
Imports System.IO

Public Class frmBase
    Dim Api As FlexeraApi
    ''' <summary>
    ''' Holds the embedded flowchart resource as a byte array, ready to be written out by
    ''' RestoreFiles.
    ''' </summary>
    Dim FlowChart As Object = My.Resources.Offline_activation_flow
    ''' <summary>
    ''' Writes the embedded flowchart to WorkPath, creating the folder first if it is missing. It
    ''' returns False and writes the error to the console instead of throwing, so callers must check
    ''' the result if they need to know it failed.
    ''' </summary>
    Public Function RestoreFiles() As Boolean
        Try
            If Not Directory.Exists(Api.WorkPath) Then
                Directory.CreateDirectory(Api.WorkPath)
            End If
            File.WriteAllBytes(IO.Path.Combine(Api.WorkPath, "flowchart.pdf"), FlowChart)
            Return True
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try

    End Function

    Private Sub EnableDisableGUI(ByVal state As Boolean)
        txtActId.Enabled = state
        txtEndUserOrg.Enabled = state
        txtSalesContactEmail.Enabled = state
        txtSalesContactName.Enabled = state
        cbxProjectSegment.Enabled = state
        chkType.Enabled = state
        nudCopies.Enabled = state
        btnGenerate.Enabled = state
        btnBrowse.Enabled = state
        ' Process stays disabled after re-enabling unless a file has already been chosen, which
        ' matches the rule in txtFileName_TextChanged.
        btnProcess.Enabled = state And txtFileName.Text.Length > 0
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Only non-empty API strings are shown, so a call that sets no label leaves the status that
    ''' the caller cleared beforehand.
    ''' </summary>
    Private Sub Notify()
        If Api.StringLabel <> "" Then
            lblStatus.Text = Api.StringLabel
        End If
        If Api.StringMessage <> "" Then
            MessageBox.Show(Api.StringMessage, Api.StringCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Function InfoIsOk() As Boolean
        Return Checks.CustomerData(Me)
    End Function

    Private Sub ReadCustomerData()
        txtEndUserOrg.Text = CustomerData.CustomerDataEndUserOrganization
        txtSalesContactName.Text = CustomerData.CustomerDataSalesContactName
        txtSalesContactEmail.Text = CustomerData.CustomerDataSalesContactEmail
        ' The stored segment is 1-based and SelectedIndex is 0-based, so a stored 3 selects item
        ' 2. A stored 0 gives -1, which clears the selection.
        cbxProjectSegment.SelectedIndex = CustomerData.CustomerDataProjectSegment - 1
        ' The check list order fixes the mapping: item 0 is HVAC, 1 Security, 2 Lightning and 3
        ' Process. Each stored value must be a string that Convert.ToBoolean accepts.
        chkType.SetItemChecked(0, Convert.ToBoolean(CustomerData.CustomerDataTypeHVAC))
        chkType.SetItemChecked(1, Convert.ToBoolean(CustomerData.CustomerDataTypeSecurity))
        chkType.SetItemChecked(2, Convert.ToBoolean(CustomerData.CustomerDataTypeLightning))
        chkType.SetItemChecked(3, Convert.ToBoolean(CustomerData.CustomerDataTypeProcess))
    End Sub

    Private Sub WriteCustomerData()
        CustomerData.CustomerDataEndUserOrganization = txtEndUserOrg.Text
        CustomerData.CustomerDataSalesContactName = txtSalesContactName.Text
        CustomerData.CustomerDataSalesContactEmail = txtSalesContactEmail.Text
        ' This reverses the 0-based to 1-based shift from ReadCustomerData, so an empty selection
        ' (-1) is stored as 0.
        CustomerData.CustomerDataProjectSegment = cbxProjectSegment.SelectedIndex + 1
        If chkType.GetItemChecked(0) = True Then
            CustomerData.CustomerDataTypeHVAC = "True"
        Else
            CustomerData.CustomerDataTypeHVAC = "False"
        End If
        If chkType.GetItemChecked(1) = True Then
            CustomerData.CustomerDataTypeSecurity = "True"
        Else
            CustomerData.CustomerDataTypeSecurity = "False"
        End If
        If chkType.GetItemChecked(2) = True Then
            CustomerData.CustomerDataTypeLightning = "True"
        Else
            CustomerData.CustomerDataTypeLightning = "False"
        End If
        If chkType.GetItemChecked(3) = True Then
            CustomerData.CustomerDataTypeProcess = "True"
        Else
            CustomerData.CustomerDataTypeProcess = "False"
        End If
        ' Builds a comma-separated list of quoted names from the flags. For example, HVAC and
        ' Process checked gives "HVAC","Process" once the trailing comma is trimmed, and nothing
        ' checked leaves an empty string.
        CustomerData.CustomerDataProjectType = ""
        If CustomerData.CustomerDataTypeHVAC = "True" Then
            CustomerData.CustomerDataProjectType += """HVAC"","
        End If
        If CustomerData.CustomerDataTypeSecurity = "True" Then
            CustomerData.CustomerDataProjectType += """Security"","
        End If
        If CustomerData.CustomerDataTypeLightning = "True" Then
            CustomerData.CustomerDataProjectType += """Lighting"","
        End If
        If CustomerData.CustomerDataTypeProcess = "True" Then
            CustomerData.CustomerDataProjectType += """Process"","
        End If
        CustomerData.CustomerDataProjectType = CustomerData.CustomerDataProjectType.TrimEnd(","c)

    End Sub


    Private Sub frmBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblStatus.Text = "Loading..."
        ' The API is created here because Load runs before Shown, which depends on it.
        Api = New FlexeraApi()
    End Sub

    Private Sub frmBase_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Repaints first so that "Loading..." is visible while the checks below run.
        Me.Refresh()


        Try
            ' Each failed check sets a specific status and then throws. The Catch shows the
            ' message, and the menu and buttons enabled further down are left untouched.
            If Not Api.IsInitialized Then
                lblStatus.Text = "Initialization error"
                Throw New Exception(Api.StringMessage)
            End If
            If Api.InstallDir = "" Then
                lblStatus.Text = "License Server not installed"
                Throw New Exception("License Server not installed")
            End If
            If Api.EvbetixVersion = "" Then
                lblStatus.Text = "Cannot locate locate the license server"
                Throw New Exception("Cannot locate locate the license server")
            End If
            If Api.FnpVersion = "" Then
                lblStatus.Text = "Cannot locate locate Flexnet files"
                Throw New Exception("Cannot locate locate Flexnet files")
            End If
            ' Saved customer details fill the form only when GetCustomerData reports success.
            ' Otherwise the fields keep their current contents.
            If Api.GetCustomerData() Then
                ReadCustomerData()
            End If

            ' This is only a notice; startup goes on and the controls are still enabled.
            If Not Api.IsConfigured() Then

                MessageBox.Show("The license server needs to be configured." & Environment.NewLine & Environment.NewLine _
                    & "Please proceed with the activation process for a single activation id in order to configure the trusted storage." & Environment.NewLine _
                    & Environment.NewLine _
                    & "After having configured the license server, continue the activation process for all desired activation ID's including the activation ID used for initial configuration." _
                    , "License server needs configuration", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

            SpecialOperationsToolStripMenuItem.Enabled = True

            btnGenerate.Enabled = True
            btnBrowse.Enabled = True

            lblStatus.Text = "EVBETIX version: " & Api.EvbetixVersion & " - FNP version: " & Api.FnpVersion
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Initialization error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        ' Validation runs before anything is disabled, so a rejected form leaves every control
        ' usable.
        If InfoIsOk() = False Then
            MessageBox.Show("Please fill out all the fields before generating request file", "Information needed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        lblStatus.Text = ""
        EnableDisableGUI(False)
        ' The shared customer fields are updated from the form before the request is generated,
        ' after the inputs have been locked.
        WriteCustomerData()

        ' nudCopies.Value is a Decimal, and it is passed to the API together with the typed
        ' activation ID.
        Api.GenerateActivationRequest(txtActId.Text, nudCopies.Value)
        Notify()
        EnableDisableGUI(True)
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        ' Clearing FileName stops the dialog from suggesting the previous pick. Cancelling keeps
        ' the earlier path in txtFileName.
        dlgOpenFile.FileName = ""
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            txtFileName.Text = dlgOpenFile.FileName
        End If
    End Sub

    Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
        If txtFileName.Text.Length > 0 Then
            btnProcess.Enabled = True
        Else
            btnProcess.Enabled = False
        End If
    End Sub

    Private Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click
        lblStatus.Text = ""
        EnableDisableGUI(False)
        ' txtFileName is read-only and set only from dlgOpenFile when a file is chosen, so it
        ' holds the path shown to the user.
        Api.ProcessRequestFile(txtFileName.Text)
        ' Status and any message come from the API after processing, since lblStatus was cleared
        ' beforehand.
        Notify()
        EnableDisableGUI(True)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub baseForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then formHelp.ShowDialog()
    End Sub

    Private Sub GraphicalFlowChartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GraphicalFlowChartToolStripMenuItem.Click
        Try
            ' Writes the flowchart to WorkPath so that the copy below has a source file.
            RestoreFiles()
            If dlgSavePdf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The overwrite flag replaces an existing file at the chosen destination without
                ' asking.
                File.Copy(Path.Combine(Api.WorkPath, "flowchart.pdf"), dlgSavePdf.FileName, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Could not open file", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub YouTubeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles YouTubeToolStripMenuItem.Click
        Try
            ' Any failure to open the link is caught and ignored, so nothing happens if no handler
            ' is available.
            Process.Start("https://youtu.be/l5g2viZt0fI")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CommunityToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CommunityToolStripMenuItem.Click
        Try
            ' Failures are ignored here as well, in the same way as the video link above.
            Process.Start("https://community.example/videos/3310")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GeneralUsageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GeneralUsageToolStripMenuItem.Click
        formHelp.ShowDialog()
    End Sub

    Private Sub SpecialOperationsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SpecialOperationsToolStripMenuItem1.Click
        frmHelpSpecial.ShowDialog()
    End Sub

    Private Sub ReturnLicenseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReturnLicenseToolStripMenuItem.Click
        ' The dialog is given this form's API instance before it opens, so it works with the same
        ' session.
        frmReturn.Api = Api
        frmReturn.ShowDialog()
    End Sub

    Private Sub RepairLicenseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RepairLicenseToolStripMenuItem.Click
        ' As with Return, the repair dialog shares this form's API instance.
        frmRepair.Api = Api
        frmRepair.ShowDialog()
    End Sub
End Class
