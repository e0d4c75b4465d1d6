Imports System.IO
Imports Xunit

Public Class ButtonWindowTests

    <Fact>
    Public Sub AppsFileGivesOneButtonPerValidLineAndEachButtonRunsItsCommand()
        ' The marker is deleted first, so its existence afterwards proves that the Touch button
        ' ran its command.
        Dim marker = Path.Combine(Path.GetTempPath(), "taldevik-ran.txt")
        File.Delete(marker)
        File.WriteAllLines(Path.Combine(Application.StartupPath, "apps.txt"), {
            "touch " & marker & ",Touch,makes a file",
            "missing-program-xyz,Broken",
            "no comma here",
            "a,b,c,d,e,f,g"})
        ' The default form instance builds its buttons from apps.txt when it is shown.
        Dim window = TaldeVik.My.MyProject.Forms.ButtonWindow
        window.Show()
        Try
            Dim buttons = window.Controls.OfType(Of Button)().ToList()
            Assert.Equal({"Touch", "Broken"}, buttons.Select(Function(b) b.Text).ToArray())
            Assert.Equal("makes a file", window.ToolTip1.GetToolTip(buttons(0)))
            ' The "Broken" line has only two fields, and its button gets the tooltip "an
            ' executable".
            Assert.Equal("an executable", window.ToolTip1.GetToolTip(buttons(1)))
            ' Same X and a greater Y: the second button sits below the first in the same column.
            Assert.Equal(buttons(0).Location.X, buttons(1).Location.X)
            Assert.True(buttons(1).Location.Y > buttons(0).Location.Y)

            buttons(0).PerformClick()
            ' The command may finish after the click returns, so the test polls for the marker
            ' every 50 ms for up to 5 seconds.
            Dim deadline = Date.Now.AddSeconds(5)
            While Not File.Exists(marker) AndAlso Date.Now < deadline
                Threading.Thread.Sleep(50)
            End While
            Assert.True(File.Exists(marker))

            Dim message As String = Nothing
            ' Answer runs the click and hands the message box it opens to the second action, which
            ' keeps the box's text and presses OK.
            Answer(Sub() buttons(1).PerformClick(),
                   Sub(box)
                       message = MessageText(box)
                       Click(box, "OK")
                   End Sub)
            Assert.Equal("Executable missing-program-xyz not found", message)
        Finally
            window.Close()
            File.Delete(Path.Combine(Application.StartupPath, "apps.txt"))
        End Try
    End Sub

    <Fact>
    Public Sub SixthButtonStartsASecondColumn()
        ' Six lines give six buttons labelled Label1 to Label6.
        File.WriteAllLines(Path.Combine(Application.StartupPath, "apps.txt"),
                           Enumerable.Range(1, 6).Select(Function(i) "cmd" & i & ",Label" & i & ",d").ToArray())
        Dim window = TaldeVik.My.MyProject.Forms.ButtonWindow
        window.Show()
        Try
            Dim buttons = window.Controls.OfType(Of Button)().ToList()
            Assert.Equal(6, buttons.Count)
            ' The sixth button is at the first button's height and to the right of the fifth, so
            ' it starts a new column.
            Assert.Equal(buttons(0).Location.Y, buttons(5).Location.Y)
            Assert.True(buttons(5).Location.X > buttons(4).Location.X)
        Finally
            window.Close()
            File.Delete(Path.Combine(Application.StartupPath, "apps.txt"))
        End Try
    End Sub
End Class
