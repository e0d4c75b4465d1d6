<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRPTBlocks
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRPTBlocks))
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.txtRPTFileName = New System.Windows.Forms.TextBox()
        Me.lblRPTFileName = New System.Windows.Forms.Label()
        Me.ofdRPTFile = New System.Windows.Forms.OpenFileDialog()
        Me.lvw = New System.Windows.Forms.ListView()
        Me.TORRIDORName = New System.Windows.Forms.ColumnHeader()
        Me.BlockType = New System.Windows.Forms.ColumnHeader()
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(768, 22)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(66, 23)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtRPTFileName
        '
        Me.txtRPTFileName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.txtRPTFileName.Location = New System.Drawing.Point(77, 23)
        Me.txtRPTFileName.Name = "txtRPTFileName"
        Me.txtRPTFileName.Size = New System.Drawing.Size(665, 21)
        Me.txtRPTFileName.TabIndex = 7
        Me.txtRPTFileName.Text = "   Click Browse to locate the RPT file to list"
        '
        'lblRPTFileName
        '
        Me.lblRPTFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRPTFileName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblRPTFileName.Location = New System.Drawing.Point(18, 13)
        Me.lblRPTFileName.Name = "lblRPTFileName"
        Me.lblRPTFileName.Size = New System.Drawing.Size(51, 39)
        Me.lblRPTFileName.TabIndex = 6
        Me.lblRPTFileName.Text = "RPT File:"
        Me.lblRPTFileName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ofdRPTFile
        '
        Me.ofdRPTFile.Filter = "RPT files|*.rpt|All files|*.*"
        '
        'lvw
        '
        Me.lvw.AllowColumnReorder = True
        Me.lvw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvw.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.BlockType, Me.TORRIDORName})
        Me.lvw.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvw.FullRowSelect = True
        Me.lvw.GridLines = True
        Me.lvw.HideSelection = False
        Me.lvw.Location = New System.Drawing.Point(21, 61)
        Me.lvw.Name = "lvw"
        Me.lvw.ShowGroups = False
        Me.lvw.ShowItemToolTips = True
        Me.lvw.Size = New System.Drawing.Size(818, 420)
        Me.lvw.SmallImageList = Me.imlColumnHeaders
        Me.lvw.TabIndex = 15
        Me.lvw.UseCompatibleStateImageBehavior = False
        Me.lvw.View = System.Windows.Forms.View.Details
        '
        'TORRIDORName
        '
        Me.TORRIDORName.Tag = "1"
        Me.TORRIDORName.Text = "TORRIDOR"
        Me.TORRIDORName.Width = 120
        '
        'BlockType
        '
        Me.BlockType.Tag = "1"
        Me.BlockType.Text = "Block Type"
        Me.BlockType.Width = 120
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        '
        'cmdCopy
        '
        Me.cmdCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopy.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.Location = New System.Drawing.Point(773, 501)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(66, 23)
        Me.cmdCopy.TabIndex = 16
        Me.cmdCopy.Text = "Copy"
        Me.cmdCopy.UseCompatibleTextRendering = True
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(685, 501)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(66, 23)
        Me.cmdExit.TabIndex = 17
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseCompatibleTextRendering = True
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'frmRPTBlocks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(865, 540)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtRPTFileName)
        Me.Controls.Add(Me.lblRPTFileName)
        Me.Controls.Add(Me.lvw)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRPTBlocks"
        Me.Text = "RPTBlocks"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents txtRPTFileName As System.Windows.Forms.TextBox
    Private WithEvents lblRPTFileName As System.Windows.Forms.Label
    Private WithEvents ofdRPTFile As System.Windows.Forms.OpenFileDialog
    Private WithEvents lvw As System.Windows.Forms.ListView
    Private WithEvents TORRIDORName As System.Windows.Forms.ColumnHeader
    Private WithEvents BlockType As System.Windows.Forms.ColumnHeader
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList
    Private WithEvents cmdCopy As System.Windows.Forms.Button
    Private WithEvents cmdExit As System.Windows.Forms.Button
End Class
