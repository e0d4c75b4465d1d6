<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainWhoop_De_Boo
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainWhoop_De_Boo))
        Me.grpFolderLocation = New System.Windows.Forms.GroupBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.txtFolderName = New System.Windows.Forms.TextBox()
        Me.lblFolderName = New System.Windows.Forms.Label()
        Me.cmdReadBackups = New System.Windows.Forms.Button()
        Me.cmdSaveParameters = New System.Windows.Forms.Button()
        Me.EP = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.fbd = New System.Windows.Forms.FolderBrowserDialog()
        Me.tvw = New System.Windows.Forms.TreeView()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.sfdCSV = New System.Windows.Forms.SaveFileDialog()
        Me.grpFolderLocation.SuspendLayout()
        CType(Me.EP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpFolderLocation
        '
        Me.grpFolderLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFolderLocation.Controls.Add(Me.cmdBrowse)
        Me.grpFolderLocation.Controls.Add(Me.txtFolderName)
        Me.grpFolderLocation.Controls.Add(Me.lblFolderName)
        Me.grpFolderLocation.Location = New System.Drawing.Point(23, 27)
        Me.grpFolderLocation.Name = "grpFolderLocation"
        Me.grpFolderLocation.Size = New System.Drawing.Size(706, 68)
        Me.grpFolderLocation.TabIndex = 39
        Me.grpFolderLocation.TabStop = False
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBrowse.Location = New System.Drawing.Point(628, 30)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(57, 23)
        Me.cmdBrowse.TabIndex = 37
        Me.cmdBrowse.Text = "Browse"
        '
        'txtFolderName
        '
        Me.txtFolderName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolderName.Location = New System.Drawing.Point(95, 30)
        Me.txtFolderName.Name = "txtFolderName"
        Me.txtFolderName.Size = New System.Drawing.Size(516, 20)
        Me.txtFolderName.TabIndex = 32
        '
        'lblFolderName
        '
        Me.lblFolderName.AutoSize = True
        Me.lblFolderName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFolderName.Location = New System.Drawing.Point(14, 33)
        Me.lblFolderName.Name = "lblFolderName"
        Me.lblFolderName.Size = New System.Drawing.Size(79, 13)
        Me.lblFolderName.TabIndex = 31
        Me.lblFolderName.Text = "Backup Folder:"
        Me.lblFolderName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdReadBackups
        '
        Me.cmdReadBackups.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdReadBackups.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdReadBackups.Enabled = False
        Me.cmdReadBackups.Location = New System.Drawing.Point(23, 522)
        Me.cmdReadBackups.Name = "cmdReadBackups"
        Me.cmdReadBackups.Size = New System.Drawing.Size(131, 27)
        Me.cmdReadBackups.TabIndex = 45
        Me.cmdReadBackups.Text = "Read Backup Files"
        '
        'cmdSaveParameters
        '
        Me.cmdSaveParameters.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSaveParameters.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSaveParameters.Enabled = False
        Me.cmdSaveParameters.Location = New System.Drawing.Point(351, 522)
        Me.cmdSaveParameters.Name = "cmdSaveParameters"
        Me.cmdSaveParameters.Size = New System.Drawing.Size(131, 27)
        Me.cmdSaveParameters.TabIndex = 46
        Me.cmdSaveParameters.Text = "Save Parameters"
        '
        'EP
        '
        Me.EP.ContainerControl = Me
        '
        'tvw
        '
        Me.tvw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvw.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvw.Location = New System.Drawing.Point(23, 117)
        Me.tvw.Name = "tvw"
        Me.tvw.ShowNodeToolTips = True
        Me.tvw.Size = New System.Drawing.Size(706, 389)
        Me.tvw.TabIndex = 47
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Location = New System.Drawing.Point(680, 522)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(48, 27)
        Me.cmdExit.TabIndex = 48
        Me.cmdExit.Text = "Exit"
        '
        'sfdCSV
        '
        Me.sfdCSV.Filter = "CSV files|*.csv|All files|*.*"
        '
        'frmMainWhoop_De_Boo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(751, 566)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.tvw)
        Me.Controls.Add(Me.cmdSaveParameters)
        Me.Controls.Add(Me.cmdReadBackups)
        Me.Controls.Add(Me.grpFolderLocation)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMainWhoop_De_Boo"
        Me.Text = "WorkPlace Tech Backup Listings"
        Me.grpFolderLocation.ResumeLayout(False)
        Me.grpFolderLocation.PerformLayout()
        CType(Me.EP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents grpFolderLocation As System.Windows.Forms.GroupBox
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents txtFolderName As System.Windows.Forms.TextBox
    Private WithEvents lblFolderName As System.Windows.Forms.Label
    Private WithEvents cmdReadBackups As System.Windows.Forms.Button
    Private WithEvents cmdSaveParameters As System.Windows.Forms.Button
    Private WithEvents EP As System.Windows.Forms.ErrorProvider
    Private WithEvents TT As System.Windows.Forms.ToolTip
    Private WithEvents fbd As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents tvw As System.Windows.Forms.TreeView
    Private WithEvents cmdExit As System.Windows.Forms.Button

    Private WithEvents sfdCSV As System.Windows.Forms.SaveFileDialog


End Class
