<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConvertSource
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnImagetoBase64 = New System.Windows.Forms.Button
        Me.btnBase64toImage = New System.Windows.Forms.Button
        Me.pbPreview = New System.Windows.Forms.PictureBox
        Me.txtSourceCode = New System.Windows.Forms.TextBox
        CType(Me.pbPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Path"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(57, 14)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(327, 20)
        Me.txtPath.TabIndex = 1
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(390, 12)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "Open"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnImagetoBase64
        '
        Me.btnImagetoBase64.Location = New System.Drawing.Point(471, 12)
        Me.btnImagetoBase64.Name = "btnImagetoBase64"
        Me.btnImagetoBase64.Size = New System.Drawing.Size(110, 23)
        Me.btnImagetoBase64.TabIndex = 3
        Me.btnImagetoBase64.Text = "Image to Base64"
        Me.btnImagetoBase64.UseVisualStyleBackColor = True
        '
        'btnBase64toImage
        '
        Me.btnBase64toImage.Location = New System.Drawing.Point(587, 12)
        Me.btnBase64toImage.Name = "btnBase64toImage"
        Me.btnBase64toImage.Size = New System.Drawing.Size(110, 23)
        Me.btnBase64toImage.TabIndex = 4
        Me.btnBase64toImage.Text = "Base64 to Image"
        Me.btnBase64toImage.UseVisualStyleBackColor = True
        '
        'pbPreview
        '
        Me.pbPreview.Location = New System.Drawing.Point(350, 41)
        Me.pbPreview.Name = "pbPreview"
        Me.pbPreview.Size = New System.Drawing.Size(347, 359)
        Me.pbPreview.TabIndex = 5
        Me.pbPreview.TabStop = False
        '
        'txtSourceCode
        '
        Me.txtSourceCode.Location = New System.Drawing.Point(12, 41)
        Me.txtSourceCode.Multiline = True
        Me.txtSourceCode.Name = "txtSourceCode"
        Me.txtSourceCode.Size = New System.Drawing.Size(332, 359)
        Me.txtSourceCode.TabIndex = 6
        '
        'ConvertSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(709, 412)
        Me.Controls.Add(Me.txtSourceCode)
        Me.Controls.Add(Me.pbPreview)
        Me.Controls.Add(Me.btnBase64toImage)
        Me.Controls.Add(Me.btnImagetoBase64)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ConvertSource"
        Me.Text = "ConvertSource"
        CType(Me.pbPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnImagetoBase64 As System.Windows.Forms.Button
    Friend WithEvents btnBase64toImage As System.Windows.Forms.Button
    Friend WithEvents pbPreview As System.Windows.Forms.PictureBox
    Friend WithEvents txtSourceCode As System.Windows.Forms.TextBox
End Class
