' Drives the command-line tool servercomptranutil.exe from Api.InstallDir in hidden processes. It
' checks whether trusted storage is configured, creates activation, repair and return request
' files, lists and cancels pending requests, and processes response files. Each call redirects
' standard output, reads all of it and then waits for exit. Most methods treat any
' case-insensitive "error" in that text as failure. The request generators clear every .xml under
' Api.WorkPath before and after the tool writes <id>.xml there, and offer the user a save dialog
' in between. Methods report outcomes by setting Api.StringLabel, StringCaption and StringMessage
' rather than throwing, and return a success Boolean.
Imports System.IO
Imports System.Xml

Public Class ServerCompTranUtil
    Private _Api As FlexeraApi
    ''' <summary>
    ''' Every method below reads InstallDir and WorkPath and writes its status strings through this
    ''' property. A new FlexeraApi is created here only when the constructor was given Nothing.
    ''' </summary>
    Public ReadOnly Property Api() As FlexeraApi
        Get
            If _Api Is Nothing Then
                _Api = New FlexeraApi
            End If
            Return _Api
        End Get
    End Property
    ''' <summary>
    ''' The argument is only read and stored, so passing Nothing defers creation to the Api getter.
    ''' </summary>
    Public Sub New(ByRef Api As FlexeraApi)
        _Api = Api
    End Sub

    ' Removes double quotes so a value cannot break out of its quoted argument
    Private Shared Function StripQuotes(ByVal Value As String) As String
        ' Maps an unset CustomerData field to an empty value. Calling Replace on Nothing would
        ' raise a NullReferenceException, which would abort building the arguments.
        If Value Is Nothing Then
            Return ""
        End If
        ' For example, Plant "North" becomes Plant North, which then sits safely inside the
        ' surrounding quotes of a vendor{} value.
        Return Value.Replace("""", "")
    End Function

    ''' <summary>
    ''' Asks the tool for its XML and reports True when any TrustedId element holds 11 or 14. A
    ''' missing executable, output without XML or unparsable XML all yield False, with only a
    ''' console message.
    ''' </summary>
    Public Function IsConfigured() As Boolean
        Try
            Dim configp As New Process
            With configp.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = "-new"
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With
            configp.Start()
            Dim sOut As StreamReader = configp.StandardOutput
            Dim str As String = ""
            ' Output is read before WaitForExit so the child cannot stall on a full pipe. Lines
            ' are rejoined with Environment.NewLine.
            While (sOut.Peek() >= 0)
                Dim stro As String = sOut.ReadLine()
                str = str + stro + Environment.NewLine
            End While
            configp.WaitForExit()
            configp.Close()

            ' And evaluates both sides, so output lacking either angle bracket counts as not
            ' configured. Substring drops any text before the first "<", such as a banner line, so
            ' that LoadXml starts at the document.
            If str.Contains("<") And str.Contains(">") Then
                str = str.Substring(str.IndexOf("<"))

                Dim configx As New XmlDocument
                configx.LoadXml(str)
                Dim nsmgrc As New XmlNamespaceManager(configx.NameTable)
                ' XPath needs a prefix to match elements in a namespace, so fnp is bound to
                ' whatever namespace the root element uses.
                nsmgrc.AddNamespace("fnp", configx.DocumentElement.NamespaceURI)
                Dim nodesc As XmlNodeList = configx.SelectNodes("//fnp:TrustedId", nsmgrc)
                Dim response11c As Boolean = False
                Dim response14c As Boolean = False

                ' Only exact InnerText matches count, so a value with surrounding whitespace is
                ' missed. Either 11 or 14 alone is enough for True.
                For Each node As XmlNode In nodesc
                    If node.InnerText = "11" Then
                        response11c = True
                    End If
                    If node.InnerText = "14" Then
                        response14c = True
                    End If
                Next
                If response11c Or response14c Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If


        Catch excconf As Exception
            ' Errors are printed only, so callers cannot tell a failed check from a server that is
            ' simply not configured.
            Console.WriteLine(excconf.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds an activation request for ActivationID with hybrid=Hybrid and the customer vendor
    ''' fields. It offers the produced file for saving and warns if the request shows an
    ''' unconfigured server. On success it calls Api.SetCustomerData and returns True.
    ''' </summary>
    Public Function GenerateActivationRequest(ByVal ActivationID As String, ByVal Hybrid As Integer) As Boolean

        ' Cleanup Workfolder
        For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            ' Permanently deletes every .xml under WorkPath, subfolders included, so only this
            ' run's output exists afterwards. This loop is outside the Try, so a delete failure
            ' propagates to the caller instead of setting the status strings.
            My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Create command string for ServerCompTranUtil.exe
        Dim args As String = "-new " + """" + Path.Combine(Api.WorkPath, ActivationID + ".xml") + """" + " -activate " + ActivationID + " hybrid=" + Hybrid.ToString + " vendor{EndUserOrganization=" + """" + StripQuotes(CustomerData.CustomerDataEndUserOrganization) + """" + "} vendor{ProjectSegment=" + """" + Enums.CustomerDataProjectSegment(CustomerData.CustomerDataProjectSegment) + """" + "} vendor{ProjectType=" + """" + StripQuotes(CustomerData.CustomerDataProjectType) + """" + "} vendor{SalesContactEmail=" + """" + StripQuotes(CustomerData.CustomerDataSalesContactEmail) + """" + "} vendor{SalesContactName=" + """" + StripQuotes(CustomerData.CustomerDataSalesContactName) + """" + "} -yes"
        ' The full command line is written to Request.data before running. For ActivationID A1 and
        ' Hybrid 0, it begins -new "<WorkPath>\A1.xml" -activate A1 hybrid=0, followed by each
        ' vendor{Name="value"} pair and ends with -yes.
        Api.WriteDataToFile(args, "Request.data")

        ' Generate License Activation Request File to workfolder
        Try
            Dim ActivationProcess As New Process
            With ActivationProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            ActivationProcess.Start()

            Dim StdoutR As StreamReader = ActivationProcess.StandardOutput

            ' Reading to the end blocks until the tool closes its output. The exit code is never
            ' examined, so failure is detected only from the text.
            Dim Stdout As String = ActivationProcess.StandardOutput.ReadToEnd()

            ActivationProcess.WaitForExit()
            ActivationProcess.Close()
            ' Output such as "ERROR: ..." becomes the exception message, which the Catch below
            ' copies into Api.StringMessage.
            If Stdout.ToLower.Contains("error") Then
                Throw New Exception(Stdout)
            End If

            ' Save copy of exported file

            Dim SaveFile As New SaveFileDialog With {.AddExtension = True, .CheckPathExists = True, .DefaultExt = "xml", .AutoUpgradeEnabled = True, .OverwritePrompt = True, .Filter = "xml files (*.xml) | *.xml", .FilterIndex = 1, .FileName = ActivationID}
            ' If the dialog is cancelled, nothing is copied, the work file is deleted by the
            ' cleanup below, and the method still returns True.
            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Overwrite is permitted because OverwritePrompt has already asked the user.
                File.Copy(Path.Combine(Api.WorkPath, ActivationID + ".xml"), SaveFile.FileName, True)

                Try
                    ' FLEXLM-274 Liceserver had not been configured, process 14 reponse first (9.1.274)
                    Dim xmlfile3 As String = ""
                    ' The saved copy is read back rather than the work file, using
                    ' Encoding.Default.
                    Dim str3 As New StreamReader(SaveFile.FileName, System.Text.Encoding.Default)
                    xmlfile3 = str3.ReadToEnd()
                    str3.Close()
                    str3.Dispose()

                    ' This applies the same leading-text trim and TrustedId scan as IsConfigured,
                    ' but to the generated request.
                    If xmlfile3.Contains("<") And xmlfile3.Contains(">") Then
                        xmlfile3 = xmlfile3.Substring(xmlfile3.IndexOf("<"))

                        Dim xml3 As New XmlDocument
                        xml3.LoadXml(xmlfile3)
                        Dim nsmgr3 As New XmlNamespaceManager(xml3.NameTable)
                        nsmgr3.AddNamespace("fnp", xml3.DocumentElement.NamespaceURI)
                        Dim nodes3 As XmlNodeList = xml3.SelectNodes("//fnp:TrustedId", nsmgr3)
                        Dim response11 As Boolean = False
                        Dim response14 As Boolean = False

                        For Each node As XmlNode In nodes3
                            If node.InnerText = "11" Then
                                response11 = True
                            End If
                            If node.InnerText = "14" Then
                                response14 = True
                            End If
                        Next
                        ' When neither 11 nor 14 is present, the status strings tell the user to
                        ' activate this file first to configure trusted storage. Every activation
                        ' ID must then be repeated afterwards. The label is still set to the
                        ' success text below.
                        If Not response11 And Not response14 Then
                            Api.StringCaption = "Config request file processed"
                            Api.StringMessage = "The license server needs to be configured." + Environment.NewLine + Environment.NewLine + "Please proceed with the activation process for the file just generated in order to configure the trusted storage." + Environment.NewLine + Environment.NewLine + "After having configured the license server, continue the activation process for all desired activation ID's including the activation ID used for initial configuration."
                        End If
                    End If
                Catch excf As Exception
                    ' Parse problems are only logged; the request still counts as generated.
                    Console.WriteLine(excf.Message)
                End Try
            End If

            ' Cleanup workfolder
            For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
                ' The second cleanup removes the work copy, so the next command starts from an
                ' empty folder.
                My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next

            ' The label and SetCustomerData are reached only after the tool reported no error,
            ' whether or not the user saved the file.
            Api.StringLabel = "Request file generated"

            ' Update customer data

            Api.SetCustomerData()

            Return True

        Catch ex As Exception

            ' Any failure from process start to file copy lands here. It fills all three status
            ' strings and returns False, and the work folder is left uncleaned on this path.
            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error generating request"
            Api.StringMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Follows the GenerateActivationRequest flow for a repair of FulfillmentId, but without vendor
    ''' fields, the Request.data log, the TrustedId check or SetCustomerData.
    ''' </summary>
    Public Function GenerateRepairRequest(ByVal FulfillmentId As String) As Boolean

        ' Cleanup Workfolder
        For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            ' This cleanup is outside the Try, so a locked file raises to the caller.
            My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Create command string for ServerCompTranUtil.exe
        Dim args As String = "-new " + """" + Path.Combine(Api.WorkPath, FulfillmentId + ".xml") + """" + " -repair " + """" + FulfillmentId + """" + " -yes"
        ' For FulfillmentId F1, the arguments read -new "<WorkPath>\F1.xml" -repair "F1" -yes,
        ' with the ID quoted this time.
        Try
            Dim RepairProcess As New Process
            With RepairProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            RepairProcess.Start()

            Dim StdoutR As StreamReader = RepairProcess.StandardOutput
            ' Output is drained before waiting, as in the other commands.
            Dim Stdout As String = RepairProcess.StandardOutput.ReadToEnd()
            RepairProcess.WaitForExit()
            RepairProcess.Close()
            ' A case-insensitive "error" in the output fails the call through the Catch, which
            ' sets the status strings.
            If Stdout.ToLower.Contains("error") Then
                Throw New Exception(Stdout)
            End If

            ' Save copy of exported file

            Dim SaveFile As New SaveFileDialog With {.AddExtension = True, .CheckPathExists = True, .DefaultExt = "xml", .AutoUpgradeEnabled = True, .OverwritePrompt = True, .Filter = "xml files (*.xml) | *.xml", .FilterIndex = 1, .FileName = FulfillmentId}
            ' Cancelling the dialog skips the copy, and the generated file is then deleted, but
            ' True is still returned.
            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                File.Copy(Path.Combine(Api.WorkPath, FulfillmentId + ".xml"), SaveFile.FileName, True)

            End If

            ' Cleanup workfolder
            For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
                ' WorkPath is left with no .xml files after success.
                My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next

            Api.StringLabel = "Request file generated"

            Return True

        Catch ex As Exception

            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error generating request"
            Api.StringMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same as GenerateRepairRequest except that the tool is given -return, producing a return
    ''' request for FulfillmentID.
    ''' </summary>
    Public Function GenerateReturnRequest(ByVal FulfillmentID As String) As Boolean

        ' Cleanup Workfolder
        For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Create command string for ServerCompTranUtil.exe
        Dim args As String = "-new " + """" + Path.Combine(Api.WorkPath, FulfillmentID + ".xml") + """" + " -return " + """" + FulfillmentID + """" + " -yes"

        ' For FulfillmentID F1, the arguments read -new "<WorkPath>\F1.xml" -return "F1" -yes.
        Try
            Dim ReturnProcess As New Process
            With ReturnProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            ReturnProcess.Start()
            Dim StdoutR As StreamReader = ReturnProcess.StandardOutput
            Dim Stdout As String = ReturnProcess.StandardOutput.ReadToEnd()
            ReturnProcess.WaitForExit()
            ReturnProcess.Close()
            ' Failure is detected only by "error" in the output; the exit code is ignored.
            If Stdout.ToLower.Contains("error") Then
                Throw New Exception(Stdout)
            End If

            ' Save copy of exported file

            Dim SaveFile As New SaveFileDialog With {.AddExtension = True, .CheckPathExists = True, .DefaultExt = "xml", .AutoUpgradeEnabled = True, .OverwritePrompt = True, .Filter = "xml files (*.xml) | *.xml", .FilterIndex = 1, .FileName = FulfillmentID}
            ' The default file name is the fulfillment ID, and DefaultExt adds .xml.
            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                File.Copy(Path.Combine(Api.WorkPath, FulfillmentID + ".xml"), SaveFile.FileName, True)
            End If

            ' Cleanup workfolder
            For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
                ' Clears the work copy so a later request cannot pick up this file.
                My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next

            ' Status is set only on the success path; the Catch sets its own three strings.
            Api.StringLabel = "Request file generated"
            Return True

        Catch ex As Exception

            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error generating request"
            Api.StringMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Returns the raw -listRequests output for the caller to show or parse, without checking for
    ''' "error". On an exception it returns the exception message instead, so callers always get a
    ''' string and must check Api.StringLabel to spot failure.
    ''' </summary>
    Public Function ListRequests() As String

        ' Cleanup Workfolder
        For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            ' The work folder is cleared here too, although this command writes no output file.
            My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Create command string for ServerCompTranUtil.exe
        Dim args As String = "-listRequests"

        Try
            Dim ListRequestProcess As New Process
            With ListRequestProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            ListRequestProcess.Start()
            Dim StdoutR As StreamReader = ListRequestProcess.StandardOutput
            ' Output is returned whole, with no parsing.
            Dim STDOut As String = ListRequestProcess.StandardOutput.ReadToEnd()

            ListRequestProcess.WaitForExit()
            ListRequestProcess.Close()
            ' Close runs after WaitForExit, so the returned text is complete.
            Return STDOut

        Catch ex As Exception

            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error Cancelling request"
            Api.StringMessage = ex.Message
            ' The caption set here names cancelling, since it shares text with the cancel methods.
            Return ex.Message

        End Try

    End Function

    ''' <summary>
    ''' Sends -cancelRequest with SequenceNo; for 3, the arguments are -cancelRequest 3. On success
    ''' the label names that number.
    ''' </summary>
    Public Function CancelRequest(ByVal SequenceNo As Integer) As Boolean

        ' Cleanup Workfolder
        For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Create command string for ServerCompTranUtil.exe
        Dim args As String = "-cancelRequest " + SequenceNo.ToString

        Try
            Dim CancelRequestProcess As New Process
            With CancelRequestProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
                ' Standard error is also redirected here, because this command's failure text is
                ' checked on both streams.
                .RedirectStandardError = True
            End With

            CancelRequestProcess.Start()
            Dim StdoutR As StreamReader = CancelRequestProcess.StandardOutput
            Dim SSTDErr As StreamReader = CancelRequestProcess.StandardError

            Dim STDOut As String = CancelRequestProcess.StandardOutput.ReadToEnd()
            Dim STDErr As String = CancelRequestProcess.StandardError.ReadToEnd()
            CancelRequestProcess.WaitForExit()
            CancelRequestProcess.Close()
            ' Either stream containing "error" fails the call, and the message is stderr followed
            ' by stdout.
            If STDErr.ToLower.Contains("error") Or STDOut.ToLower.Contains("error") Then
                Throw New Exception(STDErr + STDOut)
            End If

            ' For SequenceNo 3, the label reads "request #3 cancelled".
            Api.StringLabel = "request #" + SequenceNo.ToString + " cancelled"

            Return True

        Catch ex As Exception

            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error Cancelling request"
            Api.StringMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same as CancelRequest but sends -cancelAll, with no sequence number.
    ''' </summary>
    Public Function CancelRequests() As Boolean

        ' Cleanup Workfolder
        For Each runFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            My.Computer.FileSystem.DeleteFile(runFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Create command string for ServerCompTranUtil.exe
        Dim args As String = "-cancelAll"

        Try
            Dim CancelRequestsProcess As New Process
            With CancelRequestsProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
                .RedirectStandardError = True
            End With

            CancelRequestsProcess.Start()
            Dim StdoutR As StreamReader = CancelRequestsProcess.StandardOutput
            Dim SSTDErr As StreamReader = CancelRequestsProcess.StandardError

            Dim STDOut As String = CancelRequestsProcess.StandardOutput.ReadToEnd()
            Dim STDErr As String = CancelRequestsProcess.StandardError.ReadToEnd()
            CancelRequestsProcess.WaitForExit()
            CancelRequestsProcess.Close()
            ' Both streams are searched case-insensitively, as in CancelRequest.
            If STDErr.ToLower.Contains("error") Or STDOut.ToLower.Contains("error") Then
                Throw New Exception(STDErr + STDOut)
            End If

            ' This label is set only when neither stream mentioned an error.
            Api.StringLabel = "All pending requests cancelled"

            Return True

        Catch ex As Exception

            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error Cancelling request"
            Api.StringMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Runs the tool with -process on the response file at FilePath. It then reads the same file to
    ''' pick the message: a SERVER_CONFIG response means only the server was configured and the
    ''' activation must be repeated.
    ''' </summary>
    Public Function ProcessRequestFile(ByVal FilePath As String) As Boolean

        ' Both existence checks are recorded only for the error message and do not stop the run.
        ' For example, a wrong path still starts the tool.
        Dim xmlFound As Boolean = File.Exists(FilePath)
        Dim app As Boolean = File.Exists(Path.Combine(Api.InstallDir, "servercomptranutil.exe"))

        Try
            Dim args As String = "-process " + """" + FilePath + """"

            Dim ProcessProcess As New Process
            With ProcessProcess.StartInfo
                .FileName = Path.Combine(Api.InstallDir, "servercomptranutil.exe")
                .Arguments = args
                .UseShellExecute = False
                .CreateNoWindow = True
                ' Only standard output is captured here; standard error is not redirected.
                .RedirectStandardOutput = True
            End With

            ProcessProcess.Start()
            Dim StdoutR As StreamReader = ProcessProcess.StandardOutput
            Dim Stdout As String = ProcessProcess.StandardOutput.ReadToEnd()
            'N.B. We need to wait for the process to finish otherwise we may be trying to access partially complete output
            ProcessProcess.WaitForExit()
            ProcessProcess.Close()
            ' Empty output counts as success; otherwise any case-insensitive "error" raises.
            If Stdout.Length > 0 Then
                If Stdout.ToLower.Contains("error") Then
                    Throw New Exception(Stdout)
                End If
            End If

            Dim xmlfile2 As String = ""
            ' The response is read again after processing; a read failure is swallowed and leaves
            ' xmlfile2 empty, which leads to the plain activation message.
            Try
                Dim str2 As New StreamReader(FilePath, System.Text.Encoding.Default)
                xmlfile2 = str2.ReadToEnd()
                str2.Close()
                str2.Dispose()
            Catch exct As Exception
            End Try

            ' This is a literal substring match, so the element must appear exactly as written,
            ' without a namespace prefix or inner whitespace.
            If xmlfile2.Contains("<ResponseType>SERVER_CONFIG</ResponseType>") Then 'Bring up the Server Configuration message
                Api.StringCaption = "Config response file processed"
                Api.StringMessage = "IMPORTANT INFORMATION!" + Environment.NewLine + Environment.NewLine + "The server config reponse file was processed successfully." + Environment.NewLine + Environment.NewLine + "Please repeat the complete process for this Activation ID in order to activate the license!" + Environment.NewLine + Environment.NewLine + "Read the help for further explanation regarding this message."
            Else
                Api.StringCaption = "Activation response file processed"
                Api.StringMessage = "The reponse file was processed successfully." + Environment.NewLine + Environment.NewLine + "Remember to restart the license server!"
            End If

            ' The label is the same for both response kinds; only the caption and message differ.
            Api.StringLabel = "Response file processed"

            Return True

        Catch ex As Exception

            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error processing file"
            ' The flags show, for example, "XML located: False" and "EXE located: True", telling a
            ' bad file path apart from a missing tool.
            Api.StringMessage = "Using: ServerCompTranUtil" + Environment.NewLine + "XML located: " + xmlFound.ToString + Environment.NewLine + "EXE located: " + app.ToString + Environment.NewLine + "Message: " + ex.Message
            Return False

        End Try

    End Function
End Class
