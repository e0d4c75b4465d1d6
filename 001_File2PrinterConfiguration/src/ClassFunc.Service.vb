' The service-status part of ClassFunc, in a file of its own so that 014_RalmeRel compiles it from here.
Partial Public Class ClassFunc

    'Check Service status
    Public Sub ServCheck()
        With frmBase
            Try
                ' Refresh makes Status read the service's current state instead of the value the
                ' controller cached on an earlier query.
                .servCtrl.Refresh()
                ' Stopped shows the stop image and enables only Start; a pending state shows the
                ' wait image with both buttons off; Running shows the start image and enables only
                ' Stop; any other status, such as Paused, changes nothing.
                If .servCtrl.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                    setImg(False, False, True)
                    setBtn(True, False, False)
                    .lblStatus.Text = ""
                ElseIf (.servCtrl.Status = ServiceProcess.ServiceControllerStatus.StartPending) Or (.servCtrl.Status = ServiceProcess.ServiceControllerStatus.StopPending) Then
                    setImg(False, True, False)
                    setBtn(False, False, False)
                ElseIf .servCtrl.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    setImg(True, False, False)
                    setBtn(False, True, False)
                End If
            Catch ex As Exception
                ' When the status can't be read, all images are hidden and both buttons are
                ' disabled.
                setImg(False, False, False)
                setBtn(False, False, False)
            End Try
        End With
    End Sub

    'Set Images on frmBase
    Private Sub setImg(ByVal iStart As Boolean, ByVal iWait As Boolean, ByVal iStop As Boolean)
        With frmBase
            .imgStart.Visible = iStart
            .imgWait.Visible = iWait
            .imgStop.Visible = iStop
        End With
    End Sub

    'Set Buttons on frmBase
    Private Sub setBtn(ByVal bStart As Boolean, ByVal bStop As Boolean, ByVal bReg As Boolean)
        With frmBase
            .btnServStart.Enabled = bStart
            .btnServStop.Enabled = bStop
        End With
    End Sub

End Class
