''' <summary>
''' Written instruction for the special operations: the help window with its own text.
''' </summary>
Public Class frmHelpSpecial
    Inherits formHelp

    Public Sub New()
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmHelpSpecial))
        Text = resources.GetString("$this.Text")
        helpBox.Text = resources.GetString("helpBox.Text")
    End Sub
End Class
