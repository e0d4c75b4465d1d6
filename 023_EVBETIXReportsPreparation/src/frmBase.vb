' Runs as the main window of a tool that prepares a Windows machine by checking roles and
' features, registering ASP.NET on some systems and setting folder permissions. On load it builds
' the classFunc helper and runs environment checks, letting the user quit after some of them. The
' Prepare button hands the work to a BackgroundWorker, which calls the helper in a fixed order.
' The worker reports progress codes to the UI thread: 0 to 98 are ordinary steps, 99 means failure
' and 100 means success. The remaining handlers open dialogs, download pages or the temporary log
' file.
Imports System.IO

Public Class frmBase
    ''' <summary>
    ''' Helper that does the checks and preparation; it is created in frmBase_Load, so it is Nothing
    ''' until the form has loaded.
    ''' </summary>
    Dim v As classFunc
    ''' <summary>
    ''' Copy of the "show" checkbox taken on the UI thread, so the worker thread never reads the
    ''' control.
    ''' </summary>
    Dim Verbose As Boolean


    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)

        MyBase.OnLayout(e)

        Try
            If Not (BackgroundImage Is Nothing) Then
                ' To reduce flicker, only create a new background image if this
                ' control has been resized such that the new image won't fit.
                If BackgroundImage.Size = Me.ClientSize Then
                    ' Just return if the existing background image is OK:
                    Exit Sub
                Else
                    ' Throw away the old image:
                    BackgroundImage.Dispose()
                    BackgroundImage = Nothing
                End If
            End If

            ' Create the background image:
            ' Unit of size below is 1 pixel:
            Dim rect As New Rectangle(New Point(0, 0), ClientSize)
            ' A zero-size client area, such as a minimized form, makes this constructor throw; the
            ' empty Catch then leaves the form with no background image until the next layout.
            Dim bmp As New Bitmap(ClientSize.Width, ClientSize.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            Dim lgBrush As New Drawing2D.LinearGradientBrush(rect, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)

            ' With the triangular focus at 0, the ending colour (BackColor) sits at the left edge
            ' and fades to the lighter colour at the right edge.
            lgBrush.SetBlendTriangularShape(0.0F)

            g.FillRectangle(lgBrush, rect)

            g.Dispose()
            lgBrush.Dispose()
            ' The form keeps the bitmap and disposes it above on the next resize.
            BackgroundImage = bmp
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnPrepare_Click(sender As Object, e As EventArgs) Handles btnPrepare.Click
        ' Both controls stay disabled until RunWorkerCompleted, because calling RunWorkerAsync
        ' while the worker is busy throws InvalidOperationException.
        btnPrepare.Enabled = False
        chkShow.Enabled = False

        lblStatus.Text = "Checking Roles and Features - Please wait"
        barProgress.Style = ProgressBarStyle.Continuous
        barProgress.Value = 0

        Verbose = chkShow.Checked

        ' The log must be set up before the worker starts, since DoWork writes to it.
        v.InitLog()

        Me.bgWork.RunWorkerAsync()
    End Sub

    Private Sub bgWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWork.DoWork
        ' Runs on a pool thread, so it touches the UI only through ReportProgress; that needs
        ' WorkerReportsProgress enabled on the component.
        Try

            bgWork.ReportProgress(0, "Checking roles and features")
            ' m_Result is a shared text buffer; this line resets it at the start of each run and
            ' later steps append to it.
            m_Result = ":Checking roles and features" + m_nl

            v.WriteLog("*** Checking roles and features ***")
            v.Dism(bgWork, Verbose)
            ' ASP.NET registration runs only when the OS version text names one of these two
            ' systems; on any other OS the code goes straight to permissions.
            If (m_OsInfo.Version.Contains("2008 R2") Or m_OsInfo.Version.Contains("Windows 7")) Then
                bgWork.ReportProgress(97, "Registering Framework with ASP.NET")
                m_Result += m_nl2 + ":Registering ASP.NET" + m_nl
                v.WriteLog("*** Registering ASP.NET ***")

                v.AspNet(Verbose)
            End If
            bgWork.ReportProgress(98, "Setting permissions")
            m_Result += m_nl2 + ":Setting permission on Temporary ASP.NET Files directory" + m_nl
            v.WriteLog("*** Setting permission on Temporary ASP.NET Files directory ***")

            v.AccessLevel(Verbose)
            ' Failure is found by text search on the lowercased result, for example "Error: access
            ' denied" matches "error:". A word that only contains "error", with no space before it
            ' or colon after it, does not match.
            If (m_Result.ToLower().Contains(" error") Or m_Result.ToLower().Contains("error:")) Then
                ' Code 99 marks failure. The text passed here is not shown, because the handler
                ' replaces the label with a fixed message.
                bgWork.ReportProgress(99, "Completed with error(s)" + m_nl + "Check the verbose output for more information")
            Else
                bgWork.ReportProgress(100)
            End If

        Catch ex As Exception
            m_Result += m_nl2 + ex.Message
            v.WriteLog("*** Exception caught during preparation ***" + m_nl + ex.Message)
            ' Any exception in the steps above ends the run with the failure code, and the later
            ' steps are skipped.
            bgWork.ReportProgress(99, ex.Message)
        End Try
    End Sub

    Private Sub bgWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWork.ProgressChanged

        ' Only codes 0 to 98 move the bar. 99 and 100 are status signals, so the bar stays at its
        ' last step value.
        If (e.ProgressPercentage >= 0 And e.ProgressPercentage <= 98) Then
            ' UserState is an Object and is assigned to Text without a cast.
            lblStatus.Text = e.UserState
            barProgress.Value = e.ProgressPercentage
        End If

        If (e.ProgressPercentage = 99) Then
            lblStatus.Text = "Couldn't check all Roles and Features"
            ' On failure the log opens right away, whether or not the verbose box is ticked.
            OpenLogFile()
        End If

        If (e.ProgressPercentage = 100) Then
            lblStatus.Text = "All Roles and Features checked"
        End If

    End Sub
    Private Sub bgWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWork.RunWorkerCompleted
        ' Runs on the UI thread after DoWork returns, including after the caught exception path.
        ResetVisuals()
        btnPrepare.Enabled = True
        chkShow.Enabled = True


        ' This reads the checkbox again rather than Verbose, which is safe because the checkbox
        ' stayed disabled during the run.
        If (chkShow.Checked) Then
            OpenLogFile()
        End If

    End Sub
    Private Sub OpenLogFile()
        Try
            Dim p As New Process()
            ' The log file has a fixed name in the user's temp folder; the file opens through its
            ' shell association.
            p.StartInfo.FileName = Path.GetTempPath() + "EvbetixReportsPreparation.log"
            p.Start()
            ' Close and Dispose free only the Process object; the viewer that was started keeps
            ' running. A missing file or a missing association throws, and the empty Catch ignores
            ' it.
            p.Close()
            p.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.ShowDialog()
    End Sub
    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        formHelp.ShowDialog()
    End Sub


    Private Sub frmBase_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' This fires only when the form itself gets the key, for example with KeyPreview on;
        ' otherwise the focused child control takes F1.
        If (e.KeyCode = Keys.F1) Then
            formHelp.ShowDialog()
        End If
    End Sub


    Private Sub DirectLinkToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles lnkNETdirect.Click
        ' Each link handler opens its address in the default browser through the shell and does
        ' not wait for it.
        Process.Start("https://download.microsoft.com/download/F/9/4/F942F07D-F26F-4F30-B4E3-EBD54FABA377/NDP462-KB3151800-x86-x64-AllOS-ENU.exe")
    End Sub
    Private Sub DownloadPageToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles lnkNETpage.Click
        Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=53344")
    End Sub
    Private Sub DirectLinkToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Process.Start("http://download.microsoft.com/download/0/4/B/04BE03CD-EAF3-4797-9D8D-2E08E316C998/SQLEXPRADV_x64_ENU.exe")
    End Sub
    Private Sub DownloadPageToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Process.Start("http://www.microsoft.com/en-us/download/details.aspx?id=30438")
    End Sub
    Private Sub DirectLinkToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles lnk2012direct.Click
        Process.Start("https://download.microsoft.com/download/F/6/7/F673709C-D371-4A64-8BF9-C1DD73F60990/ENU/x64/SQLEXPRADV_x64_ENU.exe")
    End Sub
    Private Sub DownloadPageToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles lnk2012page.Click
        Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=50003")
    End Sub

    Private Sub lnk2014direct_Click(sender As Object, e As EventArgs) Handles lnk2014direct.Click
        Process.Start("https://download.microsoft.com/download/2/A/5/2A5260C3-4143-47D8-9823-E91BB0121F94/SQLEXPRADV_x64_ENU.exe")
    End Sub

    Private Sub lnk2014page_Click(sender As Object, e As EventArgs) Handles lnk2014page.Click
        Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=53167")
    End Sub

    Private Sub lnk2016direct_Click(sender As Object, e As EventArgs) Handles lnk2016direct.Click
        Process.Start("https://download.microsoft.com/download/9/0/7/907AD35F-9F9C-43A5-9789-52470555DB90/ENU/SQLEXPRADV_x64_ENU.exe")
    End Sub

    Private Sub lnk2016page_Click(sender As Object, e As EventArgs) Handles lnk2016page.Click
        Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=54284")
    End Sub

    Private Sub lnkSSMSpage_Click(sender As Object, e As EventArgs) Handles lnkSSMSpage.Click
        Process.Start("https://docs.microsoft.com/en-us/sql/ssms/download-sql-server-management-studio-ssms")
    End Sub

    Private Sub lnkSSMSdirect_Click(sender As Object, e As EventArgs) Handles lnkSSMSdirect.Click
        Process.Start("https://go.microsoft.com/fwlink/?linkid=864329")
    End Sub

    Private Sub Error1001ImportingReportPackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Error1001ImportingReportPackToolStripMenuItem.Click
        Dim p As New Process()
        ' The support articles open the same way, by using a web address as the file name for the
        ' shell.
        p.StartInfo.FileName = "http://supportkb.example/view.php?AID=13598"
        p.Start()
    End Sub

    Private Sub InstallerCrashesDuringFIPSEnabledToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InstallerCrashesDuringFIPSEnabledToolStripMenuItem.Click
        Dim p As New Process()
        p.StartInfo.FileName = "http://supportkb.example/view.php?AID=18569"
        p.Start()
    End Sub

    Private Sub UACErrorOpeningReportsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UACErrorOpeningReportsToolStripMenuItem.Click
        Dim p As New Process()
        p.StartInfo.FileName = "http://supportkb.example/view.php?AID=18535"
        p.Start()
    End Sub

    Private Sub SQLConfigurationErrorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SQLConfigurationErrorToolStripMenuItem.Click
        Dim p As New Process()
        p.StartInfo.FileName = "http://supportkb.example/view.php?AID=18838"
        p.Start()
    End Sub

    Private Sub PreparationFailsDueToDISMErrorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PreparationFailsDueToDISMErrorToolStripMenuItem.Click
        Dim p As New Process()
        p.StartInfo.FileName = "http://supportkb.example/view.php?AID=19188"
        p.Start()
    End Sub

    Private Sub frmBase_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The helper is created and initialised before anything below reads m_OsInfo or calls a
        ' check.
        v = New classFunc()
        v.Init()
        ResetVisuals()

        lblStatus.Text = "OS: " + m_OsInfo.Version

        Try


            ' The checks run in a fixed order. The administrator, OS and .NET checks let the user
            ' quit, while the FIPS and password checks only warn.
            If (Not v.IsLocalAdmin()) Then
                If (MessageBox.Show("The user you are logged in with """ + My.User.Name + """ is not in the local administrator group" _
                    + Environment.NewLine + Environment.NewLine _
                    + "Do you want to run the program anyway?", "EVBETIX Reports Preparation - Administrator rights", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.No) Then
                    ' Close then Exit Sub skips the remaining checks once the user declines.
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If
            End If


            If (Not v.OsVersionSupported()) Then
                Dim res = _
                    MessageBox.Show("Your operating system """ & m_OsInfo.Version & """ is not supported" _
                        + Environment.NewLine + Environment.NewLine _
                        + "Do you want to run the program anyway?", _
                        "EVBETIX Reports Preparation - Operating system not supported", _
                       MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                ' The button state comes from m_OsInfo and is set before the user's answer, so
                ' choosing to continue does not re-enable it.
                btnPrepare.Enabled = m_OsInfo.Enable

                If (res = Windows.Forms.DialogResult.No) Then
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If
            End If

            If (Not v.DotNetSupported()) Then

                If (MessageBox.Show("The installed version of .NET Framework is not supported" _
                    + Environment.NewLine + "Version: " + m_DotNetVersion.Version _
                    + Environment.NewLine + "Information: " + m_DotNetVersion.Description _
                    + Environment.NewLine + Environment.NewLine _
                    + "Do you want to run the program anyway?", "EVBETIX Reports Preparation - .NET Framework Version", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.No) Then
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If
            End If

            If (v.FipsEnabled()) Then
                MessageBox.Show("FIPS compliant algorithms enabled" & Environment.NewLine & Environment.NewLine & "Please disable the group policy defining to use FIPS compliant algorithms (refer to the tips section in this tool)", "FIPS compliant algoritms enabled", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If Not v.CheckPasswordPolicy() Then
                MessageBox.Show("The Windows password policy inhibits installing WebReports, or is inconvenient for WebReports." _
                    & Environment.NewLine & Environment.NewLine & "Please review the password policy settings, making sure that the password doesn't require more than 8 characters, and that the password never expires.", "Password policy conflict", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            ' An exception in any check skips all the checks after it and is shown only as an
            ' information box; the form stays open.
            MessageBox.Show(ex.Message, "Exception while checking environment   ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub

    Private Sub ResetVisuals()
        barProgress.Style = ProgressBarStyle.Continuous
        ' A speed of 0 stops any marquee animation, so the bar shows an empty continuous state.
        barProgress.MarqueeAnimationSpeed = 0
        barProgress.Value = 0
    End Sub

    Private Sub btnSqlHelper_Click(sender As Object, e As EventArgs) Handles btnSqlHelper.Click
        ' Each click builds a new dialog instance and blocks this form until that dialog closes.
        Call New frmDefaultSqlInstall().ShowDialog()
    End Sub

End Class
