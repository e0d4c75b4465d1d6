Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports RalmeRel

''' <summary>
''' Runs the tests' UI work on one thread with a WinForms message loop (Mono keeps a message queue
''' per thread), answers the modal boxes the jobs open and records their texts.
''' </summary>
Friend Module Ui
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private uiThread As Thread
    ''' <summary>The texts of the message boxes answered since the last Clear.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Called for each modal form the answerer meets; return True when it was handled.</summary>
    Public Handler As Func(Of Form, Boolean)

    Public ReadOnly Property Forms As Global.RalmeRel.My.MyProject.MyForms
        Get
            Return Global.RalmeRel.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Runs a test body on the UI thread.</summary>
    Public Sub Run(body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(Sub()
                                      SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                      For Each a As Action In work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub)
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.IsBackground = True
            uiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        work.Add(Sub()
                     Messages.Clear()
                     Handler = Nothing
                     Try
                         ModalDialogs.Answer(Sub()
                                                 Try
                                                     body()
                                                 Finally
                                                     For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Name <> "frmBase").ToList()
                                                         f.Close()
                                                     Next
                                                     Pump(300)
                                                 End Try
                                             End Sub, AddressOf Respond)
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Processes messages until the condition holds; False after the timeout.</summary>
    Public Function Pump(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < until
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        End While
        Return False
    End Function

    Public Sub Pump(ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Answers each modal form a body opens: a message box with Yes (else OK), its text kept; other forms go to Handler, else are closed.</summary>
    Private Sub Respond(f As Form)
        If f.GetType().Name = "MessageBoxForm" Then
            Messages.Add(f.Text & ": " & MessageText(f))
            ModalDialogs.Click(f, "Yes", "OK")
        ElseIf Handler Is Nothing OrElse Not Handler(f) Then
            f.Close()
        End If
    End Sub

    ''' <summary>The main form as the program starts it, pointed at the given agent folder and database.</summary>
    Public Function StartBase(agentDir As String, Optional connection As String = "Data Source=127.0.0.1,1;Initial Catalog=none;User ID=x;Password=x;Connect Timeout=2") As frmBase
        Dim base As frmBase = Forms.frmBase
        If Not base.Visible Then base.Show()
        Pump(100)
        m_strAgentDir = agentDir
        m_ReportDBConnectionString = connection
        m_strDbVersion = ""
        Return base
    End Function

    Public Function NewFolder() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "ralmerel-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Brings the button's tab page to the front (a hidden button can't be clicked) and clicks it.</summary>
    Public Function Click(b As Button) As Button
        Dim c As Control = b
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
        b.PerformClick()
        Return b
    End Function

End Module
