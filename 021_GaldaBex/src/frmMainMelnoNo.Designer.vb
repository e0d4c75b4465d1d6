<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainMelnoNo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainMelnoNo))
        Me.fbdTagnames = New System.Windows.Forms.FolderBrowserDialog()
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.sfdBACnetPoints = New System.Windows.Forms.SaveFileDialog()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.ch_Name = New System.Windows.Forms.ColumnHeader()
        Me.ch_Devices = New System.Windows.Forms.ColumnHeader()
        Me.lvw = New System.Windows.Forms.ListView()
        Me.ch_Path = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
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
        'ch_Name
        '
        Me.ch_Name.Tag = "1"
        Me.ch_Name.Text = "Name"
        Me.ch_Name.Width = 100
        '
        'ch_Devices
        '
        Me.ch_Devices.Tag = "0"
        Me.ch_Devices.Text = "Devices"
        '
        'lvw
        '
        Me.lvw.AllowColumnReorder = True
        Me.lvw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvw.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_Name, Me.ch_Devices, Me.ch_Path})
        Me.lvw.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvw.FullRowSelect = True
        Me.lvw.GridLines = True
        Me.lvw.Location = New System.Drawing.Point(49, 90)
        Me.lvw.Name = "lvw"
        Me.lvw.ShowGroups = False
        Me.lvw.ShowItemToolTips = True
        Me.lvw.Size = New System.Drawing.Size(183, 332)
        Me.lvw.TabIndex = 23
        Me.lvw.UseCompatibleStateImageBehavior = False
        Me.lvw.View = System.Windows.Forms.View.Details
        '
        'ch_Path
        '
        Me.ch_Path.Tag = "1"
        Me.ch_Path.Text = "Path"
        Me.ch_Path.Width = 0
        '
        'frmMainMelnoNo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(275, 463)
        Me.Controls.Add(Me.lvw)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMainMelnoNo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VELNOREL Device Counter"
        Me.ResumeLayout(False)

    End Sub
    Private fbdTagnames As System.Windows.Forms.FolderBrowserDialog
    Private sfd As System.Windows.Forms.SaveFileDialog
    Private sfdBACnetPoints As System.Windows.Forms.SaveFileDialog
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
    Private WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Private WithEvents TT As System.Windows.Forms.ToolTip
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents ch_Name As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Devices As System.Windows.Forms.ColumnHeader
    Private WithEvents lvw As System.Windows.Forms.ListView
    Private WithEvents ch_Path As System.Windows.Forms.ColumnHeader

End Class
