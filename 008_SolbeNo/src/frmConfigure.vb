' Hosts a backup screen and a restore screen as child forms over a tab control, and switches which
' one is visible, sized and served by the shared Backup menu items as the tab changes. On load it
' checks a licence file and, if the check fails, enables a timer whose tick exits the application.
' m_Showing records the visible screen. The tab, resize and closing handlers read it together with
' each screen's OK flag, and refuse to leave a tab or close the form while a screen is not OK.
' Option Compare Text makes the string comparisons below case-insensitive, such as the tab names
' and the licence description.
Option Compare Text

Public Class frmConfigure

    Private Enum FS
        Backup = 1
        Restore
    End Enum
    Private m_CallBackup As Boolean = False
    Private m_CallRestore As Boolean = False
    Private m_Backup As frmBackup
    Private m_Restore As frmRestore
    ''' <summary>
    ''' Holds which child screen is shown. It is zero, matching neither case, until the first tab
    ''' change, so the first hide step and the Selecting check do nothing.
    ''' </summary>
    Private m_Showing As FS
    Public g_AutoBackup As Boolean

    Public Sub New()

        InitializeComponent()
        AddHandler Me.Load, AddressOf Me_Load

    End Sub

    ''' <summary>
    ''' Hosts the two screens over the tab pages and joins the Backup menu items to their handlers.
    ''' Without a valid licence the demonstration timer ends the program after an hour. The
    ''' command-line switch /auto starts the automatic backup.
    ''' </summary>
    Private Sub Me_Load(ByVal s As Object, ByVal e As System.EventArgs)

        tmrLicense.Enabled = Not ReadLicense()
        ' The switch must match exactly, case included, because the collection's Contains ignores
        ' Option Compare.
        g_AutoBackup = My.Application.CommandLineArgs.Contains("/auto")

        m_Backup = New frmBackup
        m_Restore = New frmRestore
        For Each F As Form In New Form() {m_Backup, m_Restore}
            ' A form must stop being top level before it can be added as a child control of this
            ' form.
            F.TopLevel = False
            Controls.Add(F)
        Next

        ' These menu items belong to this form but act on the backup screen;
        ' tabFunction_SelectedIndexChanged hides them while Restore is shown.
        AddHandler mnuBackupFileOpen.Click, AddressOf m_Backup.mnuFileOpen_Click
        AddHandler mnuBackupFileSave.Click, AddressOf m_Backup.mnuFileSave_Click
        AddHandler mnuBackupFileSaveAs.Click, AddressOf m_Backup.mnuFileSaveAs_Click
        AddHandler mnuBackupHelpSearch.Click, AddressOf m_Backup.mnuHelpSearch_Click
        AddHandler mnuBackupHelpRemoveDuplicates.Click, AddressOf m_Backup.mnuHelpRemoveDuplicates_Click
        AddHandler mnuBackupHelpTotalSize.Click, AddressOf m_Backup.mnuHelpTotalSize_Click
        AddHandler mnuBackupHelpConfigure.Click, AddressOf m_Backup.mnuHelpConfigure_Click

        tabFunction.SelectedIndex = 0
        ' Called directly because setting an index that is already zero raises no
        ' SelectedIndexChanged, and the first screen must still be placed and shown.
        tabFunction_SelectedIndexChanged(tabFunction, e)

    End Sub

    Private Sub tmrLicense_Tick(ByVal s As Object, ByVal e As System.EventArgs) Handles tmrLicense.Tick

        Application.Exit()

    End Sub

    Private Function ReadLicense() As Boolean

        ' Any failure, such as a missing or short file or a character code below 122, jumps to
        ' Preret and reports no licence.
        On Error GoTo Preret

        Dim FN As String
        Dim B As Byte()
        Dim I As Integer
        Dim S As String
        Dim SM As String
        Dim DE As String
        Dim NL As Short
        Dim NG As Short
        Dim C As Short

        FN = My.Application.Info.DirectoryPath & "\ControlSuite.lic"

        B = My.Computer.FileSystem.ReadAllBytes(FN)

        I = 0
        ' Skips the first line; the index then steps past its CR and LF.
        Do While Chr(B(I)) <> vbCr And I < UBound(B) - 1
            I = I + 1
        Loop
        I = I + Len(vbCrLf)

        S = ""
        ' Collects the second line, stopping before the file's last two bytes.
        Do While (I < UBound(B) - 1)
            S = S & Chr(B(I))
            I = I + 1
        Loop

        If Len(S) < 3 Then
            ReadLicense = False
            Exit Function
        End If

        ' The first character's code gives the length NL. Each of the next NL characters, less
        ' 122, builds DE and adds to NG, so codes 187 and 188 give 65 and 66 and an NG of 131.
        NL = Asc(Microsoft.VisualBasic.Left(S, 1))
        DE = ""
        NG = 0

        For I = 2 To 1 + NL
            C = Asc(Mid(S, I, 1)) - 122
            DE = DE & Chr(C)
            NG = NG + C
        Next

        SM = ""
        Dim CK As Char
        ' The remaining characters, each less 122, up to Chr(21) or the end, form the digits that
        ' Val compares with NG.
        For I = 1 + NL + 1 To Len(S)
            CK = Mid(S, I, 1)
            If CK = Chr(21) Then
                Exit For
            End If
            SM = SM & Chr(Asc(CK) - 122)
        Next

        If Val(SM) <> NG Then
            ReadLicense = False
            Exit Function
        End If

        ' A well-formed file with this description still counts as unlicensed, so the timer stays
        ' on.
        If DE = "One Hour Demonstration" Then

            ReadLicense = False
            Exit Function

        End If

        ReadLicense = True

        Exit Function

Preret:
        ReadLicense = False
        Exit Function

    End Function

    Private Sub tabFunction_Selecting(ByVal s As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabFunction.Selecting

        If tabFunction.SelectedTab Is Nothing Then Exit Sub

        ' Cancels leaving the current tab while its screen reports not OK, with a beep as the only
        ' feedback.
        Select Case m_Showing
            Case FS.Backup
                e.Cancel = Not m_Backup.OK
            Case FS.Restore
                e.Cancel = Not m_Restore.OK
        End Select

        If e.Cancel = True Then Beep()

    End Sub

    Private Sub tabFunction_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFunction.SelectedIndexChanged

        Dim F As Form

        If tabFunction.SelectedTab Is Nothing Then Exit Sub

        ' Hides the screen being left before the new one is chosen.
        Select Case m_Showing
            Case FS.Backup
                m_Backup.Visible = False
            Case FS.Restore
                m_Restore.Visible = False
        End Select

        Select Case tabFunction.SelectedTab.Name

            Case "tpgBackup"
                m_Showing = FS.Backup
                F = m_Backup
                mnuBackupFileOpen.Visible = True
                mnuBackupFileSave.Visible = True
                mnuBackupFileSaveAs.Visible = True
                mnuFileSeparatorAfterSaveAs.Visible = True
                mnuBackupHelpSearch.Visible = True
                mnuBackupHelpConfigure.Visible = False
                mnuSeparatorAfterConfigure.Visible = True
                mnuBackupHelpTotalSize.Visible = True
                mnuBackupHelpRemoveDuplicates.Visible = True
                mnuSeparatorAfterTotal.Visible = True

            Case "tpgRestore"
                m_Showing = FS.Restore
                F = m_Restore
                mnuBackupFileOpen.Visible = False
                mnuBackupFileSave.Visible = False
                mnuBackupFileSaveAs.Visible = False
                mnuFileSeparatorAfterSaveAs.Visible = False
                mnuBackupHelpSearch.Visible = False
                mnuBackupHelpConfigure.Visible = False
                mnuSeparatorAfterConfigure.Visible = False
                mnuBackupHelpRemoveDuplicates.Visible = False
                mnuBackupHelpTotalSize.Visible = False
                mnuSeparatorAfterTotal.Visible = False

            Case Else
                Exit Sub

        End Select

        F.BringToFront()
        ' Both screens use tpgBackup's offset, which relies on the tab pages sharing one position.
        F.Left = tabFunction.Left + tpgBackup.Left
        F.Top = tabFunction.Top + tpgBackup.Top
        ' Sizes the screen to its page before it is shown.
        frmConfigure_Resize(Me, e)
        F.Show()

    End Sub

    Private Sub frmConfigure_Resize(ByVal s As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Select Case m_Showing
            Case FS.Backup
                m_Backup.Width = tpgBackup.Width
                m_Backup.Height = tpgBackup.Height
            Case FS.Restore
                m_Restore.Width = tpgRestore.Width
                m_Restore.Height = tpgRestore.Height
        End Select

    End Sub

    Private Sub frmRestore_FormClosing(ByVal s As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Errors are passed over, so a failing call here does not stop the close.
        On Error Resume Next

        ' Each close attempt asks only one screen to cancel, Backup first. The form closes only
        ' once both report OK, and then it closes both screens too.
        If Not m_Backup.OK Then
            e.Cancel = True
            m_Backup.cmdCancel_Click(m_Backup, New System.EventArgs)
            Exit Sub
        End If

        If Not m_Restore.OK Then
            e.Cancel = True
            m_Restore.cmdCancel_Click(m_Restore, New System.EventArgs)
            Exit Sub
        End If

        m_Backup.Close()
        m_Restore.Close()

    End Sub

    Private Sub mnuFileExit_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click

        Select Case tabFunction.SelectedTab.Name
            Case "tpgBackup"
                ' Exit is forwarded to the screen on the current tab.
                m_Backup.mnuFileExit_Click(s, e)
            Case "tpgRestore"
                m_Restore.mnuFileExit_Click(s, e)
        End Select

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click

        ' Opens About modally, blocking this form until it is dismissed.
        frmAbout.ShowDialog()

    End Sub

End Class
