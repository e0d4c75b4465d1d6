<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain_AlarmCompare
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain_AlarmCompare))
        Me.txtReport = New System.Windows.Forms.TextBox
        Me.txtCSVFileName = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.lblCSVFile = New System.Windows.Forms.Label
        Me.dlgFindCSVFile = New System.Windows.Forms.OpenFileDialog
        Me.cmdAlarmed = New System.Windows.Forms.Button
        Me.cmdLogged = New System.Windows.Forms.Button
        Me.dlgSaveCSVFile = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'txtReport
        '
        Me.txtReport.AcceptsReturn = True
        Me.txtReport.AcceptsTab = True
        Me.txtReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtReport.BackColor = System.Drawing.SystemColors.Window
        Me.txtReport.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReport.Location = New System.Drawing.Point(31, 173)
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtReport.Size = New System.Drawing.Size(658, 269)
        Me.txtReport.TabIndex = 12
        Me.txtReport.WordWrap = False
        '
        'txtCSVFileName
        '
        Me.txtCSVFileName.AcceptsReturn = True
        Me.txtCSVFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCSVFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtCSVFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCSVFileName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCSVFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCSVFileName.Location = New System.Drawing.Point(141, 46)
        Me.txtCSVFileName.MaxLength = 0
        Me.txtCSVFileName.Name = "txtCSVFileName"
        Me.txtCSVFileName.Size = New System.Drawing.Size(468, 21)
        Me.txtCSVFileName.TabIndex = 9
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(624, 46)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(66, 21)
        Me.cmdBrowse.TabIndex = 7
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'lblCSVFile
        '
        Me.lblCSVFile.AutoSize = True
        Me.lblCSVFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblCSVFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCSVFile.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCSVFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCSVFile.Location = New System.Drawing.Point(12, 48)
        Me.lblCSVFile.Name = "lblCSVFile"
        Me.lblCSVFile.Size = New System.Drawing.Size(126, 16)
        Me.lblCSVFile.TabIndex = 8
        Me.lblCSVFile.Text = "DBDump CSV File:"
        Me.lblCSVFile.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dlgFindCSVFile
        '
        Me.dlgFindCSVFile.Filter = "DBDUMP CSV files|*.csv|All Files|*.*"
        Me.dlgFindCSVFile.InitialDirectory = "C:\Program Files\Control Suite\Applications"
        '
        'cmdAlarmed
        '
        Me.cmdAlarmed.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAlarmed.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAlarmed.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdAlarmed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAlarmed.Location = New System.Drawing.Point(141, 91)
        Me.cmdAlarmed.Name = "cmdAlarmed"
        Me.cmdAlarmed.Size = New System.Drawing.Size(217, 21)
        Me.cmdAlarmed.TabIndex = 14
        Me.cmdAlarmed.Text = "Extract All Alarmed Tags"
        Me.cmdAlarmed.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAlarmed.UseVisualStyleBackColor = False
        '
        'cmdLogged
        '
        Me.cmdLogged.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLogged.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLogged.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLogged.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdLogged.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLogged.Location = New System.Drawing.Point(392, 91)
        Me.cmdLogged.Name = "cmdLogged"
        Me.cmdLogged.Size = New System.Drawing.Size(217, 21)
        Me.cmdLogged.TabIndex = 15
        Me.cmdLogged.Text = "Extract All Logged Tags"
        Me.cmdLogged.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdLogged.UseVisualStyleBackColor = False
        '
        'dlgSaveCSVFile
        '
        Me.dlgSaveCSVFile.Filter = "DBDUMP CSV files|*.csv|All Files|*.*"
        Me.dlgSaveCSVFile.Title = "Save differences-only CSV file"
        '
        'frmMain_AlarmCompare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(718, 501)
        Me.Controls.Add(Me.cmdLogged)
        Me.Controls.Add(Me.cmdAlarmed)
        Me.Controls.Add(Me.txtReport)
        Me.Controls.Add(Me.txtCSVFileName)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.lblCSVFile)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain_AlarmCompare"
        Me.Text = "Alarm Grabber"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txtReport As System.Windows.Forms.TextBox
    Public WithEvents txtCSVFileName As System.Windows.Forms.TextBox
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents lblCSVFile As System.Windows.Forms.Label
    Private WithEvents dlgFindCSVFile As System.Windows.Forms.OpenFileDialog
    Private WithEvents cmdAlarmed As System.Windows.Forms.Button
    Private WithEvents cmdLogged As System.Windows.Forms.Button
    Private WithEvents dlgSaveCSVFile As System.Windows.Forms.SaveFileDialog

End Class
