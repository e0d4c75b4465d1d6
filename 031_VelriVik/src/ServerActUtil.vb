' Drives a bundled command-line licensing tool to create offline activation, repair and return
' requests, to cancel returns and to process response files. The constructor must run first: it
' creates the work folder of the shared FlexeraApi instance and extracts the executable and its
' DLL there from embedded resources. Each operation builds an argument string and runs the tool
' hidden with standard output captured. For the generate and process calls, any output containing
' "error" counts as failure, and each generated request XML written in the work folder is offered
' to the user for saving. Outcomes come back as a Boolean plus StringLabel, StringCaption and
' StringMessage set on Api, and the work folder's XML files are cleared before and after each
' generation.
Option Explicit On

Imports System.IO
Imports System.Xml

''' <summary>
''' Class to generate offline license requests with ServerActUtil
''' </summary>
Public Class ServerActUtil

    ''' <summary>
    ''' Holds the instance passed to the constructor. FlexeraApi is a reference type (it is tested
    ''' with Is Nothing), so the status strings set here are seen by whoever holds the same
    ''' instance.
    ''' </summary>
    Private _Api As FlexeraApi
    Public ReadOnly Property Api() As FlexeraApi
        Get
            ' Creates a default instance only when none is held, so callers of Api never receive
            ' Nothing.
            If _Api Is Nothing Then _Api = New FlexeraApi
            Return _Api
        End Get
    End Property

    ''' <summary>
    ''' Creates a Flexera API File helper class and saves requried files
    ''' </summary>
    ''' <param name="Api">Instance of FlexeraApi class</param>
    Public Sub New(ByRef Api As FlexeraApi)

        ' Inside this constructor, Api refers to the parameter rather than the property. If
        ' Nothing is passed, the next Api.WorkPath call throws, and the exception surfaces as
        ' "Unable to write files".
        _Api = Api

        Try

            ' Every later call runs the executable from WorkPath, so the folder has to exist
            ' before the files are written into it.
            If Not System.IO.Directory.Exists(Api.WorkPath) Then System.IO.Directory.CreateDirectory(Api.WorkPath)

            ' The executable is written only when no file of that name exists yet. Any file
            ' already present is kept as it is and is never replaced by the resource bytes.
            If Not File.Exists(Path.Combine(Api.WorkPath, "serveractutil.exe")) Then

                Dim Res = My.Resources.serveractutil
                File.WriteAllBytes(Path.Combine(Api.WorkPath, "serveractutil.exe"), Res)

            End If

            ' The DLL follows the same rule as the executable: it is extracted only when missing.
            If Not File.Exists(Path.Combine(Api.WorkPath, "serveractutil_libFNP.dll")) Then

                Dim Res = My.Resources.serveractutil_libFNP
                File.WriteAllBytes(Path.Combine(Api.WorkPath, "serveractutil_libFNP.dll"), Res)

            End If

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' The original exception text goes only to the console. The caller receives a generic
            ' message instead.
            Throw New Exception("Unable to write files")
        End Try

    End Sub

    ''' <summary>
    ''' Serves to check configuration status
    ''' </summary>
    Public Function IsConfigured() As Boolean

        ' Any failure here, such as a missing executable, unparsable output or an absent
        ' RequestType node, is caught below and reported as False.
        Try

            Dim Proc = New Process
            With Proc.StartInfo
                .FileName = Path.Combine(Api.WorkPath, "serveractutil.exe")
                ' Without a -gen file path the tool's request XML is expected on standard output.
                ' That is why the output is captured and parsed below.
                .Arguments = "-served -gen"
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            Proc.Start()

            Dim Output As IO.StreamReader = Proc.StandardOutput
            Dim input As String = ""

            ' Lines are accumulated until Peek reports no further character. The process is then
            ' waited on and closed.
            While Output.Peek >= 0
                Dim nextLine As String = Output.ReadLine
                input += nextLine & Environment.NewLine
            End While

            Proc.WaitForExit()
            Proc.Close()

            ' Output with no angle brackets cannot hold XML, so the check returns False before any
            ' parsing is attempted.
            If Not input.Contains("<") Or Not input.Contains(">") Then Return False

            ' Text printed before the first "<" is dropped so that LoadXml receives only the
            ' markup. For example, "Info line\r\n<Req>…" becomes "<Req>…".
            input = input.Substring(input.IndexOf("<"))

            Dim File = New XmlDocument
            File.LoadXml(input)

            Dim manager As New XmlNamespaceManager(File.NameTable)
            ' Binds the prefix fnp to whatever namespace the root element uses. This lets the
            ' XPath below match RequestType however the tool qualifies it.
            manager.AddNamespace("fnp", File.DocumentElement.NamespaceURI)

            ' True only when the node's text is exactly "ACTIVATION". A missing node makes
            ' InnerText throw, and the Catch turns that into False.
            If Not File.SelectSingleNode("//fnp:RequestType", manager).InnerText = "ACTIVATION" Then Return False

            Return True

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Generates an activation request
    ''' </summary>
    ''' <param name="ActivationID">Blade activation ID</param>
    ''' <param name="Hybrid">Hybrid value</param>
    Public Function GenerateActivationRequest(ByVal ActivationID As String, ByVal Hybrid As Integer) As Boolean

        'Delete all xml files from temp dir
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            ' Clears every .xml under the work folder, subfolders included. After the tool runs,
            ' only the file it just generated remains there to be copied.
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Builds the full command line. For ID ABC-1 and Hybrid 0 it starts with -served
        ' -activationID "ABC-1" -hybrid 0 -gen "<WorkPath>\ABC-1.xml". The customer fields follow
        ' as -vendordata name/value pairs. HtmlEncode turns quotes into &quot;, so those values
        ' cannot end their quoted argument early. The e-mail field is backslash-escaped by
        ' EscapeArg instead.
        Dim StrArgs As String = "-served -activationID " & Chr(34) & EscapeArg(ActivationID) & Chr(34) & " -hybrid " & Hybrid.ToString & " -gen " & Chr(34) & Path.Combine(Api.WorkPath, ActivationID & ".xml") & Chr(34) & _
                " -vendordata EndUserOrganization " & Chr(34) & System.Web.HttpUtility.HtmlEncode(VelriVik.CustomerData.CustomerDataEndUserOrganization) & Chr(34) & _
                " -vendordata SalesContactName " & Chr(34) & System.Web.HttpUtility.HtmlEncode(VelriVik.CustomerData.CustomerDataSalesContactName) & Chr(34) & _
                " -vendordata SalesContactEmail " & Chr(34) & EscapeArg(VelriVik.CustomerData.CustomerDataSalesContactEmail) & Chr(34) & _
                " -vendordata ProjectSegment " & Chr(34) & System.Web.HttpUtility.HtmlEncode(VelriVik.Enums.CustomerDataProjectSegment(VelriVik.CustomerData.CustomerDataProjectSegment)) & Chr(34) & _
                " -vendordata ProjectType " & Chr(34) & System.Web.HttpUtility.HtmlEncode(VelriVik.CustomerData.CustomerDataProjectType) & Chr(34)
        ' The argument string is written to Request.data through Api before the tool runs, so it
        ' is recorded even if the run fails.
        Api.WriteDataToFile(StrArgs, "Request.data")

        Try

            Dim Proc = New Process
            With Proc.StartInfo
                .FileName = Path.Combine(Api.WorkPath, "serveractutil.exe")
                .Arguments = StrArgs
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            Proc.Start()

            Dim Output As IO.StreamReader = Proc.StandardOutput

            ' ReadToEnd blocks until the tool closes its output. That matters because WaitForExit
            ' follows it, and the order lets the full output be collected before waiting.
            Dim Input As String = Proc.StandardOutput.ReadToEnd()

            Proc.WaitForExit()
            Proc.Close()

            ' The check is case-insensitive and matches "error" anywhere in the output. The whole
            ' output becomes the exception message, which the outer Catch copies into
            ' StringMessage.
            If Input.ToLower.Contains("error") Then Throw New Exception(Input)

            Dim SaveFile As New SaveFileDialog
            SaveFile.AddExtension = True
            SaveFile.CheckPathExists = True
            SaveFile.DefaultExt = "xml"
            SaveFile.AutoUpgradeEnabled = True
            SaveFile.OverwritePrompt = True
            SaveFile.Filter = "xml files (*.xml) | *.xml"
            SaveFile.FilterIndex = 1
            ' With DefaultExt "xml" and AddExtension set, the suggested name ABC-1 is saved as
            ' ABC-1.xml.
            SaveFile.FileName = ActivationID

            ' If the dialog is cancelled, nothing is copied. The temporary XML is still deleted
            ' and the method still returns True.
            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Overwrite is allowed here because OverwritePrompt has already asked the user
                ' about any existing target.
                File.Copy(Path.Combine(Api.WorkPath, ActivationID & ".xml"), SaveFile.FileName, True)

                Try
                    Dim FileText As String = ""
                    ' Encoding.Default is the system's default encoding. The copy is read back
                    ' only to search it for a marker element.
                    Dim srFile As StreamReader = New StreamReader(SaveFile.FileName, System.Text.Encoding.Default)
                    FileText = srFile.ReadToEnd()
                    srFile.Close()
                    srFile.Dispose()

                    ' A request without <TrustedHostInformation> makes this method set a notice
                    ' that the server must be configured first. When the marker is present,
                    ' StringCaption and StringMessage keep whatever values they already had.
                    If Not FileText.Contains("<TrustedHostInformation>") Then
                        Api.StringCaption = "Config request file processed"
                        Api.StringMessage = "The license server needs to be configured." & Environment.NewLine & Environment.NewLine & _
                        "Please proceed with the activation process for the file just generated in order to configure the trusted storage." & Environment.NewLine & Environment.NewLine & _
                        "After having configured the license server, continue the activation process for all desired activation ID's including the activation ID used for initial configuration."
                    End If
                Catch ex As Exception
                    ' A failed read-back is only logged. Because the check sits inside this Try,
                    ' no configuration notice is set in that case.
                    Console.WriteLine(ex.Message)
                End Try

            End If

            'Delete all xml files from temp dir
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
                ' Deletes the generated XML and any other .xml once the user's copy is made, so
                ' nothing stays in the work folder between runs.
                My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next

            Api.StringLabel = "Request file generated"

            'Store data for next time
            Api.SetCustomerData()

            Return True

        Catch ex As Exception
            ' Any failure, including the tool's "error" output, is reported through the three
            ' status strings and a False return rather than rethrown.
            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error generating request"
            Api.StringMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Generates a repair request
    ''' </summary>
    ''' <param name="FulfillmentId">Blade fullfilment ID</param>
    Public Function GenerateRepairRequest(ByVal FulfillmentId As String) As Boolean

        'Delete all xml files from temp dir
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            ' Clears old XML so the only file present after the tool runs is the one for this
            ' fulfillment ID.
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Produces -repair "<ID>" -gen "<WorkPath>\<ID>.xml". EscapeArg is applied only to the
        ' quoted ID argument.
        Dim StrArgs As String = "-repair " & Chr(34) & EscapeArg(FulfillmentId) & Chr(34) & " -gen " & Chr(34) & Path.Combine(Api.WorkPath, FulfillmentId & ".xml") & Chr(34)

        Try

            Dim Proc = New Process
            With Proc.StartInfo
                .FileName = Path.Combine(Api.WorkPath, "serveractutil.exe")
                .Arguments = StrArgs
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            Proc.Start()

            Dim Output As IO.StreamReader = Proc.StandardOutput

            Dim Input As String = Proc.StandardOutput.ReadToEnd()

            Proc.WaitForExit()
            Proc.Close()

            ' Uses the same failure rule as activation: "error" in any letter case anywhere in the
            ' output.
            If Input.ToLower.Contains("error") Then Throw New Exception(Input)

            Dim SaveFile As New SaveFileDialog
            SaveFile.AddExtension = True
            SaveFile.CheckPathExists = True
            SaveFile.DefaultExt = "xml"
            SaveFile.AutoUpgradeEnabled = True
            SaveFile.OverwritePrompt = True
            SaveFile.Filter = "xml files (*.xml) | *.xml"
            SaveFile.FilterIndex = 1
            SaveFile.FileName = FulfillmentId

            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                File.Copy(Path.Combine(Api.WorkPath, FulfillmentId & ".xml"), SaveFile.FileName, True)

                ' FileText is declared outside the inner Try. If reading fails, it stays empty, so
                ' the configuration notice below is still set, unlike the activation path.
                Dim FileText As String = ""
                Try
                    Dim srFile As StreamReader = New StreamReader(SaveFile.FileName, System.Text.Encoding.Default)
                    FileText = srFile.ReadToEnd()
                    srFile.Close()
                    srFile.Dispose()

                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try

                ' Checks for the same marker element as activation requests.
                If Not FileText.Contains("<TrustedHostInformation>") Then
                    Api.StringCaption = "Config request file processed"
                    Api.StringMessage = "The license server needs to be configured." & Environment.NewLine & Environment.NewLine & _
                    "Please proceed with the activation process for the file just generated in order to configure the trusted storage." & Environment.NewLine & Environment.NewLine & _
                    "After having configured the license server, continue the activation process for all desired activation ID's including the activation ID used for initial configuration."

                End If

            End If

            'Delete all xml files from temp dir
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
                My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next

            ' Unlike activation, the repair path stores no customer data.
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
    ''' Generates a return request
    ''' </summary>
    ''' <param name="FulfillmentID">Fulfillment ID</param>
    Public Function GenerateReturnRequest(ByVal FulfillmentID As String) As Boolean

        'Delete all xml files from temp dir
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Produces -return "<ID>" -gen "<WorkPath>\<ID>.xml". The flow after this line matches the
        ' repair request.
        Dim StrArgs As String = "-return " & Chr(34) & EscapeArg(FulfillmentID) & Chr(34) & " -gen " & Chr(34) & Path.Combine(Api.WorkPath, FulfillmentID & ".xml") & Chr(34)

        Try

            Dim Proc = New Process
            With Proc.StartInfo
                .FileName = Path.Combine(Api.WorkPath, "serveractutil.exe")
                .Arguments = StrArgs
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            Proc.Start()

            Dim Output As IO.StreamReader = Proc.StandardOutput

            Dim Input As String = Proc.StandardOutput.ReadToEnd()

            Proc.WaitForExit()
            Proc.Close()

            If Input.ToLower.Contains("error") Then Throw New Exception(Input)

            Dim SaveFile As New SaveFileDialog
            SaveFile.AddExtension = True
            SaveFile.CheckPathExists = True
            SaveFile.DefaultExt = "xml"
            SaveFile.AutoUpgradeEnabled = True
            SaveFile.OverwritePrompt = True
            SaveFile.Filter = "xml files (*.xml) | *.xml"
            SaveFile.FilterIndex = 1

            SaveFile.FileName = FulfillmentID

            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' Copies the generated return request to the user's chosen path, replacing any
                ' existing file there.
                File.Copy(Path.Combine(Api.WorkPath, FulfillmentID & ".xml"), SaveFile.FileName, True)

                Dim FileText As String = ""
                Try
                    Dim srFile As StreamReader = New StreamReader(SaveFile.FileName, System.Text.Encoding.Default)
                    FileText = srFile.ReadToEnd()
                    srFile.Close()
                    srFile.Dispose()

                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try

                ' An unreadable copy leaves FileText empty, which also triggers the configuration
                ' notice.
                If Not FileText.Contains("<TrustedHostInformation>") Then
                    Api.StringCaption = "Config request file processed"
                    Api.StringMessage = "The license server needs to be configured." & Environment.NewLine & Environment.NewLine & _
                    "Please proceed with the activation process for the file just generated in order to configure the trusted storage." & Environment.NewLine & Environment.NewLine & _
                    "After having configured the license server, continue the activation process for all desired activation ID's including the activation ID used for initial configuration."

                End If

            End If

            'Delete all xml files from temp dir
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
                My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Next

            ' The label is set even when the save dialog was cancelled.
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
    ''' Generates a cancel return request
    ''' </summary>
    ''' <param name="FulfillmentID">Fulfillment ID</param>
    Public Function CancelReturnRequest(ByVal FulfillmentID As String) As Boolean

        'Delete all xml files from temp dir
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(Api.WorkPath, FileIO.SearchOption.SearchAllSubDirectories, "*.xml")
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        ' Produces -return "<ID>" -cancel. No -gen path is given, so no XML file is produced and
        ' the save step is skipped.
        Dim StrArgs As String = "-return " & Chr(34) & EscapeArg(FulfillmentID) & Chr(34) & " -cancel"

        Try

            Dim Proc = New Process
            With Proc.StartInfo
                .FileName = Path.Combine(Api.WorkPath, "serveractutil.exe")
                .Arguments = StrArgs
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardInput = False
                .RedirectStandardOutput = True
            End With

            Proc.Start()

            Dim Output As IO.StreamReader = Proc.StandardOutput

            ' The output is read so the tool can finish writing, but it is never inspected. Only a
            ' failure to start the process leads to False.
            Dim Input As String = Proc.StandardOutput.ReadToEnd()

            Proc.WaitForExit()
            Proc.Close()

            ' Success leaves StringLabel, StringCaption and StringMessage untouched.
            Return True

        Catch ex As Exception
            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error Cancelling request"
            Api.StringMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Processes response file
    ''' </summary>
    ''' <param name="FilePath">Response file</param>
    Public Function ProcessRequestFile(ByVal FilePath As String) As Boolean

        ' Both existence flags are taken before the Try so the error message below can report
        ' them. This helps tell a missing response file apart from a missing executable.
        Dim XMLFileExist = IO.File.Exists(FilePath)
        Dim SruExists = File.Exists(Path.Combine(Api.WorkPath, "serveractutil.exe"))

        Try

            ' FilePath is quoted but not passed through EscapeArg.
            Dim StrArgs As String = "-process " & Chr(34) & FilePath & Chr(34)

            Dim Proc = New Process
            With Proc.StartInfo
                .FileName = Path.Combine(Api.WorkPath, "serveractutil.exe")
                .Arguments = StrArgs
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardOutput = True
            End With

            Proc.Start()

            Dim Output As IO.StreamReader = Proc.StandardOutput

            Dim Input As String = Proc.StandardOutput.ReadToEnd()

            Proc.WaitForExit()
            Proc.Close()

            ' Output is inspected only when there is some. Empty output counts as success.
            If Input.Length > 0 Then

                If Input.ToLower.Contains("error") Then Throw New Exception(Input)

            End If

            Dim FileText As String = ""
            Try
                ' Errors while reading the response file are swallowed. FileText then stays empty,
                ' and the activation message below is chosen.
                Dim srFile As StreamReader = New StreamReader(FilePath, System.Text.Encoding.Default)
                FileText = srFile.ReadToEnd()
                srFile.Close()
                srFile.Dispose()

            Catch ex As Exception
            End Try

            ' Only the exact text <ResponseType>SERVER_CONFIG</ResponseType> selects the
            ' configuration message. Any other response, including differently spaced markup, is
            ' treated as an activation response.
            If FileText.Contains("<ResponseType>SERVER_CONFIG</ResponseType>") Then
                Api.StringCaption = "Config response file processed"
                Api.StringMessage = "IMPORTANT INFORMATION!" & Environment.NewLine & Environment.NewLine & _
                        "The server config reponse file was processed successfully." & Environment.NewLine & Environment.NewLine & _
                    "Please repeat the complete process for this Activation ID in order to activate the license!" & Environment.NewLine & Environment.NewLine & _
                    "Read the help for further explanation regarding this message."
            Else
                Api.StringCaption = "Activation response file processed"
                Api.StringMessage = "The reponse file was processed successfully." & Environment.NewLine & Environment.NewLine & _
                        "Remember to restart the license server!"
            End If

            Api.StringLabel = "Response file processed"

            Return True

        Catch ex As Exception
            Api.StringLabel = "Something went wrong"
            Api.StringCaption = "Error processing file"
            ' The message combines both existence flags with the exception text. For example, "XML
            ' located: False" points to a bad path rather than a tool error.
            Api.StringMessage = "Using: ServerActUtil" & Environment.NewLine & _
                "XML located: " & XMLFileExist.ToString & Environment.NewLine & _
            "EXE located: " & SruExists.ToString & Environment.NewLine & _
            "Message: " & ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Escapes a value for use inside a quoted command line argument
    ''' </summary>
    ''' <param name="Value">Value to escape</param>
    Private Shared Function EscapeArg(ByVal Value As String) As String

        ' Nothing or an empty value yields an empty string, so the caller's quotes enclose an
        ' empty argument.
        If String.IsNullOrEmpty(Value) Then Return ""

        ' Each double quote is backslash-escaped, and any backslashes directly before it are
        ' doubled first. For example, a"b becomes a\"b, and a\"b becomes a\\\"b. This keeps the
        ' quote literal under the usual Windows argument-splitting rules.
        Dim Result As String = System.Text.RegularExpressions.Regex.Replace(Value, "(\\*)""", "$1$1\""")
        ' Trailing backslashes are doubled so they cannot escape the closing quote added by the
        ' caller. For example, C:\dir\ becomes C:\dir\\.
        Return System.Text.RegularExpressions.Regex.Replace(Result, "(\\+)$", "$1$1")

    End Function

End Class
