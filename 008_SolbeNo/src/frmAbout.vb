' Fills an about dialog from the running assembly's metadata when the form loads, and closes it
' when OK is clicked.
Option Compare Text

Imports System.IO

Public NotInheritable Class frmAbout
	
	Private Sub AboutBox1_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With My.Application.Info
            ' The title strips any extension from the assembly name, so it shows a bare name.
            Text = "About " & Path.GetFileNameWithoutExtension(.AssemblyName)
            lblProductName.BorderStyle = BorderStyle.None
            lblVersion.BorderStyle = BorderStyle.None
            lblUpdated.BorderStyle = BorderStyle.None
            lblLastUpdated.BorderStyle = BorderStyle.None
            lblCopyright.BorderStyle = BorderStyle.None
            lblCompanyName.BorderStyle = BorderStyle.None
            lblProductName.Text = .ProductName
            lblVersion.Text = String.Format("Version {0}", .Version.ToString)
            ' Shows the executable file's last write time on disk, which is a Date implicitly
            ' converted to text in the current culture's format.
            lblLastUpdated.Text = File.GetLastWriteTime(Application.ExecutablePath)
            lblCopyright.Text = .Copyright
            lblCompanyName.Text = .CompanyName
            lblDirectoryPath.Text = .DirectoryPath
        End With
	End Sub
	
	Private Sub cmdOK_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub
End Class
