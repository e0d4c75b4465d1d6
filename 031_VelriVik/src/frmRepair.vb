''' <summary>
''' Repair License: generates a repair request file for a fulfillment ID, like frmReturn does for a
''' return, through the Api that frmBase hands over.
''' </summary>
Public Class frmRepair
    Inherits System.Windows.Forms.Form

    Public Property Api As FlexeraApi
    Friend WithEvents txtFID As New TextBox With {.Location = New Point(12, 30), .Width = 260}
    ''' <summary>
    ''' Starts disabled, and txtFID_TextChanged enables it only while the ID box holds text.
    ''' </summary>
    Friend WithEvents btnGenerate As New Button With {.Text = "Generate", .Location = New Point(197, 60), .Enabled = False}
    Friend lblStatus As New ToolStripStatusLabel

    Public Sub New()
        Text = "Repair License"
        ClientSize = New Size(284, 120)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(New Label With {.Text = "Fulfillment ID", .Location = New Point(12, 10), .AutoSize = True})
        Controls.Add(txtFID)
        Controls.Add(btnGenerate)
        Dim status As New StatusStrip
        status.Items.Add(lblStatus)
        Controls.Add(status)
    End Sub

    ''' <summary>
    ''' Clears the last outcome so that it isn't read as belonging to the newly typed ID.
    ''' </summary>
    Private Sub txtFID_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFID.TextChanged
        lblStatus.Text = ""
        btnGenerate.Enabled = txtFID.Text <> ""
    End Sub

    ''' <summary>
    ''' The button stays disabled while the request is generated. The outcome properties are read
    ''' right after the call because the next Api operation clears them, and an empty label or
    ''' message leaves the status bar and the screen as they were.
    ''' </summary>
    Private Sub btnGenerate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerate.Click
        btnGenerate.Enabled = False
        Api.GenerateRepairRequest(txtFID.Text.Trim)
        If Api.StringLabel <> "" Then lblStatus.Text = Api.StringLabel
        If Api.StringMessage <> "" Then MessageBox.Show(Api.StringMessage, Api.StringCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        btnGenerate.Enabled = True
    End Sub
End Class
