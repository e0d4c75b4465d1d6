''' <summary>
''' Pending requests of servercomptranutil: lists them, cancels one by its sequence number, or all.
''' </summary>
Public Class frmPending
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the opening form before the form is shown, because the Shown handler calls
    ''' ListRequests on it at once and a Nothing value would throw there.
    ''' </summary>
    Public Property Api As FlexeraApi
    Friend txtRequests As New TextBox With {.Location = New Point(12, 12), .Size = New Size(460, 200), .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}
    ''' <summary>
    ''' Minimum stays at the default 0, so sequence numbers from 0 to 100000 can be entered, and the
    ''' value is cast to Integer for CancelRequest.
    ''' </summary>
    Friend nudSequence As New NumericUpDown With {.Location = New Point(12, 222), .Width = 80, .Maximum = 100000}
    Friend WithEvents btnCancelRequest As New Button With {.Text = "Cancel request", .Location = New Point(100, 220), .Width = 110}
    Friend WithEvents btnCancelAll As New Button With {.Text = "Cancel all", .Location = New Point(218, 220), .Width = 110}
    Friend lblStatus As New ToolStripStatusLabel

    Public Sub New()
        Text = "Pending requests"
        ClientSize = New Size(484, 275)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange({txtRequests, nudSequence, btnCancelRequest, btnCancelAll})
        Dim status As New StatusStrip
        status.Items.Add(lblStatus)
        Controls.Add(status)
    End Sub

    Private Sub frmPending_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        txtRequests.Text = Api.ListRequests()
    End Sub

    ''' <summary>
    ''' Both buttons share this handler and are told apart by sender. The outcome is read before the
    ''' list is reloaded, because ListRequests goes through Start, which clears StringLabel,
    ''' StringMessage and StringCaption.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelRequest.Click, btnCancelAll.Click
        If sender Is btnCancelAll Then Api.CancelRequests() Else Api.CancelRequest(CInt(nudSequence.Value))
        If Api.StringLabel <> "" Then lblStatus.Text = Api.StringLabel
        If Api.StringMessage <> "" Then MessageBox.Show(Api.StringMessage, Api.StringCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        txtRequests.Text = Api.ListRequests()
    End Sub
End Class
