''' <summary>
''' Writes the rows of a ListView to an XML file: one row element per item, one cell element per
''' column, named by the column header's text.
''' </summary>
Module export2XML

    Friend Sub exportToSIV(ByVal lvw As ListView, ByVal FileName As String)
        Dim settings As New Xml.XmlWriterSettings With {.Indent = True}
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(FileName, settings)
            w.WriteStartElement("rows")
            For Each item As ListViewItem In lvw.Items
                w.WriteStartElement("row")
                For col As Integer = 0 To lvw.Columns.Count - 1
                    w.WriteStartElement("cell")
                    w.WriteAttributeString("column", lvw.Columns(col).Text)
                    If col < item.SubItems.Count Then w.WriteString(item.SubItems(col).Text)
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            Next
            w.WriteEndElement()
        End Using
    End Sub

End Module
