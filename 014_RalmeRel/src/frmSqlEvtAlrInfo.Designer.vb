<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSqlEvtAlrInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSqlEvtAlrInfo))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtAlrFirst = New System.Windows.Forms.TextBox()
        Me.txtAlrCount = New System.Windows.Forms.TextBox()
        Me.txtEvtFirst = New System.Windows.Forms.TextBox()
        Me.txtEvtCount = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.timUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.lblUpdate = New System.Windows.Forms.Label()
        Me.bgWork = New System.ComponentModel.BackgroundWorker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtEvtLast = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAlrLast = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.txtAlrLast)
        Me.GroupBox1.Controls.Add(Me.txtAlrFirst)
        Me.GroupBox1.Controls.Add(Me.txtAlrCount)
        Me.GroupBox1.Controls.Add(Me.txtEvtLast)
        Me.GroupBox1.Controls.Add(Me.txtEvtFirst)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtEvtCount)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 177)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Information - will update every 10 seconds"
        '
        'txtAlrFirst
        '
        Me.txtAlrFirst.Location = New System.Drawing.Point(77, 123)
        Me.txtAlrFirst.Name = "txtAlrFirst"
        Me.txtAlrFirst.ReadOnly = True
        Me.txtAlrFirst.Size = New System.Drawing.Size(177, 20)
        Me.txtAlrFirst.TabIndex = 1
        Me.txtAlrFirst.TabStop = False
        '
        'txtAlrCount
        '
        Me.txtAlrCount.Location = New System.Drawing.Point(77, 97)
        Me.txtAlrCount.Name = "txtAlrCount"
        Me.txtAlrCount.ReadOnly = True
        Me.txtAlrCount.Size = New System.Drawing.Size(177, 20)
        Me.txtAlrCount.TabIndex = 1
        Me.txtAlrCount.TabStop = False
        '
        'txtEvtFirst
        '
        Me.txtEvtFirst.Location = New System.Drawing.Point(77, 45)
        Me.txtEvtFirst.Name = "txtEvtFirst"
        Me.txtEvtFirst.ReadOnly = True
        Me.txtEvtFirst.Size = New System.Drawing.Size(177, 20)
        Me.txtEvtFirst.TabIndex = 1
        Me.txtEvtFirst.TabStop = False
        '
        'txtEvtCount
        '
        Me.txtEvtCount.Location = New System.Drawing.Point(77, 19)
        Me.txtEvtCount.Name = "txtEvtCount"
        Me.txtEvtCount.ReadOnly = True
        Me.txtEvtCount.Size = New System.Drawing.Size(177, 20)
        Me.txtEvtCount.TabIndex = 1
        Me.txtEvtCount.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "First alarm"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Alarm count"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "First event"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Event count"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(197, 195)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'timUpdate
        '
        Me.timUpdate.Interval = 10000
        '
        'lblUpdate
        '
        Me.lblUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblUpdate.AutoSize = True
        Me.lblUpdate.BackColor = System.Drawing.Color.Transparent
        Me.lblUpdate.Location = New System.Drawing.Point(9, 200)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(66, 13)
        Me.lblUpdate.TabIndex = 2
        Me.lblUpdate.Text = "Last update:"
        '
        'bgWork
        '
        Me.bgWork.WorkerReportsProgress = True
        Me.bgWork.WorkerSupportsCancellation = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Last event"
        '
        'txtEvtLast
        '
        Me.txtEvtLast.Location = New System.Drawing.Point(77, 71)
        Me.txtEvtLast.Name = "txtEvtLast"
        Me.txtEvtLast.ReadOnly = True
        Me.txtEvtLast.Size = New System.Drawing.Size(177, 20)
        Me.txtEvtLast.TabIndex = 1
        Me.txtEvtLast.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Last alarm"
        '
        'txtAlrLast
        '
        Me.txtAlrLast.Location = New System.Drawing.Point(77, 149)
        Me.txtAlrLast.Name = "txtAlrLast"
        Me.txtAlrLast.ReadOnly = True
        Me.txtAlrLast.Size = New System.Drawing.Size(177, 20)
        Me.txtAlrLast.TabIndex = 1
        Me.txtAlrLast.TabStop = False
        '
        'frmSqlEvtAlrInfo
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 230)
        Me.Controls.Add(Me.lblUpdate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSqlEvtAlrInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Event and alarm records information"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAlrCount As System.Windows.Forms.TextBox
    Friend WithEvents txtEvtFirst As System.Windows.Forms.TextBox
    Friend WithEvents txtEvtCount As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtAlrFirst As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents timUpdate As System.Windows.Forms.Timer
    Friend WithEvents lblUpdate As System.Windows.Forms.Label
    Friend WithEvents bgWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtAlrLast As System.Windows.Forms.TextBox
    Friend WithEvents txtEvtLast As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
