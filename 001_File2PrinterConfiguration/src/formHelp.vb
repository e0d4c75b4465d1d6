''' <summary>
''' The help window of 001, 023, 031 and 032: 011's layout (formHelp.designer.vb) with the title and
''' text of the program's own formHelp.resx, without 011's Danish DCOM text.
''' </summary>
Public Class formHelp

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The designer's title is DCOM's: the program's own stands in its formHelp.resx.
        Me.Text = New System.ComponentModel.ComponentResourceManager(GetType(formHelp)).GetString("$this.Text")

    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Hides rather than disposes the form.
        Me.Visible = False
    End Sub

End Class
