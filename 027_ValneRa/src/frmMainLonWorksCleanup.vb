Option Compare Text
Option Explicit On
Option Strict On

Imports System.IO
Imports Microsoft.VisualBasic.FileSystem


Public Class frmMainLonWorksCleanup

    Dim RegistryEntry As String = "Software\ExampleVendor\Control Suite\ValneRa"
    Dim m_RptFileName As String

    Dim m_VELNORELReport() As String


    Private Sub Me_Load(ByVal s As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Create (Find) The App Certificate Registry Key
        My.Computer.Registry.LocalMachine.CreateSubKey(RegistryEntry).Close()
        ' Prefixed only after CreateSubKey because that call takes a path relative to
        ' LocalMachine, while GetValue and SetValue need the full key name including the hive.
        RegistryEntry = "HKEY_LOCAL_MACHINE\" & RegistryEntry


        ' The key was created just above, so a missing value yields the "" default and the first
        ' browse opens with no file preselected.
        Dim RPTFileName As String = CType(My.Computer.Registry.GetValue(RegistryEntry, "RPTFileName", ""), String)
        m_RptFileName = RPTFileName

        Me.Show()
    End Sub

    Private Sub cmdBrowse_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        With ofd
            .FileName = m_RptFileName
            .Filter = "CSV|*.CSV|All Files|*.*"
            If (.ShowDialog <> Windows.Forms.DialogResult.Cancel) AndAlso (Len(.FileName) <> 0) Then
                m_RptFileName = .FileName
                'Save Last File Used in the RegistryEntry
                My.Computer.Registry.SetValue(RegistryEntry, "RPTFileName", m_RptFileName)
            Else
                ' Answering Yes ends the whole application, not just this dialog.
                If MsgBox("No file was selected.  Are you giving up?", vbYesNo) = vbYes Then
                    End
                Else
                    Exit Sub
                End If
            End If
            Me.Update()
        End With

        Dim FPointer As StreamReader
        Dim line As String
        Dim elements() As String
        Dim firstElement As String
        Dim cnt, ClassId_ID, ObjectPath_ID, Name_ID, AppDeviceName_ID, Path_ID As Integer


        FPointer = My.Computer.FileSystem.OpenTextFileReader(m_RptFileName)
        cmdBrowse.Text = "Reading VELNOREL Report"
        cmdBrowse.Enabled = False


        'read file into array
        ReDim m_VELNORELReport(2000000)

        'Set Column Header Constants
        Name_ID = -1
        AppDeviceName_ID = -1
        ObjectPath_ID = -1
        ClassId_ID = -1
        Path_ID = -1

        ' Slot 0 is never filled; rows start at index 1, which the save loop relies on.
        cnt = 0

        Try
        Do Until FPointer.EndOfStream

            'Read a line & trim leading & trailing blanks
            line = Trim(FPointer.ReadLine)

            'Only continue processing if line is not empty
            If line.Length = 0 Then
                Continue Do
            End If

            'Break line up into separate entries.
            elements = Split(line, ",", -1, CompareMethod.Text)

            ' Fields are split on every comma, so quoting is not recognised.
            firstElement = elements(0)

            'process based on Line Head
            Select Case firstElement
                ' With Option Compare Text this, the column-name tests and the Like patterns below
                ' are case-insensitive.
                Case "H"
                    Name_ID = -1
                    AppDeviceName_ID = -1
                    ObjectPath_ID = -1
                    ClassId_ID = -1
                    Path_ID = -1


                    'Loop over each of the columns determining the name the column contains
                    'and then set the Column array index to that value.
                    For col As Integer = 0 To elements.Length - 1
                        ' If we have encountered the Name Column always store this 
                        ' new value over the one stored earlier as we want to use 
                        ' the right most one as that is the Point (or Class if 
                        ' coming across a Class)
                        If elements(col) = "Name" Then         ' This is a Point Name
                            Name_ID = col
                        ElseIf elements(col) = "AppDeviceName" Then      ' This is the Device Name
                            AppDeviceName_ID = col
                        ElseIf elements(col) = "(ObjectPath)" Then
                            ObjectPath_ID = col
                        ElseIf elements(col) = "ClassID" Then
                            ClassId_ID = col
                        ElseIf elements(col) = "Path" Then
                            Path_ID = col
                        End If
                    Next

                    'Debug it - break if don't have all of these column headers
                    If ClassId_ID < 0 Then
                        Debug.Assert(False) ' Did not find a column name of ClassID (NOT FOUND)
                    End If
                    If ObjectPath_ID < 0 Then
                        Debug.Assert(False) ' Did not find a column name of ObjectPath (NOT FOUND)
                    End If
                    If Name_ID < 0 Then
                        Debug.Assert(False) ' Did not find a column name of Name of point (NOT FOUND)
                    End If

                    'If line 2 = "H," then remove that line as the column header will be
                    'Different than the others (more positions for column headings then data)
                    If Strings.Left(m_VELNORELReport(cnt), 2) = "H," Then
                        ' Two headers in a row means the earlier one had no object rows, so the
                        ' new header overwrites it.
                        cnt = cnt - 1
                    End If

                    ' Header is rewritten to the same six-column order that the O row is built in
                    ' below.
                    line = "H,ClassID,Name,Path,AppDeviceName,(ObjectPath)"

                Case "O"
                    ' O rows need an earlier H row holding ClassID, (ObjectPath) and Name;
                    ' otherwise the index is -1 and this throws.
                    Dim ObjectPath As String = elements(ObjectPath_ID)

                    'Skip these
                    If ObjectPath Like "*.DeviceTemplate*" Then Continue Do
                    If ObjectPath Like "*.Channel-*" Then Continue Do
                    If ObjectPath Like "*.Connections.*" Then Continue Do
                    ' Unlike the other patterns, this one matches only at the end of the path.
                    If ObjectPath Like "*.PrincipalNV" Then Continue Do


                    Dim ClassId As String = elements(ClassId_ID)
                    Dim PointName As String = elements(Name_ID)

                    'Put the AppDeviceName in if it is available like OA.MODEL.VLV
                    Dim Path As String = ""
                    If Path_ID >= 0 Then Path = elements(Path_ID)
                    Dim AppDeviceName As String = ""
                    If AppDeviceName_ID >= 0 Then AppDeviceName = elements(AppDeviceName_ID)


                    'Create VELNOREL line.
                    line = "O," & ClassId & "," & PointName & "," & Path & "," & AppDeviceName & "," & ObjectPath
                ' Rows that are neither H nor O are kept unchanged.
                Case Else
            End Select

            cnt = cnt + 1
            ' The array holds at most 2,000,000 kept rows; one more throws.
            m_VELNORELReport(cnt) = line

        Loop
        Finally
            FPointer.Close()
            cmdBrowse.Text = "Browse for VELNOREL Report"
            cmdBrowse.Enabled = True
        End Try

        'If last line is a H, then remove it
        If Strings.Left(m_VELNORELReport(cnt), 2) = "H," Then
            ' A trailing header with no object rows is dropped.
            cnt = cnt - 1
        End If

        ' With no kept rows cnt is 0, leaving only the empty slot 0, so saving writes nothing.
        ReDim Preserve m_VELNORELReport(cnt)

        cmdSaveDBDump.Enabled = True

    End Sub

    'Write the scripbed Report out to a file
    Private Sub cmdSaveDBDump_Click(ByVal s As System.Object, _
                                    ByVal e As System.EventArgs) Handles cmdSaveDBDump.Click
        Dim strOutFilename As String

Dlg:
        'Prompt for the DBDump directory
        Dim strFilename As String

        With sfd
            .Title = "Save the modified DBDump files"

            ' The source report is offered as the target name.
            .FileName = m_RptFileName

            'Only prompt to open the DBDump.csv file
            .Filter = "csv|*.csv|All Files|*.*"
            If (.ShowDialog <> Windows.Forms.DialogResult.Cancel) AndAlso (Len(.FileName) <> 0) Then
                strFilename = .FileName
            Else
                Exit Sub
            End If
        End With


        strOutFilename = strFilename

        If My.Computer.FileSystem.FileExists(strOutFilename) Then
            If (GetAttr(strOutFilename) And vbReadOnly) <> 0 Then
                ' vbYesNo Or vbOKCancel is 4 Or 1 = 5, the Retry/Cancel button set, so only Cancel
                ' is tested and anything else reopens the dialog.
                If MsgBox(strOutFilename & vbCrLf & "is a write protected file.  You cannot save to it.", _
                          vbYesNo Or vbQuestion Or vbCritical Or vbOKCancel, "Error - ReadOnly file") = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
                GoTo Dlg
            End If
        End If

        cmdSaveDBDump.Text = "Saving Scrubbed File"

OpenDBDumpFiles:
        Dim OutFile As StreamWriter
        Try
            OutFile = New StreamWriter(strOutFilename)
        Catch ex As Exception
            Dim ErrorMessage As String = "Error attempting to write to " & vbCrLf _
            & strOutFilename & vbCrLf & vbCrLf & ex.Message
            If MsgBox(ErrorMessage, vbYesNo Or vbQuestion Or vbCritical Or vbOKCancel, "Error - DBDump output file") = MsgBoxResult.Cancel Then
                End
            End If
            ' Retries until the user cancels, and Cancel ends the application.
            GoTo OpenDBDumpFiles
        End Try

        cmdSaveDBDump.Text = "Save Scrubbed File"

        Dim cnt As Integer = 0

        Dim PreviousLineHadValue As Boolean = False

        For cnt1 As Integer = 1 To m_VELNORELReport.GetUpperBound(0)

            Dim line As String = m_VELNORELReport(cnt1)

            ' Each header gets a blank line before and after it, except that nothing precedes the
            ' first line written.
            If Strings.Left(line, 2) = "H," Then
                If PreviousLineHadValue Then OutFile.WriteLine()
                cnt = cnt + 1
            End If

            PreviousLineHadValue = (cnt > -999)
            If PreviousLineHadValue Then OutFile.WriteLine(line)
            cnt = cnt + 1
            If Strings.Left(line, 2) = "H," Then
                If PreviousLineHadValue Then OutFile.WriteLine()
                cnt = cnt + 1
            End If

        Next

        OutFile.Close()

    End Sub


End Class
