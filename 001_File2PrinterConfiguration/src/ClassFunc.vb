' Provides helper routines for a configuration tool: logging to the Windows Application event log
' and to an optional debug file, listing installed printers, finding database folders through the
' registry, and loading or saving settings.xml. ReadConfiguration loads the XML once into m_xmlDoc
' and copies its values into the fields m_bolDebug, m_bolEvbetixDb, m_strPath, m_strPrnt and
' m_intCrLf. It then selects matching entries in frmBase, so the combo boxes must already be
' filled, for example from InstalledPrinters and EvbetixDbs. WriteConfiguration reads the controls
' back into the same fields and saves the same document, and dbg writes only after m_bolDebug has
' become True.
Imports Microsoft.Win32
Imports System.ServiceProcess


Public Class ClassFunc


    'Event Log
    Public Function WriteToEventLogError(ByVal Entry As String)

        Dim ApplicationName As String = "File2Printer"
        Dim EventType As EventLogEntryType = EventLogEntryType.Error
        Dim LogName As String = "Application"
        Dim objEventLog As New EventLog()

        ' Any exception, such as lacking the rights to register a new event source, makes the
        ' function return False instead of propagating.
        Try
            'Register the App as an Event Source
            If Not EventLog.SourceExists(ApplicationName) Then
                EventLog.CreateEventSource(ApplicationName, LogName)
            End If

            objEventLog.Source = ApplicationName
            objEventLog.WriteEntry(Entry, EventType)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works the same way as WriteToEventLogError but writes entries of type Information.
    ''' </summary>
    Public Function WriteToEventLogInfo(ByVal Entry As String)

        Dim ApplicationName As String = "File2Printer"
        Dim EventType As EventLogEntryType = EventLogEntryType.Information
        Dim LogName As String = "Application"
        Dim objEventLog As New EventLog()

        Try
            'Register the App as an Event Source
            If Not EventLog.SourceExists(ApplicationName) Then
                EventLog.CreateEventSource(ApplicationName, LogName)
            End If

            objEventLog.Source = ApplicationName
            objEventLog.WriteEntry(Entry, EventType)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Debug log
    Public Sub dbg(ByVal Entry As String)
        ' Each call reopens the file in append mode and adds one line prefixed with the local date
        ' and time, so the file next to the executable grows without limit.
        If m_bolDebug Then
            Dim sw As New IO.StreamWriter(AppDomain.CurrentDomain.BaseDirectory & "debug.log", True, System.Text.Encoding.Default)
            sw.WriteLine(Date.Now & " " & Entry)
            sw.Close()
            sw.Dispose()
        End If
    End Sub

    'List installed printers
    Public Function InstalledPrinters() As ArrayList
        Dim a As New ArrayList
        For i As Integer = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
            a.Add(System.Drawing.Printing.PrinterSettings.InstalledPrinters.Item(i))
        Next i
        Return a
    End Function

    'List EVBETIX db's 
    Public Function EvbetixDbs() As ArrayList
        Dim tmpInstalls As New ArrayList
        Dim tmpEvbetixDbs As New ArrayList
        Dim strPath As String = ""
        ' The key is opened read-only, and if it is missing the method returns an empty list.
        Dim tmpKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Schneider Electric", False)

        If tmpKey IsNot Nothing Then
            Dim _iKey As String
            For Each _iKey In tmpKey.GetSubKeyNames
                ' Only subkeys whose names start with this prefix, including the trailing space,
                ' are treated as installs; each one also needs an "Enterprise Server" subkey with
                ' an InstallDir value.
                ' Mono: its file registry returns subkey names in lower case ("struxureware 2.0")
                If (_iKey.StartsWith("StruxureWare ", StringComparison.OrdinalIgnoreCase) = True) Then
                    Dim _tmpKey As Microsoft.Win32.RegistryKey = tmpKey.OpenSubKey(_iKey & "\" & "Enterprise Server", False)
                    If (_tmpKey IsNot Nothing) AndAlso (_tmpKey.GetValue("InstallDir") IsNot Nothing) Then
                        tmpInstalls.Add(_tmpKey.GetValue("InstallDir"))
                    End If
                    If _tmpKey IsNot Nothing Then _tmpKey.Close()
                End If
            Next
            tmpKey.Close()
            ' For each install folder, dbpath.properties is used when it exists, and
            ' server.properties otherwise.
            For Each _iPath As String In tmpInstalls
                strPath = ""
                If (System.IO.File.Exists(_iPath & "\etc\dbpath.properties")) Then
                    strPath = _iPath & "\etc\dbpath.properties"
                Else
                    strPath = _iPath & "\etc\server.properties"
                End If
                Try
                    Dim _sr As System.IO.StreamReader
                    _sr = New System.IO.StreamReader(strPath, System.Text.Encoding.Default)
                    Dim _Line As String = _sr.ReadLine()
                    While Not _Line Is Nothing
                        If _Line.StartsWith("server.paths.db") Then
                            ' Only the first line starting with the key is used. For example,
                            ' "server.paths.db=C:/data/db" splits to "C:/data/db" and becomes
                            ' "C:\data\db\notifications".
                            tmpEvbetixDbs.Add(_Line.Split("="c)(1).Replace("/", "\") & "\" & "notifications")
                            Exit While
                        End If
                        _Line = _sr.ReadLine()

                    End While
                    _sr.Close()
                    _sr.Dispose()
                Catch ex As Exception
                    ' A missing or unreadable file is only logged, and the remaining installs are
                    ' still processed.
                    dbg("Error reading EVBETIX configuration (" & strPath & ") - " & ex.Message)
                End Try
            Next


        End If

        Return tmpEvbetixDbs
    End Function

    'Read Configuration
    Public Function ReadConfiguration() As String

        Dim strReturn As String = ""
        Dim xmlNode As Xml.XmlNode


        Try
            'Load XML document
            If m_xmlDoc Is Nothing Then
                m_xmlDoc = New Xml.XmlDocument
                m_xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "\settings.xml")
            End If

            ' Read XML
            xmlNode = m_xmlDoc.SelectSingleNode("//debug")
            ' The node text is converted implicitly, so "True" or "False" works. A missing node
            ' throws here, and fields assigned before the failure keep their new values.
            m_bolDebug = xmlNode.InnerText

            xmlNode = m_xmlDoc.SelectSingleNode("//evbetixDb")
            m_bolEvbetixDb = xmlNode.InnerText

            xmlNode = m_xmlDoc.SelectSingleNode("//filePath")
            m_strPath = xmlNode.InnerText

            xmlNode = m_xmlDoc.SelectSingleNode("//printer")
            m_strPrnt = xmlNode.InnerText

            xmlNode = m_xmlDoc.SelectSingleNode("//crlf")
            ' The stored value is the index written from cbxCrLf.SelectedIndex, but this method
            ' does not apply it to any control.
            m_intCrLf = xmlNode.InnerText


            'Set GUI elements
            If m_bolEvbetixDb And CbxContains(frmBase.cbxEvbetixDb, m_strPath) Then
                frmBase.rbnEvbetix.Checked = True
                frmBase.cbxEvbetixDb.SelectedItem = m_strPath
            Else
                frmBase.rbnDir.Checked = True
                frmBase.txtFilePath.Text = m_strPath
            End If
            If CbxContains(frmBase.cbxInstalledPrinters, m_strPrnt) Then
                frmBase.cbxInstalledPrinters.SelectedItem = m_strPrnt
            End If

        Catch ex As Exception
            strReturn = ex.Message
        End Try

        ' Returns an empty string on success and the exception message otherwise.
        Return strReturn
    End Function

    ''' <summary>
    ''' Matching is by substring, so it returns True if any item's text contains str. An empty str
    ''' matches any non-empty list, and an empty combo box gives False.
    ''' </summary>
    Private Function CbxContains(ByRef cbx As ComboBox, ByVal str As String)

        Dim bolReturn As Boolean
        For Each tmp As Object In cbx.Items
            If tmp.ToString.Contains(str) Then
                bolReturn = True
            End If
        Next
        Return bolReturn

    End Function
    'Write Configuration
    Public Function WriteConfiguration()
        Dim strReturn As String = ""
        Try
            'Load XML document
            If m_xmlDoc Is Nothing Then
                m_xmlDoc = New Xml.XmlDocument
                m_xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "\settings.xml")
            End If

            'Set XML elements
            Dim xmlNode As Xml.XmlNode

            xmlNode = m_xmlDoc.SelectSingleNode("//evbetixDb")
            m_bolEvbetixDb = frmBase.rbnEvbetix.Checked
            ' The Boolean is stored as "True" or "False" text, which ReadConfiguration converts
            ' back.
            xmlNode.InnerText = m_bolEvbetixDb

            xmlNode = m_xmlDoc.SelectSingleNode("//filePath")
            If frmBase.rbnEvbetix.Checked = True Then
                ' SelectedItem is Nothing when no database is selected.
                m_strPath = frmBase.cbxEvbetixDb.SelectedItem
            Else
                m_strPath = frmBase.txtFilePath.Text
            End If
            xmlNode.InnerText = m_strPath

            xmlNode = m_xmlDoc.SelectSingleNode("//printer")
            m_strPrnt = frmBase.cbxInstalledPrinters.SelectedItem
            xmlNode.InnerText = m_strPrnt

            xmlNode = m_xmlDoc.SelectSingleNode("//crlf")
            ' SelectedIndex is -1 when no line-ending option is selected.
            m_intCrLf = frmBase.cbxCrLf.SelectedIndex
            xmlNode.InnerText = m_intCrLf

            'Save XML document
            m_xmlDoc.Save(Application.StartupPath & "\" & "settings.xml")
        Catch ex As Exception
            ' Like ReadConfiguration, this returns an empty string on success and the exception
            ' message on failure.
            strReturn = ex.Message
        End Try
        Return strReturn
    End Function

End Class
