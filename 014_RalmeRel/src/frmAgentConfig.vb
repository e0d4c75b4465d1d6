''' <summary>
''' Lets the user edit the agent's read intervals, retry interval and record-count limits through
''' numeric controls. The defaults button only refills the controls, while the OK button copies
''' every control value into the matching m_ variable, calls clsFunc.SaveConfig and then closes the
''' form.
''' </summary>
Public Class frmAgentConfig

    Dim clsFunc As New ClassFunc

    ''' <summary>
    ''' Changes only the on-screen controls; none of these values reaches the m_ variables or
    ''' SaveConfig until OK is clicked.
    ''' </summary>
    Private Sub btnDefaults_Click(sender As Object, e As EventArgs) Handles btnDefaults.Click
        nudESReadInterval.Value = 300000
        nudHistoricalDataReadInterval.Value = 300000
        nudEntityDataUpdateInterval.Value = 900000
        nudASReadInterval.Value = 600000
        nudFailureRetryInterval.Value = 60000
        nudASReadCount.Value = 500
        nudmaxHistoricalReadAttempt.Value = 5
        nudnumLogTimeRecordToRead.Value = 5000
        nudnumEventRecordToRead.Value = 50000
        nudmaxTotalRecordsHistorical.Value = 50000
    End Sub

    ''' <summary>
    ''' The m_ variables are all assigned before SaveConfig is called, so the save sees the edited
    ''' values, and the form closes only after that call returns.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        m_ESReadInterval = nudESReadInterval.Value
        m_HistoricalDataReadInterval = nudHistoricalDataReadInterval.Value
        m_EntityDataUpdateInterval = nudEntityDataUpdateInterval.Value
        m_ASReadInterval = nudASReadInterval.Value
        m_FailureRetryInterval = nudFailureRetryInterval.Value
        m_ASReadCount = nudASReadCount.Value
        m_maxHistoricalReadAttempt = nudmaxHistoricalReadAttempt.Value
        m_numLogTimeRecordToRead = nudnumLogTimeRecordToRead.Value
        m_numEventRecordToRead = nudnumEventRecordToRead.Value
        m_maxTotalRecordsHistorical = nudmaxTotalRecordsHistorical.Value
        clsFunc.SaveConfig()
        Me.Close()
    End Sub

End Class
