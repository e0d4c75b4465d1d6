''' <summary>
''' Main form for File2Printer - Configuration
''' </summary>
Public Class frmBase
    Private clsFunc As New ClassFunc
    Private strErr As String = ""

    ''' <summary>
    ''' Rebuilds the gradient background only when the client size changes, so repeated layout
    ''' passes reuse the same bitmap. The old bitmap is disposed before it is replaced.
    ''' </summary>
    Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
        ' A bit of scaled gradient for all

        MyBase.OnLayout(e)
        ' Any exception is swallowed and the form keeps its plain BackColor. For example, a
        ' zero-width client area (such as when minimized) makes the Bitmap constructor throw.
        Try
            If Me.BackgroundImage IsNot Nothing Then
                If Me.BackgroundImage.Size = Me.ClientSize Then
                    Return
                End If
                Me.BackgroundImage.Dispose()
                Me.BackgroundImage = Nothing
            End If

            Dim area As New Rectangle(New Point(0, 0), Me.ClientSize)

            Dim b As New System.Drawing.Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            Dim g As Graphics = Graphics.FromImage(b)
            Dim br As New System.Drawing.Drawing2D.LinearGradientBrush _
                (area, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
            ' A focus of 0 puts the pure ending colour (BackColor) at the left edge, fading
            ' linearly to the lighter starting colour at the right edge.
            br.SetBlendTriangularShape(0.0F)
            g.FillRectangle(br, area)
            g.Dispose()
            br.Dispose()
            ' The form takes the bitmap, and it is disposed on the next size change; g and br are
            ' released above because only the bitmap is kept.
            Me.BackgroundImage = b
        Catch ex As Exception

        End Try
    End Sub

    'Menu items
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles AboutToolStripMenuItem.Click
        ' Show frmAbout
        frmAbout.ShowDialog()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles HelpToolStripMenuItem.Click
        ' Help
        formHelp.Show()
    End Sub

    Private Sub frmBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles MyBase.KeyDown

        ' F1 opens the same help form as the Help menu item.
        If e.KeyCode = Keys.F1 Then
            formHelp.Show()
        End If
    End Sub

    ' Event handlers
    Private Sub frmBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        ' Initialized
        PopulatePrinters()
        ' Both lists are filled before the configuration is read, so the combo boxes already hold
        ' their items when saved values are applied.
        PopulateEvbetixDbs()

        ' Read configuration
        strErr = clsFunc.ReadConfiguration
        ' m_intCrLf is read only after ReadConfiguration has run. It is used directly as the combo
        ' index, so its value must match the position of the matching entry in cbxCrLf.
        cbxCrLf.SelectedIndex = m_intCrLf
        ' An empty string from ReadConfiguration means success, and any other text is the message
        ' shown. strErr is cleared so a later save starts without an old error.
        If strErr.Length > 0 Then
            MessageBox.Show(strErr, "Error reading configuration", MessageBoxButtons.OK, MessageBoxIcon.Information)
            strErr = ""
        End If

        ' Service status polling starts only once the form and configuration are loaded.
        servTim.Enabled = True
    End Sub

    Private Sub btnBrowseFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnBrowseFilePath.Click

        If dlgFolderBrowse.ShowDialog = Windows.Forms.DialogResult.OK Then
            If dlgFolderBrowse.SelectedPath <> "" Then
                txtFilePath.Text = dlgFolderBrowse.SelectedPath
                ' Setting txtFilePath.Text also raises TextChanged, which runs UpdateIndications
                ' and re-evaluates whether Save is allowed.
                m_strPath = txtFilePath.Text
            End If
        End If
    End Sub

    Private Sub cbxInstalledPrinters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbxInstalledPrinters.SelectedIndexChanged

        ' Set button according to control
        If cbxInstalledPrinters.SelectedItem.ToString.Length > 0 Then
            ' The test button needs a printer name to pass to RawPrinterHelper, so an empty name
            ' keeps it disabled.
            btnTestString.Enabled = True
        Else
            btnTestString.Enabled = False
        End If

        ' Any change clears the last save result, so the status never describes settings that have
        ' since changed.
        resetIndications()

        ' Can settings be saved
        If CheckSettingsForSave() Then
            btnSave.Enabled = True
        Else
            btnSave.Enabled = False
        End If
    End Sub

    Private Sub btnTestString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnTestString.Click

        Try
            Dim testString As String = InputBox("Enter a test message to send to the printer", "Send a test",
                                                "This is a test from File2Print - Configuration")
            ' InputBox returns an empty string on Cancel, so cancelling or clearing the text sends
            ' nothing.
            If testString <> "" Then
                ' The test text gets the same CR LF framing as the current m_intCrLf setting, so
                ' the printout shows what the service would send.
                RawPrinterHelper.SendStringToPrinter(cbxInstalledPrinters.SelectedItem, HandleCrLf(testString))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error sending test to printer", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnSave.Click

        ' Real changes
        strErr = clsFunc.WriteConfiguration

        If strErr.Length > 0 Then
            MessageBox.Show(strErr, "Error saving configuration", MessageBoxButtons.OK, MessageBoxIcon.Information)
            strErr = ""

            ' Only one of picErr and picOK becomes visible per save; resetIndications hides both
            ' on the next edit.
            picErr.Visible = True
            lblStatus.Text = "Error saving configuration"
        Else
            picOK.Visible = True
            lblStatus.Text = "Configuration saved"

            ' Restart service if it is running
            Try
                ' Refresh is needed because ServiceController caches Status; without it, a service
                ' started or stopped elsewhere would be misjudged.
                servCtrl.Refresh()
                If servCtrl.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    Try
                        ' Windows accepts custom service commands only in the range 128 to 255,
                        ' and only a running service can receive one. That is why the status is
                        ' checked first.
                        servCtrl.ExecuteCommand(201)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Error reloading service configuration", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        lblStatus.Text = "Configuration saved, but service not reloaded"
                    End Try
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' One handler covers the source radio buttons, the path box and the database list, so every
    ''' input that CheckSettingsForSave reads re-evaluates the Save button.
    ''' </summary>
    Private Sub UpdateIndications(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles rbnDir.CheckedChanged, rbnEvbetix.CheckedChanged, txtFilePath.TextChanged, cbxEvbetixDb.SelectedIndexChanged

        resetIndications()

        ' Can settings be saved
        If CheckSettingsForSave() Then
            btnSave.Enabled = True
        Else
            btnSave.Enabled = False
        End If
    End Sub

    Private Sub PopulatePrinters()
        Dim strPrinter As String

        ' Clearing first lets the list be rebuilt without duplicate entries.
        cbxInstalledPrinters.Items.Clear()

        For Each strPrinter In clsFunc.InstalledPrinters
            cbxInstalledPrinters.Items.Add(strPrinter)
        Next

        ' With no printers installed, the combo stays disabled. Then no printer can be selected,
        ' so CheckSettingsForSave keeps Save off.
        If cbxInstalledPrinters.Items.Count > 0 Then
            cbxInstalledPrinters.Enabled = True
        Else
            cbxInstalledPrinters.Enabled = False
        End If
    End Sub

    Private Sub PopulateEvbetixDbs()
        Dim strDb As String

        cbxEvbetixDb.Items.Clear()

        For Each strDb In clsFunc.EvbetixDbs
            cbxEvbetixDb.Items.Add(strDb)
        Next

        ' With no databases listed, rbnEvbetix is disabled, so Directory stays the only source that
        ' can be chosen.
        If cbxEvbetixDb.Items.Count > 0 Then
            cbxEvbetixDb.Enabled = True
            rbnEvbetix.Enabled = True
        Else
            cbxEvbetixDb.Enabled = False
            rbnEvbetix.Enabled = False
        End If
    End Sub

    Private Sub resetIndications()
        picErr.Visible = False
        picOK.Visible = False
        lblStatus.Text = ""

        ' Only the control for the selected source stays usable: the folder browser for Directory,
        ' the database list otherwise.
        If rbnDir.Checked Then
            btnBrowseFilePath.Enabled = True
            cbxEvbetixDb.Enabled = False
        Else
            btnBrowseFilePath.Enabled = False
            cbxEvbetixDb.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A printer is required, plus either a non-empty path with Directory selected or a chosen
    ''' database with Evbetix selected. For example, a printer with Evbetix checked but no database
    ''' selected returns False. And/Or evaluate every operand, which is harmless here because none
    ''' of them can throw.
    ''' </summary>
    Private Function CheckSettingsForSave() As Boolean
        ' Check that there are no conflicts and all settings needed are made
        If cbxInstalledPrinters.SelectedItem IsNot Nothing And
        ((rbnDir.Checked And txtFilePath.Text.Length > 0) Or
        (rbnEvbetix.Checked And cbxEvbetixDb.SelectedItem IsNot Nothing)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For example, enBeforeAndAfter with "abc" sends CR LF, abc, CR LF, which is 7 characters. An
    ''' unknown value still prints, with a marker, so a bad setting shows up on paper.
    ''' </summary>
    Private Function HandleCrLf(ByVal txt As String)
        ' Mono: Environment.NewLine is LF only, so CR LF is written out below
        Select Case m_intCrLf
            Case VarCrLf.enBefore
                Return vbCrLf & txt
            Case VarCrLf.enAfter
                Return txt & vbCrLf
            Case VarCrLf.enBeforeAndAfter
                Return vbCrLf & txt & vbCrLf
            Case VarCrLf.enNone
                Return txt
            Case Else
                Return "!!!Invalid CrLf configuration!!! - " & txt
        End Select
    End Function

    Private Sub btnServStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnServStart.Click

        Try
            ' A failure here, such as a service that is already running or not installed, is
            ' reported in a message box and not raised.
            servCtrl.Start()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error starting service", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnServStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnServStop.Click

        Try
            ' Stop returns without waiting for the service to reach Stopped; servTim picks up the
            ' new state later.
            servCtrl.Stop()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error stopping service", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub servTim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles servTim.Tick
        ' Each tick delegates the service status check to ClassFunc, at the interval set on
        ' servTim.
        clsFunc.ServCheck()
    End Sub
End Class
