Imports System.IO
Imports Xunit
Imports App = EVBETIX_Search_and_Replace_GUI

''' <summary>The library the program ships, in the program's folder, each entry run as Predefined.</summary>
Public Class ShippedLibraryTests
    Implements IClassFixture(Of Setup032), IDisposable
    Private ReadOnly s As Setup032

    Public Sub New(ByVal setup As Setup032)
        s = setup
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.My.MyProject.Forms.frmBase = Nothing
        DisposeForms()
    End Sub

    <Fact>
    Public Sub Predefined_ShippedEntriesReplaceWhatTheirNamesSay()
        Dim repo As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(repo, "032_EVBETIXSearchandReplaceGUI"))
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        End While
        File.Copy(Path.Combine(repo, "032_EVBETIXSearchandReplaceGUI", "src", "EVBETIX Search and Replace Library.xml"), s.Library, True)
        s.Graphic("a.tgml", "<Text Fill=""#FF0000"" FontSize=""10.0""/>")
        Dim f As App.frmBase = App.My.MyProject.Forms.frmBase
        f.Show()
        f.rbnReplaces.Checked = True
        f.rbnExecute.Checked = True
        For Each entry As String In {"Red fill to green", "Font size 10 to 12"}
            f.cbxReplaces.SelectedItem = entry
            f.btnReplace.PerformClick()
            Dim until As Date = Date.Now.AddSeconds(60)
            While Not f.btnReplace.Enabled AndAlso Date.Now < until
                Try   ' the program's own status-timer race, as in FrmBaseTests.Run
                    Application.DoEvents()
                Catch ex As InvalidOperationException
                End Try
                Threading.Thread.Sleep(20)
            End While
        Next
        Assert.Equal("<Text Fill=""#00FF00"" FontSize=""12""/>", s.Graphic("a.tgml"))
    End Sub
End Class
