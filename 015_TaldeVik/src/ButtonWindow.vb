Public Class ButtonWindow

    Private ReadOnly looseness = 1.2
    Private ReadOnly yPad = 17
    Private xCurr = 26
    Private yCurr = -yPad 'necessary to make first button show up in correct place

    Dim buttonWidth As Integer

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        buttonWidth = getWidestButton()
        LoadButtons(buttonWidth)

    End Sub

    Public Function GetNextPoint()

        ' Starting from -17, the first call lands at 34, then 85, 136, 187 and 238; the next step
        ' passes 260 and restarts at 34 in a new column, so each column holds five buttons.
        yCurr += 3 * (yPad)


        If yCurr > 260 Then

            ' Column step is the button width plus 20 percent, so a 56 px button moves the next
            ' column 67.2 px right.
            Dim xCol As Double = CDbl(buttonWidth * looseness) 'converting to double bc idk whats with the extra decimals and I don't feel like dealing w them

            xCurr += xCol

            ' Widens the form ahead so the column after this one also fits.
            If Me.Width < xCurr + xCol Then 'if the current width of the form is less than its needed width, set width
                Me.Width = CInt(xCurr + xCol)
            End If


            yCurr = 2 * (yPad)
        End If
        Return (New Point(CInt(xCurr), CInt(yCurr))) 'Return the new location for button
    End Function

    'click event to execute/open a shortcut
    Public Sub normalClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            ' The button's Name holds the first field of its apps.txt line; any failure to launch
            ' ends in the message box.
            Shell(sender.Name, AppWinStyle.NormalFocus)

        Catch

            MsgBox("Executable " + sender.Name + " not found")

        End Try

    End Sub

    Private Sub label2_hover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.MouseEnter
        Cursor = Cursors.Hand
    End Sub

    Private Sub label2_done(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.MouseLeave
        Cursor = Cursors.Default
    End Sub

    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        Process.Start(Application.StartupPath)
    End Sub

End Class
