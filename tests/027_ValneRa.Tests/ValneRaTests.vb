Imports System.IO
Imports Xunit

Public Class ValneRaTests

    ''' <summary>
    ''' Writes a fixed CSV report to the temp folder and returns its path, overwriting any copy left
    ''' by an earlier run. The report holds two header rows of different shape, object rows of
    ''' several class and path kinds, a blank line, an end marker and a trailing header.
    ''' </summary>
    Private Shared Function Report() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "valnera-report.csv")
        File.WriteAllLines(path, {
            "H,Name,Empty,(ObjectPath),ClassID",
            "H,ClassID,Name,Path,AppDeviceName,(ObjectPath),Extra",
            "O,lcaClassIdSubsystem,AHU1,Site.AHU1,,Net.Site.AHU1,x",
            "O,lcaClassIdTemplate,T,Site.T,,Net.DeviceTemplate-1,x",
            "O,lcaClassIdChannel,C,Site.C,,Net.Channel-1,x",
            "O,lcaClassIdConn,K,Site.K,,Net.Connections.1,x",
            "O,lcaClassIdNV,P,Site.P,,Net.AHU1.PrincipalNV,x",
            "O,lcaClassIdNV,Q,Site.Q,VAV.MODEL,Net.AHU1.PrincipalNV.nvoTemp,x",
            "",
            "E,end of block",
            "H,Name,(ObjectPath),ClassID"})
        Return path
    End Function

    <Fact>
    Public Sub ScrubbedReportKeepsFiveColumnsAndDropsFilteredRowsAndEmptyHeaders()
        Dim source = Report()
        Dim target = Path.Combine(Path.GetTempPath(), "valnera-scrubbed.csv")
        ' Removes output from an earlier run, so the comparison below passes only if this save
        ' wrote the file.
        File.Delete(target)
        Dim w = ValneRa.My.MyProject.Forms.frmMainLonWorksCleanup
        w.Show()
        Try
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, source))
            ' Choosing a report is expected to store its full path in the machine registry value
            ' RPTFileName.
            Assert.Equal(source, My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\ExampleVendor\Control Suite\ValneRa", "RPTFileName", ""))
            Answer(Sub() Member(Of Button)(w, "cmdSaveDBDump").PerformClick(), Sub(d) ChooseFile(d, target))
            ' The save is expected to keep only these lines: the second header cut to its first
            ' six fields, the blank line, the subsystem row, the nvoTemp row and the end marker,
            ' each without the Extra field. The template, channel, connection and bare PrincipalNV
            ' rows are expected to be gone, along with both other headers.
            Assert.Equal({
                "H,ClassID,Name,Path,AppDeviceName,(ObjectPath)", "",
                "O,lcaClassIdSubsystem,AHU1,Site.AHU1,,Net.Site.AHU1",
                "O,lcaClassIdNV,Q,Site.Q,VAV.MODEL,Net.AHU1.PrincipalNV.nvoTemp",
                "E,end of block"}, File.ReadAllLines(target))
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ReadOnlyTargetIsRefused()
        Dim target = Path.Combine(Path.GetTempPath(), "valnera-readonly.csv")
        File.WriteAllText(target, "keep")
        File.SetAttributes(target, FileAttributes.ReadOnly)
        Dim w = ValneRa.My.MyProject.Forms.frmMainLonWorksCleanup
        w.Show()
        Try
            Answer(Sub() Member(Of Button)(w, "cmdBrowse").PerformClick(), Sub(d) ChooseFile(d, Report()))
            Dim refusal As String = Nothing
            ' The three handlers answer, in order, the save dialog, the confirmation that the file
            ' already exists, and the box that refuses the save. The refusal box's text is kept
            ' before Cancel closes it.
            Answer(Sub() Member(Of Button)(w, "cmdSaveDBDump").PerformClick(),
                   Sub(d) ChooseFile(d, target),
                   Sub(replace) Click(replace, "OK"),
                   Sub(box)
                       refusal = MessageText(box)
                       Click(box, "Cancel")
                   End Sub)
            Assert.Equal(target & vbCrLf & "is a write protected file.  You cannot save to it.", refusal)
            Assert.Equal("keep", File.ReadAllText(target))
        Finally
            w.Close()
            ' Clears the read-only flag so that the next run's WriteAllText on this same path can
            ' overwrite the file.
            File.SetAttributes(target, FileAttributes.Normal)
        End Try
    End Sub
End Class
