<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainLonWorksCleanup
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainLonWorksCleanup))
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.fbdTagnames = New System.Windows.Forms.FolderBrowserDialog
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.sfd = New System.Windows.Forms.SaveFileDialog
        Me.sfdBACnetPoints = New System.Windows.Forms.SaveFileDialog
        Me.ofd = New System.Windows.Forms.OpenFileDialog
        Me.cmdSaveDBDump = New System.Windows.Forms.Button
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(40, 31)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(201, 30)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "Browse for VELNOREL Report"
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        '
        'cmdSaveDBDump
        '
        Me.cmdSaveDBDump.Enabled = False
        Me.cmdSaveDBDump.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveDBDump.Location = New System.Drawing.Point(40, 88)
        Me.cmdSaveDBDump.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSaveDBDump.Name = "cmdSaveDBDump"
        Me.cmdSaveDBDump.Size = New System.Drawing.Size(201, 30)
        Me.cmdSaveDBDump.TabIndex = 22
        Me.cmdSaveDBDump.Text = "Save Scrubbed File"
        Me.cmdSaveDBDump.UseCompatibleTextRendering = True
        Me.cmdSaveDBDump.UseVisualStyleBackColor = True
        '
        'frmMainLonWorksCleanup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 156)
        Me.Controls.Add(Me.cmdSaveDBDump)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMainLonWorksCleanup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VELNOREL Report Scrubber"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private fbdTagnames As System.Windows.Forms.FolderBrowserDialog
    Private sfd As System.Windows.Forms.SaveFileDialog
    Private sfdBACnetPoints As System.Windows.Forms.SaveFileDialog
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
    Private WithEvents cmdSaveDBDump As System.Windows.Forms.Button
    Private WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Private WithEvents TT As System.Windows.Forms.ToolTip

End Class
