<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSqlEvtUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSqlEvtUpdate))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnResetGuid = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtLastTimeStamp = New System.Windows.Forms.TextBox()
        Me.txtOriginalSeqNo = New System.Windows.Forms.TextBox()
        Me.txtGuidLast = New System.Windows.Forms.TextBox()
        Me.txtGuidFirst = New System.Windows.Forms.TextBox()
        Me.btnReadSetGuid = New System.Windows.Forms.Button()
        Me.timCheck = New System.Windows.Forms.Timer(Me.components)
        Me.lblWait = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(429, 143)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.btnTest)
        Me.GroupBox1.Controls.Add(Me.btnResetGuid)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtLastTimeStamp)
        Me.GroupBox1.Controls.Add(Me.txtOriginalSeqNo)
        Me.GroupBox1.Controls.Add(Me.txtGuidLast)
        Me.GroupBox1.Controls.Add(Me.txtGuidFirst)
        Me.GroupBox1.Controls.Add(Me.btnReadSetGuid)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(492, 125)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Click ""Set GUID"" and when time stamp is updated click ""Reset GUID"""
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(6, 48)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(103, 41)
        Me.btnTest.TabIndex = 4
        Me.btnTest.Text = "TEST"
        Me.btnTest.UseVisualStyleBackColor = True
        Me.btnTest.Visible = False
        '
        'btnResetGuid
        '
        Me.btnResetGuid.Enabled = False
        Me.btnResetGuid.Location = New System.Drawing.Point(6, 97)
        Me.btnResetGuid.Name = "btnResetGuid"
        Me.btnResetGuid.Size = New System.Drawing.Size(103, 23)
        Me.btnResetGuid.TabIndex = 3
        Me.btnResetGuid.Text = "Reset GUID"
        Me.btnResetGuid.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(122, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(127, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Last time stamp from SQL"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(122, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "OriginalSequenceNo"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(122, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Last GUID from error log"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "First GUID from error log"
        '
        'txtLastTimeStamp
        '
        Me.txtLastTimeStamp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLastTimeStamp.Enabled = False
        Me.txtLastTimeStamp.Location = New System.Drawing.Point(255, 99)
        Me.txtLastTimeStamp.Name = "txtLastTimeStamp"
        Me.txtLastTimeStamp.Size = New System.Drawing.Size(231, 20)
        Me.txtLastTimeStamp.TabIndex = 1
        Me.txtLastTimeStamp.TabStop = False
        '
        'txtOriginalSeqNo
        '
        Me.txtOriginalSeqNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOriginalSeqNo.Enabled = False
        Me.txtOriginalSeqNo.Location = New System.Drawing.Point(255, 73)
        Me.txtOriginalSeqNo.Name = "txtOriginalSeqNo"
        Me.txtOriginalSeqNo.Size = New System.Drawing.Size(231, 20)
        Me.txtOriginalSeqNo.TabIndex = 1
        Me.txtOriginalSeqNo.TabStop = False
        '
        'txtGuidLast
        '
        Me.txtGuidLast.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGuidLast.Enabled = False
        Me.txtGuidLast.Location = New System.Drawing.Point(255, 47)
        Me.txtGuidLast.Name = "txtGuidLast"
        Me.txtGuidLast.Size = New System.Drawing.Size(231, 20)
        Me.txtGuidLast.TabIndex = 1
        Me.txtGuidLast.TabStop = False
        '
        'txtGuidFirst
        '
        Me.txtGuidFirst.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGuidFirst.Enabled = False
        Me.txtGuidFirst.Location = New System.Drawing.Point(255, 21)
        Me.txtGuidFirst.Name = "txtGuidFirst"
        Me.txtGuidFirst.Size = New System.Drawing.Size(231, 20)
        Me.txtGuidFirst.TabIndex = 1
        Me.txtGuidFirst.TabStop = False
        '
        'btnReadSetGuid
        '
        Me.btnReadSetGuid.Location = New System.Drawing.Point(6, 19)
        Me.btnReadSetGuid.Name = "btnReadSetGuid"
        Me.btnReadSetGuid.Size = New System.Drawing.Size(103, 23)
        Me.btnReadSetGuid.TabIndex = 0
        Me.btnReadSetGuid.Text = "Set GUID"
        Me.btnReadSetGuid.UseVisualStyleBackColor = True
        '
        'timCheck
        '
        Me.timCheck.Interval = 20000
        '
        'lblWait
        '
        Me.lblWait.AutoSize = True
        Me.lblWait.BackColor = System.Drawing.Color.Transparent
        Me.lblWait.Location = New System.Drawing.Point(15, 148)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(362, 13)
        Me.lblWait.TabIndex = 2
        Me.lblWait.Text = "Please wait until the last time stamp has changed - this can take a long time"
        '
        'frmSqlEvtUpdate
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 178)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSqlEvtUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVBETIX Reports Agent Config - Fix - Events not updating"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtGuidFirst As System.Windows.Forms.TextBox
    Friend WithEvents btnReadSetGuid As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtGuidLast As System.Windows.Forms.TextBox
    Friend WithEvents timCheck As System.Windows.Forms.Timer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOriginalSeqNo As System.Windows.Forms.TextBox
    Friend WithEvents txtLastTimeStamp As System.Windows.Forms.TextBox
    Friend WithEvents btnResetGuid As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents btnTest As System.Windows.Forms.Button
End Class
