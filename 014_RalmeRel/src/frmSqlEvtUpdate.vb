' A dialog that finds two GUIDs in an agent log file, writes the first of them onto the newest
' tbEvents rows in the reporting database, and then lets the user put the second one back once
' newer events arrive. btnReadSetGuid_Click drives the flow: readFile fills txtGuidFirst and
' txtGuidLast, ExecuteSql performs the swap and returns the affected OriginalSeqNo,
' updateLastStamp records the newest event time, and timCheck polls that time. The text boxes
' carry state between these steps, so btnResetGuid_Click depends on the values set earlier. Close
' stays disabled while a swap is pending.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Public Class frmSqlEvtUpdate

    ''' <summary>
    ''' Runs whichever way the dialog closes, so the base form's buttons come back even when the
    ''' dialog is not closed through btnClose.
    ''' </summary>
    Private Sub frmSqlEvtUpdate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'After closing the form - allow form/app to close
        frmBase.EnblFixBtns(True)
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Starts with only the read button active, because reset needs an OriginalSeqNo that only a
    ''' successful swap supplies.
    ''' </summary>
    Private Sub frmSqlEvtUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Setting form fields to default values
        timCheck.Enabled = False
        btnReadSetGuid.Enabled = True
        btnResetGuid.Enabled = False

        'Resetting form fields to default values
        txtGuidFirst.Text = ""
        txtGuidLast.Text = ""
        txtOriginalSeqNo.Text = ""
        txtLastTimeStamp.Text = ""
        lblWait.Visible = False

        btnClose.Enabled = True

    End Sub

    ''' <summary>
    ''' Builds the gradient background again only when the client size changes, because a bitmap of
    ''' the same size is reused. The brush runs from LightLight(BackColor) to BackColor, and the
    ''' triangular blend at 0.4 puts plain BackColor 40% of the way across with lighter edges. A
    ''' zero-sized client area makes the Bitmap constructor throw, and the empty Catch then leaves
    ''' the form with no background image.
    ''' </summary>
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Try
            If BackgroundImage IsNot Nothing Then
                If BackgroundImage.Size = Me.ClientSize Then Exit Try
                BackgroundImage.Dispose()
                BackgroundImage = Nothing
            End If
            Dim rc As New Rectangle(New Point(0, 0), Me.ClientSize)
            Dim bmp As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            Dim gr As Graphics = Graphics.FromImage(bmp)
            Dim br As New Drawing2D.LinearGradientBrush(rc, ControlPaint.LightLight(Me.BackColor), Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
            br.SetBlendTriangularShape(0.4F)
            gr.FillRectangle(br, rc)
            gr.Dispose()
            br.Dispose()
            Me.BackgroundImage = bmp
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Only "#" from readFile means both GUIDs were found. Any other string is an error text, which
    ''' is shown to the user before the buttons are restored.
    ''' </summary>
    Private Sub btnReadSetGuid_Click(sender As Object, e As EventArgs) Handles btnReadSetGuid.Click
        Dim strReadReturn As String = readFile()
        If strReadReturn = "#" Then

            'Disable button
            btnReadSetGuid.Enabled = False
            ' Close stays disabled from here until a reset completes or a failure path below turns
            ' it back on.
            btnClose.Enabled = False

            'Run SQL command
            Dim strSqlReturn As String = ExecuteSql(txtGuidFirst.Text, txtGuidLast.Text)

            'Verifying SQL command and set values accordingly to screen
            If strSqlReturn.Contains("#") Then
                ' No updated row counts as failure, and the buttons are
                ' restored since no swap is left pending.
                If strSqlReturn.Split("#")(3) = "0" Then
                    ' The error message shows the row count from the last field of ExecuteSql's
                    ' result. Splitting "#abc#42#0" on "#" gives "", "abc", "42", "0".
                    MessageBox.Show(strSqlReturn.Split("#")(3), "Error setting GUID", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    btnClose.Enabled = True
                    btnReadSetGuid.Enabled = True
                    Exit Sub
                End If
                txtOriginalSeqNo.Text = strSqlReturn.Split("#")(2)
                ' Reset stays disabled until timCheck_Tick sees a newer event timestamp than the
                ' one updateLastStamp stores next.
                btnResetGuid.Enabled = False

                'Update last time stamp on SQL DB
                updateLastStamp()

                'Enable timer
                timCheck.Enabled = True
                lblWait.Visible = True
            Else
                MessageBox.Show(strSqlReturn, "Error setting GUID", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                btnClose.Enabled = True
                btnReadSetGuid.Enabled = True
                Exit Sub
            End If
        Else
            MessageBox.Show(strReadReturn, "Error reading agent log file", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            btnClose.Enabled = True
            btnReadSetGuid.Enabled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This handler takes success as exactly one updated row ("1"), not just a non-zero count. It
    ''' never changes the enabled state of any button.
    ''' </summary>
    Private Sub btnSetGuid_Click(sender As Object, e As EventArgs)
        Dim strSqlReturn As String = ExecuteSql(txtGuidFirst.Text, txtGuidLast.Text)
        If strSqlReturn.Contains("#") Then
            If strSqlReturn.Split("#")(3) <> "1" Then
                MessageBox.Show(strSqlReturn.Split("#")(3), "Error setting GUID", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
            txtOriginalSeqNo.Text = strSqlReturn.Split("#")(2)

            'Update last time stamp on SQL DB
            updateLastStamp()

            'Enable timer
            timCheck.Enabled = True
            lblWait.Visible = True
        Else
            MessageBox.Show(strSqlReturn, "Error setting GUID", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    ''' <summary>
    ''' Returns "#" &amp; guid &amp; "#" &amp; OriginalSeqNo &amp; "#" &amp; rowCount on success,
    ''' and otherwise a plain message without "#". Callers tell the two apart by the "#" and read
    ''' fields 2 and 3 after splitting. For example, "#abc#42#1" becomes "", "abc", "42", "1".
    ''' </summary>
    Public Function ExecuteSql(ByVal strGuidRefFirst As String, ByVal strGuidRefLast As String)

        Dim strReturn As String = ""
        Dim tbConn As New SqlConnection
        Try
            tbConn.ConnectionString = m_ReportDBConnectionString
            Dim tbComm As New SqlCommand
            tbConn.Open()
            tbComm.Connection = tbConn

            ' The newest event is the row with the highest SeqNo. Its Guid is checked and its
            ' OriginalSeqNo selects the rows to update.
            tbComm.CommandText = "SELECT top 1 DateTimeStamp, Guid, SeqNo, OriginalSeqNo FROM tbEvents ORDER BY SeqNo DESC"
            tbComm.CommandTimeout = 90000

            'need to read all values before closing conn, or tbcomm.parameters("") will error
            Dim rrSQL As SqlDataReader = tbComm.ExecuteReader(CommandBehavior.SingleRow)
            Dim strLastGuid As String = ""
            Dim strOriginalSeqNo As String = ""
            ' An empty table leaves both strings empty, which leads to the mismatch message below.
            ' A NULL column cannot be converted to String, and the outer Catch turns the resulting
            ' exception into the returned message.
            While rrSQL.Read()
                strLastGuid = rrSQL.Item(1)
                strOriginalSeqNo = rrSQL.Item(3)
            End While
            rrSQL.Close()

            ' The swap happens only when the newest row still carries the second GUID from the
            ' log. A repeated click after a successful swap therefore gets the mismatch message.
            If strLastGuid = strGuidRefLast And strLastGuid <> "" Then

                Try
                    strReturn = "#" & strLastGuid & "#" & strOriginalSeqNo & "#"
                    ' Every row sharing the newest row's OriginalSeqNo gets strGuidRefFirst, so
                    ' the returned count can be above 1.
                    tbComm.CommandText = "UPDATE tbEvents SET Guid=@Guid WHERE OriginalSeqNo = @OriginalSeqNo"
                    tbComm.Parameters.AddWithValue("@Guid", strGuidRefFirst)
                    tbComm.Parameters.AddWithValue("@OriginalSeqNo", strOriginalSeqNo)

                    strReturn = strReturn & CStr(tbComm.ExecuteNonQuery)
                Catch ex As Exception
                    strReturn = ex.Message
                End Try
            Else
                strReturn = "GUID's doesn't match. No operation done"
            End If

            tbConn.Close()
            tbConn.Dispose()

        Catch ex As Exception
            strReturn = ex.Message
        Finally
            tbConn.Dispose()
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Reads the old timestamp before refreshing it. An empty old value is skipped, so a form that
    ''' started without a timestamp cannot enable reset on its first tick.
    ''' </summary>
    Private Sub timCheck_Tick(sender As Object, e As EventArgs) Handles timCheck.Tick
        Dim strOriginalLastStamp As String = txtLastTimeStamp.Text
        'Updating the time stamp text box
        updateLastStamp()
        If strOriginalLastStamp <> "" Then
            If strOriginalLastStamp <> txtLastTimeStamp.Text Then
                'Enable manual button
                btnResetGuid.Enabled = True
            End If
        End If
    End Sub

    Private Sub btnResetGuid_Click(sender As Object, e As EventArgs) Handles btnResetGuid.Click
        ' Both values come from an earlier successful read and swap. Without them, the click does
        ' nothing.
        If txtGuidLast.Text <> "" And txtOriginalSeqNo.Text <> "" Then
            'Disabling timer
            timCheck.Enabled = False
            lblWait.Visible = False

            Dim tbConn As New SqlConnection
            Try
                tbConn.ConnectionString = m_ReportDBConnectionString
                Dim tbComm As New SqlCommand
                tbConn.Open()
                tbComm.Connection = tbConn

                tbComm.CommandText = "SELECT top 1 DateTimeStamp, Guid, SeqNo, OriginalSeqNo FROM tbEvents ORDER BY DateTimeStamp DESC"
                tbComm.CommandTimeout = 90000

                ' This UPDATE replaces the SELECT text before anything runs, so the UPDATE is the
                ' only statement sent. It writes txtGuidLast, the GUID that ExecuteSql required on
                ' the newest row, back onto the same OriginalSeqNo rows.
                tbComm.CommandText = "UPDATE tbEvents SET Guid=@Guid WHERE OriginalSeqNo = @OriginalSeqNo"
                tbComm.Parameters.AddWithValue("@Guid", txtGuidLast.Text)
                tbComm.Parameters.AddWithValue("@OriginalSeqNo", txtOriginalSeqNo.Text)
                tbComm.ExecuteNonQuery()

                tbConn.Close()
                tbConn.Dispose()

            Catch ex As Exception
                ' On failure the method returns with the timer already stopped and the buttons
                ' unchanged, so the user can click reset again.
                MessageBox.Show(ex.Message)
                Exit Sub
            Finally
                tbConn.Dispose()
            End Try

            'Enable read guid button
            btnReadSetGuid.Enabled = True
            btnResetGuid.Enabled = False
            btnClose.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the newest DateTimeStamp into txtLastTimeStamp. timCheck_Tick compares this text
    ''' between ticks. An empty table leaves the text as it was, and a failure puts the exception
    ''' message there instead.
    ''' </summary>
    Private Sub updateLastStamp()
        Dim tbConn As New SqlConnection
        Try
            tbConn.ConnectionString = m_ReportDBConnectionString
            Dim tbComm As New SqlCommand
            tbConn.Open()
            tbComm.Connection = tbConn

            tbComm.CommandText = "SELECT top 1 DateTimeStamp FROM tbEvents ORDER BY DateTimeStamp DESC"
            tbComm.CommandTimeout = 90000

            'need to read all values before closing conn, or tbcomm.parameters("") will error
            Dim rrSQL As SqlDataReader = tbComm.ExecuteReader(CommandBehavior.SingleRow)
            While rrSQL.Read()
                txtLastTimeStamp.Text = rrSQL.Item(0)
            End While
            rrSQL.Close()

            tbConn.Close()
            tbConn.Dispose()

        Catch ex As Exception
            txtLastTimeStamp.Text = ex.Message
        Finally
            tbConn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns "#" on success after putting the two GUIDs into txtGuidFirst and txtGuidLast, and
    ''' otherwise returns a message for the user. Any exception, including one from a malformed log
    ''' line, comes back as its message text.
    ''' </summary>
    Private Function readFile() As String
        Try
            Dim strFileContent As String = ""
            'Copying file from running agent directory
            File.Copy(String.Format("{0}\StruxureWareReportingAgentLog.txt", m_strAgentDir), _
                      String.Format("{0}\StruxureWareReportingAgentLog.txt", Path.GetTempPath), True)
            'Reading the Temp file
            Dim objReader As New IO.StreamReader(String.Format("{0}\StruxureWareReportingAgentLog.txt", Path.GetTempPath), System.Text.Encoding.Default)
            ' The log is read from a copy in the temp folder. The copy overwrites any earlier one
            ' and is deleted as soon as its text has been read.
            strFileContent = objReader.ReadToEnd
            objReader.Close()
            objReader.Dispose()
            GC.Collect()

            If File.Exists(String.Format("{0}\StruxureWareReportingAgentLog.txt", Path.GetTempPath)) Then
                'Killing the temp file
                File.Delete(String.Format("{0}\StruxureWareReportingAgentLog.txt", Path.GetTempPath))
            End If

            ' A log without the reset marker ends the method without touching the GUID text boxes.
            If strFileContent.ToLower().Contains("resetting index to 1") Then
                'log file contents is found
                Dim alFind As New ArrayList
                Dim alFound As New ArrayList
                alFind.AddRange(strFileContent.Split(Environment.NewLine))

                Dim fixFound As Boolean = False
                ' Each "resetting index to 1" marker arms fixFound. The first line from the marker
                ' onward that contains "first event guid", or lacks "info ", is kept, and fixFound
                ' is cleared. The marker line itself can be that line.
                For Each strLine As String In alFind
                    If strLine.ToLower().Contains("resetting index to 1") Then
                        fixFound = True
                    End If
                    If strLine.ToLower().Contains("first event guid") Or _
                        Not strLine.ToLower().Contains("info ") Then
                        If fixFound = True Then
                            alFound.Add(strLine)
                            fixFound = False
                        End If
                    End If
                Next

                ' Only the last kept line is parsed, so the most recent reset in the log decides
                ' the GUIDs.
                If alFound.Count = 0 Then
                    readFile = "Can't located GUID's in the log file"
                    Exit Function
                End If

                'Read the last line in the log file
                Dim strLastEntry As String = alFound(alFound.Count - 1).ToString
                'Geting the first GUID
                Dim intTall1 As Integer = strLastEntry.IndexOf("{")
                Dim intTall2 As Integer = strLastEntry.IndexOf("}")
                ' The text inside the first {...} becomes txtGuidFirst. The search then continues
                ' after that "}", so in "x {A1} y {B2}" the first GUID is "A1" and the second is
                ' "B2".
                Dim strGuidLastAgent As String = strLastEntry.Substring(intTall1 + 1, intTall2 - intTall1 - 1)
                Dim strLastPart As String = strLastEntry.Substring(intTall2 + 1)
                'Geting the Last GUID
                intTall1 = strLastPart.IndexOf("{")
                intTall2 = strLastPart.IndexOf("}")
                Dim strGuidSql As String = strLastPart.Substring(intTall1 + 1, intTall2 - intTall1 - 1)

                'Setting the values on the screen
                txtGuidFirst.Text = strGuidLastAgent
                txtGuidLast.Text = strGuidSql

                ' Guards against a line whose braces are present but empty.
                If txtGuidFirst.Text = "" Or txtGuidLast.Text = "" Then
                    readFile = "Can't located GUID's in the log file"
                    Exit Function
                End If

                readFile = "#"
            Else
                readFile = "Latest log file doesn't contain any indication of an issue"
                Exit Function
            End If

        Catch ex As Exception
            readFile = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Shows readFile's raw result for testing. As a side effect it also overwrites txtGuidFirst
    ''' and txtGuidLast.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        MessageBox.Show(readFile())
    End Sub

End Class
