Imports System.IO
Imports System.Threading

''' <summary>
''' Live view of the agent log: a thread follows StruxureWareReportingAgentLog.txt as it grows and
''' hands new text over in m_strLiveOutput; the timer moves it into txtOutput.
''' </summary>
Public Class frmLive

    Private thrTail As Thread
    Private ReadOnly lockOutput As New Object

    Private Sub frmLive_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_strLogFileName = Path.Combine(m_strAgentDir, "StruxureWareReportingAgentLog.txt")
        m_strLiveOutput = ""
        m_bolStopThread = False
        Me.Text = "EVBETIX Reports Agent Config - Live log - " & m_strLogFileName
        thrTail = New Thread(AddressOf TailLog)
        thrTail.IsBackground = True
        thrTail.Start()
        timLive.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts with the last 64 KB of the log, then reads what is appended; a log that shrank was
    ''' rotated and is read again from its start.
    ''' </summary>
    Private Sub TailLog()
        Dim lngPos As Long = -1
        While Not m_bolStopThread
            Try
                If File.Exists(m_strLogFileName) Then
                    Using fs As New FileStream(m_strLogFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                        If lngPos < 0 Then lngPos = Math.Max(0, fs.Length - 65536)
                        If fs.Length < lngPos Then lngPos = 0
                        If fs.Length > lngPos Then
                            fs.Seek(lngPos, SeekOrigin.Begin)
                            Dim strNew As String = New StreamReader(fs).ReadToEnd
                            lngPos = fs.Length
                            SyncLock lockOutput
                                m_strLiveOutput &= strNew
                            End SyncLock
                        End If
                    End Using
                End If
            Catch ex As Exception
            End Try
            Thread.Sleep(500)
        End While
    End Sub

    Private Sub timLive_Tick(sender As Object, e As EventArgs) Handles timLive.Tick
        Dim strNew As String
        SyncLock lockOutput
            strNew = m_strLiveOutput
            m_strLiveOutput = ""
        End SyncLock
        If strNew <> "" Then txtOutput.AppendText(strNew.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
    End Sub

    Private Sub frmLive_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        timLive.Enabled = False
        m_bolStopThread = True
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
