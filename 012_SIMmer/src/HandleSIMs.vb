''' <summary>
''' Asks for a target file in a save dialog, prefilled with the path last kept in the registry, and
''' refuses read-only files. It then writes an ObjectSet root holding a "SIM Points" folder and
''' passes the writer to each SIM's WriteAsXML, which nests that SIM's own folder inside.
''' </summary>
Module HandleSIMs

    Friend Sub ExportSNVTXML(ByVal SIMs As SIM())

        Dim XMLFileName As String = My.Computer.Registry.GetValue(FrmMainSIMmer.RegistryEntry, "XMLFileName", "")

        With FrmMainSIMmer.sfdExportXML
            ' A remembered path is reused only while that file still exists; otherwise the name
            ' box shows an instruction text.
            If My.Computer.FileSystem.FileExists(XMLFileName) Then
                .FileName = XMLFileName
            Else
                .FileName = "Enter file name for saving the XML file."
            End If
            .Filter = "xml|*.xml|All Files|*.*"
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            XMLFileName = .FileName

        End With

        If My.Computer.FileSystem.FileExists(XMLFileName) Then
            If (GetAttr(XMLFileName) And FileAttribute.ReadOnly) Then
                MsgBox(XMLFileName & vbCrLf & "is a write protected file.  you cannot save to it.", MsgBoxStyle.Exclamation, "error - readonly file")
                Exit Sub
            End If
        End If


        ' The path is stored before writing, so it is remembered even if the write then fails.
        My.Computer.Registry.SetValue(FrmMainSIMmer.RegistryEntry, "XMLFileName", XMLFileName)

        Dim TW As New Xml.XmlTextWriter(XMLFileName, New System.Text.UTF8Encoding())
        With TW
            .Formatting = System.Xml.Formatting.Indented
            .Indentation = 3
            .WriteStartDocument()
            .WriteStartElement("ObjectSet")
            .WriteAttributeString("ExportMode", "Special")
            .WriteAttributeString("Version", "0.1")
            .WriteAttributeString("Note", "TypesFirst")
            .WriteStartElement("ExportedObjects")
            .WriteStartElement("OI")
            .WriteAttributeString("NAME", "SIM Points")
            .WriteAttributeString("TYPE", "system.base.Folder")

            Dim SIMProps As Boolean = False

            For Each SIM As SIM In SIMs
                ' SIM arrays from ReadRPT keep unused trailing slots as Nothing; the first Nothing
                ' ends the export, so no SIM after it is written.
                If IsNothing(SIM) Then
                    Exit For
                End If
                SIM.WriteAsXML(TW)
            Next
            .WriteEndElement()

            .WriteEndElement()
            .WriteEndElement()
            .WriteEndDocument()
            .Flush()
            .Close()

        End With
    End Sub


End Module
