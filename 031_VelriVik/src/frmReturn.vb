''' <summary>
''' Lets the user enter an ID in txtFID and ask the Api object to generate or cancel a return
''' request for it. After each call, Notify shows the Api's status text in lblStatus and any message
''' in a dialog. Each button handler disables all three buttons, makes the call with the trimmed
''' text, runs Notify, then re-enables them. F7 shows or hides the cancel button and, in one Api
''' mode, the pending button, which opens frmPending with the same Api instance.
''' </summary>
Public Class frmReturn
    Private _Api As FlexeraApi
    ''' <summary>
    ''' The getter creates a FlexeraApi on first access, so all callers share one instance unless
    ''' the setter replaces it.
    ''' </summary>
    Public Property Api() As FlexeraApi
        Get
            If _Api Is Nothing Then
                _Api = New FlexeraApi
            End If
            Return _Api
        End Get
        Set(ByVal value As FlexeraApi)
            _Api = value
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim r As New Rectangle(New Point(0, 0), Me.ClientSize)

            Using b As New System.Drawing.Drawing2D.LinearGradientBrush(r, _
                ControlPaint.LightLight(Me.BackColor), _
                Me.BackColor, _
                System.Drawing.Drawing2D.LinearGradientMode.Horizontal)

            ' A peak of 0.5 puts the base colour in the middle and fades to the lighter tint at
            ' both the left and right edges.
            b.SetBlendTriangularShape(0.5)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Notify()
        ' Empty strings keep the current status and skip the dialog, so Notify shows only what the
        ' last Api call filled in.
        If Api.StringLabel <> "" Then
            lblStatus.Text = Api.StringLabel
        End If

        If Api.StringMessage <> "" Then
            MessageBox.Show(Api.StringMessage, Api.StringCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub frmBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F7 Then
            ' Each F7 press flips the visibility, so pressing it twice restores the original
            ' state.
            btnCancel.Visible = Not btnCancel.Visible
            If Api.ApiToUse = "ServerCompTranUtil" Then
                btnPending.Visible = Not btnPending.Visible
            End If
        End If
    End Sub

    Private Sub txtFID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFID.TextChanged
        lblStatus.Text = ""
        ' The buttons are enabled whenever the raw text is non-empty, even if it is only
        ' whitespace, while the calls use the trimmed text.
        If txtFID.Text <> "" Then
            btnGenerate.Enabled = True
            btnCancel.Enabled = True
        Else
            btnGenerate.Enabled = False
            btnCancel.Enabled = False
        End If
    End Sub

    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
        ' Disabling the buttons first blocks repeat clicks while the call runs. They are
        ' re-enabled afterwards whatever txtFID contains.
        btnGenerate.Enabled = False
        btnCancel.Enabled = False
        btnPending.Enabled = False

        Api.GenerateReturnRequest(txtFID.Text.Trim)
        Notify()

        btnGenerate.Enabled = True
        btnCancel.Enabled = True
        btnPending.Enabled = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        btnGenerate.Enabled = False
        btnCancel.Enabled = False
        btnPending.Enabled = False
        Api.CancelReturnRequest(txtFID.Text.Trim)
        Notify()

        btnGenerate.Enabled = True
        btnCancel.Enabled = True
        btnPending.Enabled = True
    End Sub

    Private Sub btnPending_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPending.Click
        ' Passing this form's Api means the pending dialog works with the same instance and its
        ' settings.
        frmPending.Api = Api
        frmPending.ShowDialog()
    End Sub
End Class
