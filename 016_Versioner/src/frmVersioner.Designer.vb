<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVersioner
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVersioner))
        Me.lvw = New System.Windows.Forms.ListView()
        Me.ch_ComponentName = New System.Windows.Forms.ColumnHeader()
        Me.ch_Count = New System.Windows.Forms.ColumnHeader()
        Me.ch_Instance = New System.Windows.Forms.ColumnHeader()
        Me.ch_Version = New System.Windows.Forms.ColumnHeader()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'lvw
        '
        Me.lvw.AllowColumnReorder = True
        Me.lvw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvw.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ch_ComponentName, Me.ch_Count, Me.ch_Instance, Me.ch_Version})
        Me.lvw.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lvw.FullRowSelect = True
        Me.lvw.GridLines = True
        Me.lvw.Location = New System.Drawing.Point(25, 101)
        Me.lvw.Name = "lvw"
        Me.lvw.ShowGroups = False
        Me.lvw.ShowItemToolTips = True
        Me.lvw.Size = New System.Drawing.Size(494, 354)
        Me.lvw.TabIndex = 25
        Me.lvw.UseCompatibleStateImageBehavior = False
        Me.lvw.View = System.Windows.Forms.View.Details
        '
        'ch_ComponentName
        '
        Me.ch_ComponentName.Tag = "1"
        Me.ch_ComponentName.Text = "Component"
        Me.ch_ComponentName.Width = 160
        '
        'ch_Count
        '
        Me.ch_Count.Text = "Count"
        '
        'ch_Instance
        '
        Me.ch_Instance.Tag = "0"
        Me.ch_Instance.Text = "Name"
        Me.ch_Instance.Width = 160
        '
        'ch_Version
        '
        Me.ch_Version.Tag = "1"
        Me.ch_Version.Text = "Version"
        Me.ch_Version.Width = 160
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(318, 39)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(201, 30)
        Me.cmdBrowse.TabIndex = 24
        Me.cmdBrowse.Text = "Browse for TGML File"
        Me.cmdBrowse.UseCompatibleTextRendering = True
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'frmVersioner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 486)
        Me.Controls.Add(Me.lvw)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmVersioner"
        Me.Text = "Graphics Component Version Listings"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lvw As System.Windows.Forms.ListView
    Private WithEvents ch_ComponentName As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Instance As System.Windows.Forms.ColumnHeader
    Private WithEvents ch_Version As System.Windows.Forms.ColumnHeader
    Private WithEvents cmdBrowse As System.Windows.Forms.Button
    Private WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Private WithEvents ch_Count As System.Windows.Forms.ColumnHeader

End Class
