<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class baseForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(baseForm))
        Me.btnWS = New System.Windows.Forms.Button
        Me.btnS_WS = New System.Windows.Forms.Button
        Me.btnS_WS_Web = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblResult = New System.Windows.Forms.ToolStripStatusLabel
        Me.gbxSelect = New System.Windows.Forms.GroupBox
        Me.picS_WS_Web_ERR = New System.Windows.Forms.PictureBox
        Me.picS_WS_ERR = New System.Windows.Forms.PictureBox
        Me.picS_WS_Web_OK = New System.Windows.Forms.PictureBox
        Me.picS_WS_OK = New System.Windows.Forms.PictureBox
        Me.picWS_OK = New System.Windows.Forms.PictureBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.menuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1.SuspendLayout()
        Me.gbxSelect.SuspendLayout()
        CType(Me.picS_WS_Web_ERR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picS_WS_ERR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picS_WS_Web_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picS_WS_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWS_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnWS
        '
        Me.btnWS.Location = New System.Drawing.Point(30, 19)
        Me.btnWS.Name = "btnWS"
        Me.btnWS.Size = New System.Drawing.Size(182, 23)
        Me.btnWS.TabIndex = 0
        Me.btnWS.Text = "Workstation"
        Me.btnWS.UseVisualStyleBackColor = True
        '
        'btnS_WS
        '
        Me.btnS_WS.Location = New System.Drawing.Point(30, 48)
        Me.btnS_WS.Name = "btnS_WS"
        Me.btnS_WS.Size = New System.Drawing.Size(182, 23)
        Me.btnS_WS.TabIndex = 1
        Me.btnS_WS.Text = "Server - Workstation"
        Me.btnS_WS.UseVisualStyleBackColor = True
        '
        'btnS_WS_Web
        '
        Me.btnS_WS_Web.Location = New System.Drawing.Point(30, 77)
        Me.btnS_WS_Web.Name = "btnS_WS_Web"
        Me.btnS_WS_Web.Size = New System.Drawing.Size(182, 23)
        Me.btnS_WS_Web.TabIndex = 2
        Me.btnS_WS_Web.Text = "Server - Workstation - Webstation"
        Me.btnS_WS_Web.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblResult})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 143)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(264, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "lblResult"
        '
        'lblResult
        '
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(0, 17)
        '
        'gbxSelect
        '
        Me.gbxSelect.Controls.Add(Me.picS_WS_Web_ERR)
        Me.gbxSelect.Controls.Add(Me.picS_WS_ERR)
        Me.gbxSelect.Controls.Add(Me.picS_WS_Web_OK)
        Me.gbxSelect.Controls.Add(Me.picS_WS_OK)
        Me.gbxSelect.Controls.Add(Me.picWS_OK)
        Me.gbxSelect.Controls.Add(Me.btnWS)
        Me.gbxSelect.Controls.Add(Me.btnS_WS_Web)
        Me.gbxSelect.Controls.Add(Me.btnS_WS)
        Me.gbxSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbxSelect.Location = New System.Drawing.Point(12, 27)
        Me.gbxSelect.Name = "gbxSelect"
        Me.gbxSelect.Size = New System.Drawing.Size(241, 110)
        Me.gbxSelect.TabIndex = 4
        Me.gbxSelect.TabStop = False
        Me.gbxSelect.Text = "Select one of the following"
        '
        'picS_WS_Web_ERR
        '
        Me.picS_WS_Web_ERR.BackColor = System.Drawing.Color.Transparent
        Me.picS_WS_Web_ERR.Image = My.Resources.Resources.psd_check_and_cross_icons_copy1
        Me.picS_WS_Web_ERR.InitialImage = Nothing
        Me.picS_WS_Web_ERR.Location = New System.Drawing.Point(216, 77)
        Me.picS_WS_Web_ERR.Name = "picS_WS_Web_ERR"
        Me.picS_WS_Web_ERR.Size = New System.Drawing.Size(22, 22)
        Me.picS_WS_Web_ERR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picS_WS_Web_ERR.TabIndex = 8
        Me.picS_WS_Web_ERR.TabStop = False
        Me.picS_WS_Web_ERR.Visible = False
        '
        'picS_WS_ERR
        '
        Me.picS_WS_ERR.BackColor = System.Drawing.Color.Transparent
        Me.picS_WS_ERR.Image = My.Resources.Resources.psd_check_and_cross_icons_copy1
        Me.picS_WS_ERR.InitialImage = Nothing
        Me.picS_WS_ERR.Location = New System.Drawing.Point(216, 48)
        Me.picS_WS_ERR.Name = "picS_WS_ERR"
        Me.picS_WS_ERR.Size = New System.Drawing.Size(22, 22)
        Me.picS_WS_ERR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picS_WS_ERR.TabIndex = 7
        Me.picS_WS_ERR.TabStop = False
        Me.picS_WS_ERR.Visible = False
        '
        'picS_WS_Web_OK
        '
        Me.picS_WS_Web_OK.BackColor = System.Drawing.Color.Transparent
        Me.picS_WS_Web_OK.Image = My.Resources.Resources.psd_check_and_cross_icons_copy
        Me.picS_WS_Web_OK.InitialImage = Nothing
        Me.picS_WS_Web_OK.Location = New System.Drawing.Point(216, 77)
        Me.picS_WS_Web_OK.Name = "picS_WS_Web_OK"
        Me.picS_WS_Web_OK.Size = New System.Drawing.Size(22, 22)
        Me.picS_WS_Web_OK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picS_WS_Web_OK.TabIndex = 6
        Me.picS_WS_Web_OK.TabStop = False
        Me.picS_WS_Web_OK.Visible = False
        '
        'picS_WS_OK
        '
        Me.picS_WS_OK.BackColor = System.Drawing.Color.Transparent
        Me.picS_WS_OK.Image = My.Resources.Resources.psd_check_and_cross_icons_copy
        Me.picS_WS_OK.InitialImage = Nothing
        Me.picS_WS_OK.Location = New System.Drawing.Point(216, 48)
        Me.picS_WS_OK.Name = "picS_WS_OK"
        Me.picS_WS_OK.Size = New System.Drawing.Size(22, 22)
        Me.picS_WS_OK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picS_WS_OK.TabIndex = 6
        Me.picS_WS_OK.TabStop = False
        Me.picS_WS_OK.Visible = False
        '
        'picWS_OK
        '
        Me.picWS_OK.BackColor = System.Drawing.Color.Transparent
        Me.picWS_OK.Image = My.Resources.Resources.psd_check_and_cross_icons_copy
        Me.picWS_OK.InitialImage = Nothing
        Me.picWS_OK.Location = New System.Drawing.Point(216, 19)
        Me.picWS_OK.Name = "picWS_OK"
        Me.picWS_OK.Size = New System.Drawing.Size(22, 22)
        Me.picWS_OK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picWS_OK.TabIndex = 6
        Me.picWS_OK.TabStop = False
        Me.picWS_OK.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuAbout, Me.menuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(264, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menuAbout
        '
        Me.menuAbout.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.menuAbout.Name = "menuAbout"
        Me.menuAbout.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.menuAbout.Size = New System.Drawing.Size(48, 20)
        Me.menuAbout.Text = "About"
        Me.menuAbout.ToolTipText = "About"
        '
        'menuHelp
        '
        Me.menuHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.menuHelp.Size = New System.Drawing.Size(40, 20)
        Me.menuHelp.Text = "Help"
        Me.menuHelp.ToolTipText = "Help"
        '
        'baseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(264, 165)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.gbxSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "baseForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DCOM Config"
        Me.TopMost = True
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.gbxSelect.ResumeLayout(False)
        CType(Me.picS_WS_Web_ERR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picS_WS_ERR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picS_WS_Web_OK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picS_WS_OK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWS_OK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnWS As System.Windows.Forms.Button
    Friend WithEvents btnS_WS As System.Windows.Forms.Button
    Friend WithEvents btnS_WS_Web As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents gbxSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblResult As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents menuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picWS_OK As System.Windows.Forms.PictureBox
    Friend WithEvents picS_WS_Web_OK As System.Windows.Forms.PictureBox
    Friend WithEvents picS_WS_OK As System.Windows.Forms.PictureBox
    Friend WithEvents picS_WS_Web_ERR As System.Windows.Forms.PictureBox
    Friend WithEvents picS_WS_ERR As System.Windows.Forms.PictureBox

End Class
