<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRNETExtractor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRNETExtractor))
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtRPTFileName = New System.Windows.Forms.TextBox
        Me.lblRPTFileName = New System.Windows.Forms.Label
        Me.ofdRPTFile = New System.Windows.Forms.OpenFileDialog
        Me.lvw = New System.Windows.Forms.ListView
        Me.TORRIDORName = New System.Windows.Forms.ColumnHeader
        Me.BlockName = New System.Windows.Forms.ColumnHeader
        Me.TORRIDORNo = New System.Windows.Forms.ColumnHeader
        Me.LCM = New System.Windows.Forms.ColumnHeader
        Me.Type = New System.Windows.Forms.ColumnHeader
        Me.AV = New System.Windows.Forms.ColumnHeader
        Me.DV = New System.Windows.Forms.ColumnHeader
        Me.NodeAddress = New System.Windows.Forms.ColumnHeader
        Me.OutputName = New System.Windows.Forms.ColumnHeader
        Me.PointName = New System.Windows.Forms.ColumnHeader
        Me.imlColumnHeaders = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(697, 22)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(66, 23)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "Browse"
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtRPTFileName
        '
        Me.txtRPTFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRPTFileName.Location = New System.Drawing.Point(77, 23)
        Me.txtRPTFileName.Name = "txtRPTFileName"
        Me.txtRPTFileName.Size = New System.Drawing.Size(594, 21)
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
        Me.lvw.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TORRIDORName, Me.BlockName, Me.TORRIDORNo, Me.LCM, Me.Type, Me.AV, Me.DV, Me.NodeAddress, Me.OutputName, Me.PointName})
        Me.lvw.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvw.FullRowSelect = True
        Me.lvw.GridLines = True
        Me.lvw.HideSelection = False
        Me.lvw.Location = New System.Drawing.Point(21, 61)
        Me.lvw.Name = "lvw"
        Me.lvw.ShowGroups = False
        Me.lvw.ShowItemToolTips = True
        Me.lvw.Size = New System.Drawing.Size(736, 459)
        Me.lvw.TabIndex = 15
        Me.lvw.UseCompatibleStateImageBehavior = False
        Me.lvw.View = System.Windows.Forms.View.Details
        '
        'TORRIDORName
        '
        Me.TORRIDORName.Text = ""
        Me.TORRIDORName.Width = 50
        '
        'BlockName
        '
        Me.BlockName.Tag = "1"
        Me.BlockName.Text = "Block Name"
        Me.BlockName.Width = 130
        '
        'TORRIDORNo
        '
        Me.TORRIDORNo.Text = "TORRIDOR #"
        Me.TORRIDORNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TORRIDORNo.Width = 50
        '
        'LCM
        '
        Me.LCM.Text = "LCM #"
        Me.LCM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LCM.Width = 50
        '
        'Type
        '
        Me.Type.Tag = "1"
        Me.Type.Text = "Type"
        Me.Type.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Type.Width = 50
        '
        'AV
        '
        Me.AV.Text = "AV #"
        Me.AV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.AV.Width = 50
        '
        'DV
        '
        Me.DV.Text = "DV #"
        Me.DV.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DV.Width = 50
        '
        'NodeAddress
        '
        Me.NodeAddress.Tag = "1"
        Me.NodeAddress.Text = "Node Address"
        Me.NodeAddress.Width = 120
        '
        'OutputName
        '
        Me.OutputName.Tag = "1"
        Me.OutputName.Text = "OutputName"
        Me.OutputName.Width = 120
        '
        'PointName
        '
        Me.PointName.Tag = "1"
        Me.PointName.Text = "PointName"
        Me.PointName.Width = 150
        '
        'imlColumnHeaders
        '
        Me.imlColumnHeaders.ImageStream = CType(resources.GetObject("imlColumnHeaders.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlColumnHeaders.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imlColumnHeaders.Images.SetKeyName(0, "UpArrow")
        Me.imlColumnHeaders.Images.SetKeyName(1, "DownArrow")
        '
        'frmRNETExtractor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 539)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtRPTFileName)
        Me.Controls.Add(Me.lblRPTFileName)
        Me.Controls.Add(Me.lvw)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRNETExtractor"
        Me.Text = "RNET Extractor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents txtRPTFileName As System.Windows.Forms.TextBox
    Private WithEvents lblRPTFileName As System.Windows.Forms.Label
    Private WithEvents ofdRPTFile As System.Windows.Forms.OpenFileDialog
    Private WithEvents lvw As System.Windows.Forms.ListView
    Private WithEvents TORRIDORName As System.Windows.Forms.ColumnHeader
    Private WithEvents BlockName As System.Windows.Forms.ColumnHeader
    Private WithEvents Type As System.Windows.Forms.ColumnHeader
    Private WithEvents TORRIDORNo As System.Windows.Forms.ColumnHeader
    Private WithEvents AV As System.Windows.Forms.ColumnHeader
    Private WithEvents DV As System.Windows.Forms.ColumnHeader
    Private WithEvents LCM As System.Windows.Forms.ColumnHeader
    Private WithEvents NodeAddress As System.Windows.Forms.ColumnHeader
    Private WithEvents OutputName As System.Windows.Forms.ColumnHeader
    Private WithEvents PointName As System.Windows.Forms.ColumnHeader
    Private WithEvents imlColumnHeaders As System.Windows.Forms.ImageList

End Class
