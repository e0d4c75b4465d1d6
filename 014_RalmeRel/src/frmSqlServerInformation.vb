''' <summary>
''' On load, fills a text box with the SQL Server instance, server version and database version, or
''' shows an error message if any of the three lookups fails.
''' </summary>
Public Class frmSqlServerInformation

    Private clsFunc As New ClassFunc

    Private Sub frmSqlServerInformation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' And, unlike AndAlso, runs all three lookups even when an earlier one fails.
        If clsFunc.GetDbVersion() And clsFunc.GetSqlVersion() And clsFunc.GetSqlVersion2() Then
            Dim strTmp As String = ""
            strTmp &= "SQL Server instance: " & m_strSqlServerInstance & m_nl
            strTmp &= m_nl
            strTmp &= m_strSqlServerVersion & m_nl
            strTmp &= "EVBETIX database version: " & m_strDbVersion
            txtInfo.Text = strTmp
            ' Clears any selection so the text isn't shown highlighted.
            txtInfo.SelectionLength = 0
        Else
            txtInfo.Text = "Error reading from SQL server"
        End If

    End Sub

End Class
