<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBase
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBase))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbxCrLf = New System.Windows.Forms.ComboBox()
        Me.picErr = New System.Windows.Forms.PictureBox()
        Me.picOK = New System.Windows.Forms.PictureBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnTestString = New System.Windows.Forms.Button()
        Me.cbxEvbetixDb = New System.Windows.Forms.ComboBox()
        Me.rbnEvbetix = New System.Windows.Forms.RadioButton()
        Me.rbnDir = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxInstalledPrinters = New System.Windows.Forms.ComboBox()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.btnBrowseFilePath = New System.Windows.Forms.Button()
        Me.dlgFolderBrowse = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.imgReg = New System.Windows.Forms.PictureBox()
        Me.imgWait = New System.Windows.Forms.PictureBox()
        Me.imgStop = New System.Windows.Forms.PictureBox()
        Me.btnServStop = New System.Windows.Forms.Button()
        Me.btnServStart = New System.Windows.Forms.Button()
        Me.imgStart = New System.Windows.Forms.PictureBox()
        Me.servCtrl = New System.ServiceProcess.ServiceController()
        Me.servTim = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picErr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.imgReg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgStop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(718, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 256)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(718, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cbxCrLf)
        Me.GroupBox1.Controls.Add(Me.picErr)
        Me.GroupBox1.Controls.Add(Me.picOK)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Controls.Add(Me.btnTestString)
        Me.GroupBox1.Controls.Add(Me.cbxEvbetixDb)
        Me.GroupBox1.Controls.Add(Me.rbnEvbetix)
        Me.GroupBox1.Controls.Add(Me.rbnDir)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cbxInstalledPrinters)
        Me.GroupBox1.Controls.Add(Me.txtFilePath)
        Me.GroupBox1.Controls.Add(Me.btnBrowseFilePath)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(694, 134)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Line feed"
        '
        'cbxCrLf
        '
        Me.cbxCrLf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCrLf.FormattingEnabled = True
        Me.cbxCrLf.Items.AddRange(New Object() {"Before line", "After line", "Before and after line", "No line feed"})
        Me.cbxCrLf.Location = New System.Drawing.Point(79, 101)
        Me.cbxCrLf.Name = "cbxCrLf"
        Me.cbxCrLf.Size = New System.Drawing.Size(131, 21)
        Me.cbxCrLf.TabIndex = 8
        '
        'picErr
        '
        Me.picErr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picErr.Image = CType(resources.GetObject("picErr.Image"), System.Drawing.Image)
        Me.picErr.Location = New System.Drawing.Point(663, 102)
        Me.picErr.Name = "picErr"
        Me.picErr.Size = New System.Drawing.Size(25, 25)
        Me.picErr.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picErr.TabIndex = 11
        Me.picErr.TabStop = False
        Me.picErr.Visible = False
        '
        'picOK
        '
        Me.picOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picOK.Image = CType(resources.GetObject("picOK.Image"), System.Drawing.Image)
        Me.picOK.Location = New System.Drawing.Point(663, 102)
        Me.picOK.Name = "picOK"
        Me.picOK.Size = New System.Drawing.Size(25, 25)
        Me.picOK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picOK.TabIndex = 10
        Me.picOK.TabStop = False
        Me.picOK.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(542, 102)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(116, 23)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnTestString
        '
        Me.btnTestString.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTestString.Enabled = False
        Me.btnTestString.Location = New System.Drawing.Point(542, 73)
        Me.btnTestString.Name = "btnTestString"
        Me.btnTestString.Size = New System.Drawing.Size(116, 23)
        Me.btnTestString.TabIndex = 7
        Me.btnTestString.Text = "Print a test message"
        Me.btnTestString.UseVisualStyleBackColor = True
        '
        'cbxEvbetixDb
        '
        Me.cbxEvbetixDb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxEvbetixDb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxEvbetixDb.Enabled = False
        Me.cbxEvbetixDb.FormattingEnabled = True
        Me.cbxEvbetixDb.Location = New System.Drawing.Point(79, 45)
        Me.cbxEvbetixDb.Name = "cbxEvbetixDb"
        Me.cbxEvbetixDb.Size = New System.Drawing.Size(579, 21)
        Me.cbxEvbetixDb.TabIndex = 4
        '
        'rbnEvbetix
        '
        Me.rbnEvbetix.AutoSize = True
        Me.rbnEvbetix.Location = New System.Drawing.Point(6, 46)
        Me.rbnEvbetix.Name = "rbnEvbetix"
        Me.rbnEvbetix.Size = New System.Drawing.Size(62, 17)
        Me.rbnEvbetix.TabIndex = 3
        Me.rbnEvbetix.Text = "EVBETIX db"
        Me.rbnEvbetix.UseVisualStyleBackColor = True
        '
        'rbnDir
        '
        Me.rbnDir.AutoSize = True
        Me.rbnDir.Checked = True
        Me.rbnDir.Location = New System.Drawing.Point(6, 20)
        Me.rbnDir.Name = "rbnDir"
        Me.rbnDir.Size = New System.Drawing.Size(67, 17)
        Me.rbnDir.TabIndex = 0
        Me.rbnDir.TabStop = True
        Me.rbnDir.Text = "Directory"
        Me.rbnDir.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Printer"
        '
        'cbxInstalledPrinters
        '
        Me.cbxInstalledPrinters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxInstalledPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxInstalledPrinters.FormattingEnabled = True
        Me.cbxInstalledPrinters.Location = New System.Drawing.Point(79, 74)
        Me.cbxInstalledPrinters.Name = "cbxInstalledPrinters"
        Me.cbxInstalledPrinters.Size = New System.Drawing.Size(457, 21)
        Me.cbxInstalledPrinters.TabIndex = 6
        '
        'txtFilePath
        '
        Me.txtFilePath.AllowDrop = True
        Me.txtFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilePath.Location = New System.Drawing.Point(79, 19)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.ReadOnly = True
        Me.txtFilePath.Size = New System.Drawing.Size(579, 20)
        Me.txtFilePath.TabIndex = 1
        Me.txtFilePath.TabStop = False
        '
        'btnBrowseFilePath
        '
        Me.btnBrowseFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseFilePath.Location = New System.Drawing.Point(664, 17)
        Me.btnBrowseFilePath.Name = "btnBrowseFilePath"
        Me.btnBrowseFilePath.Size = New System.Drawing.Size(24, 22)
        Me.btnBrowseFilePath.TabIndex = 2
        Me.btnBrowseFilePath.Text = "..."
        Me.btnBrowseFilePath.UseVisualStyleBackColor = True
        '
        'dlgFolderBrowse
        '
        Me.dlgFolderBrowse.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.dlgFolderBrowse.ShowNewFolderButton = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.imgReg)
        Me.GroupBox2.Controls.Add(Me.imgWait)
        Me.GroupBox2.Controls.Add(Me.imgStop)
        Me.GroupBox2.Controls.Add(Me.btnServStop)
        Me.GroupBox2.Controls.Add(Me.btnServStart)
        Me.GroupBox2.Controls.Add(Me.imgStart)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 167)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(178, 80)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Service Control"
        '
        'imgReg
        '
        Me.imgReg.Image = CType(resources.GetObject("imgReg.Image"), System.Drawing.Image)
        Me.imgReg.Location = New System.Drawing.Point(16, 22)
        Me.imgReg.Name = "imgReg"
        Me.imgReg.Size = New System.Drawing.Size(48, 48)
        Me.imgReg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgReg.TabIndex = 10
        Me.imgReg.TabStop = False
        Me.imgReg.Visible = False
        '
        'imgWait
        '
        Me.imgWait.Image = CType(resources.GetObject("imgWait.Image"), System.Drawing.Image)
        Me.imgWait.Location = New System.Drawing.Point(16, 19)
        Me.imgWait.Name = "imgWait"
        Me.imgWait.Size = New System.Drawing.Size(48, 48)
        Me.imgWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWait.TabIndex = 7
        Me.imgWait.TabStop = False
        Me.imgWait.Visible = False
        '
        'imgStop
        '
        Me.imgStop.Image = CType(resources.GetObject("imgStop.Image"), System.Drawing.Image)
        Me.imgStop.Location = New System.Drawing.Point(16, 19)
        Me.imgStop.Name = "imgStop"
        Me.imgStop.Size = New System.Drawing.Size(48, 48)
        Me.imgStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgStop.TabIndex = 8
        Me.imgStop.TabStop = False
        Me.imgStop.Visible = False
        '
        'btnServStop
        '
        Me.btnServStop.Enabled = False
        Me.btnServStop.Location = New System.Drawing.Point(79, 48)
        Me.btnServStop.Name = "btnServStop"
        Me.btnServStop.Size = New System.Drawing.Size(82, 23)
        Me.btnServStop.TabIndex = 1
        Me.btnServStop.Text = "Stop"
        Me.btnServStop.UseVisualStyleBackColor = True
        '
        'btnServStart
        '
        Me.btnServStart.Enabled = False
        Me.btnServStart.Location = New System.Drawing.Point(79, 19)
        Me.btnServStart.Name = "btnServStart"
        Me.btnServStart.Size = New System.Drawing.Size(82, 23)
        Me.btnServStart.TabIndex = 0
        Me.btnServStart.Text = "Start"
        Me.btnServStart.UseVisualStyleBackColor = True
        '
        'imgStart
        '
        Me.imgStart.Image = CType(resources.GetObject("imgStart.Image"), System.Drawing.Image)
        Me.imgStart.Location = New System.Drawing.Point(16, 19)
        Me.imgStart.Name = "imgStart"
        Me.imgStart.Size = New System.Drawing.Size(48, 48)
        Me.imgStart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgStart.TabIndex = 5
        Me.imgStart.TabStop = False
        Me.imgStart.Visible = False
        '
        'servCtrl
        '
        ' Mono has no service control: the name is not taken there, and every later call on servCtrl
        ' ends in the code's own error handling.
        Try : Me.servCtrl.ServiceName = "File2Printer" : Catch ex As NotImplementedException : End Try
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(253, 196)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(399, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "The folder defined above will be monitored, and the content of files of the type " & _
            "*.f2p"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(253, 211)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "will sent to the printer selected."
        '
        'frmBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(718, 278)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File2Printer - Configuration"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picErr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.imgReg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgStop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbxEvbetixDb As System.Windows.Forms.ComboBox
    Friend WithEvents rbnEvbetix As System.Windows.Forms.RadioButton
    Friend WithEvents rbnDir As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxInstalledPrinters As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFilePath As System.Windows.Forms.Button
    Friend WithEvents dlgFolderBrowse As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnTestString As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents picErr As System.Windows.Forms.PictureBox
    Friend WithEvents picOK As System.Windows.Forms.PictureBox
    Friend WithEvents imgReg As System.Windows.Forms.PictureBox
    Friend WithEvents imgWait As System.Windows.Forms.PictureBox
    Friend WithEvents imgStop As System.Windows.Forms.PictureBox
    Friend WithEvents btnServStop As System.Windows.Forms.Button
    Friend WithEvents btnServStart As System.Windows.Forms.Button
    Friend WithEvents imgStart As System.Windows.Forms.PictureBox
    Friend WithEvents servCtrl As System.ServiceProcess.ServiceController
    Friend WithEvents servTim As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxCrLf As System.Windows.Forms.ComboBox

End Class
