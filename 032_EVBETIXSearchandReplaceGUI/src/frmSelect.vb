''' <summary>
''' Picks the library entries for a Multiple Predefined run: frmBase fills chkLstReplaces with the
''' entry names and reads the checked ones when the run starts.
''' </summary>
Public Class frmSelect
    Inherits System.Windows.Forms.Form

    Public WithEvents chkLstReplaces As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Friend WithEvents btnOK As New Button With {.Text = "&OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "Select replaces"
        ClientSize = New Size(320, 300)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        Controls.Add(chkLstReplaces)
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub
End Class
