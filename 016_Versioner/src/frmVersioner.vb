' Lets the user pick a TGML file, remembers its path in the current user's registry, and lists the
' file's components in a list view grouped by their ComponentName metadata. Load must run first,
' because it prepares the registry key and path that browsing later reads and writes. The browse
' handler stores the chosen path and then calls the reader. The reader rebuilds the list each
' time: each new name gets a header row with count 1, and each repeat raises that count and adds
' an indented row under the group.
Imports System.Xml

Public Class frmVersioner
    Private RegistryEntry As String = "Software\ExampleCo\Control Suite\Versioner"
    Private m_TGMLFileName As String

    Private Sub Me_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Creating the key first means GetValue finds the key and returns the "" default rather
        ' than Nothing.
        My.Computer.Registry.CurrentUser.CreateSubKey(RegistryEntry).Close()
        ' Registry.GetValue and SetValue need the full hive-prefixed path, which is built here
        ' once.
        RegistryEntry = "HKEY_CURRENT_USER\" & RegistryEntry
        m_TGMLFileName = My.Computer.Registry.GetValue(RegistryEntry, "TGMLFileName", "")
        Me.Show()
    End Sub

    Private Sub cmdBrowse_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        With ofd
            .FileName = m_TGMLFileName
            .Filter = "TGML|*.TGML|All Files|*.*"
            ' On Cancel or an empty name, Yes ends the whole application and No returns without
            ' reading, keeping the previous path.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel OrElse Len(.FileName) = 0 Then
                If MsgBox("No file was selected.  Are you giving up?", MsgBoxStyle.YesNo) = vbYes Then
                    End
                Else
                    Exit Sub
                End If
            Else
                m_TGMLFileName = .FileName
                My.Computer.Registry.SetValue(RegistryEntry, "TGMLFileName", m_TGMLFileName)
            End If
            Me.Update()
        End With

        TGMLRead()
    End Sub
    Private Sub TGMLRead()
        ' The Collection holds each name that already has a header row, keyed by that name, so
        ' Contains can test it and Add never sees a duplicate key.
        lvw.Items.Clear()
        Dim c As New Collection

        Try
            Using tgmlReader As New XmlTextReader(m_TGMLFileName)
            tgmlReader.WhitespaceHandling = WhitespaceHandling.None
            tgmlReader.XmlResolver = Nothing
            Dim tgml As New XmlDocument
            tgml.Load(tgmlReader)

            ' The absolute path only matches a root element named Tgml, so any other root gives an
            ' empty list.
            For Each tg As XmlNode In tgml.DocumentElement.SelectNodes("/Tgml")
                For Each comp As XmlNode In tg.SelectNodes("Component")

                    ' A missing Name attribute throws here, which the handler at the end reports.
                    Dim ComponentName As String = comp.Attributes("Name").Value

                    Dim ComponentCurrentName, ComponentVersion As String
                    For Each md As XmlNode In comp.SelectNodes("Metadata")
                        Debug.Assert(md.Attributes.Count = 2)
                        Dim mdName As String = md.Attributes("Name").Value
                        Dim mdValue As String = md.Attributes("Value").Value
                        If mdName = "ComponentName" Then
                            ComponentCurrentName = mdValue
                        ElseIf mdName = "Version" Then
                            ComponentVersion = mdValue
                        Else
                            Debug.Assert(False, "Invalid Metadata name - " & mdName)
                        End If
                    Next

                    Debug.Assert(Not ComponentCurrentName Is Nothing)
                    Debug.Assert(Not ComponentVersion Is Nothing)

                    If Not c.Contains(ComponentCurrentName) Then
                        lvw.Items.Add(ComponentCurrentName).SubItems.AddRange(
                                               {"1", ComponentName, ComponentVersion})
                        c.Add(ComponentCurrentName, ComponentCurrentName)

                    Else
                        'find the component
                        Dim lviFound As ListViewItem = Nothing
                        For Each lvi As ListViewItem In lvw.Items
                            If lvi.Text = ComponentCurrentName Then
                                lviFound = lvi
                                Exit For
                            End If
                        Next

                        Debug.Assert(Not lviFound Is Nothing)
                        ' VB converts the text: "1" + 1 gives 2, stored back as "2".
                        lviFound.SubItems(ch_Count.Index).Text = lviFound.SubItems(ch_Count.Index).Text + 1

                        'put a blank line before the component
                        Dim indx As Integer

                        ' Scans past the group's blank-text rows to the next header; with header
                        ' at 0 and blanks at 1 and 2, indx stops at 3, and if no header follows,
                        ' indx ends at Count and the row is appended.
                        For indx = lviFound.Index + 1 To lvw.Items.Count - 1
                            If lvw.Items(indx).Text <> "" Then
                                Exit For
                            End If
                        Next
                        ' Rows with empty text are never matched by the header search above.
                        Dim lviNew As ListViewItem = lvw.Items.Insert(indx, "")
                        lviNew.SubItems.AddRange(
                                       {"", ComponentName, ComponentVersion})
                    End If
                Next
            Next
            tgmlReader.Close()
            End Using

        Catch ex As Exception
            ' Rows added before the error stay in the list.
            MessageBox.Show("Error in TGMLRead" & vbCrLf & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
