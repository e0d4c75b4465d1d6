Imports Microsoft.VisualBasic.FileIO

Module MasterList

    ''' <summary>
    ''' Maps the number in the first CSV column to its parsed row.
    ''' </summary>
    Friend SNVT_master_list1 As New Dictionary(Of Integer, MasterListEntry) 'Reads in and stores 

    Friend Sub LoadSNVTLookup()
        Dim MLE As MasterListEntry
        ' Rows whose fields cannot be parsed are skipped; a repeated number makes Add throw, which
        ' the Catch does not handle.
        Using MasterReader As New TextFieldParser(FrmMainSIMmer.exeLocation & "\SNVTMasterList.csv")
            MasterReader.TextFieldType = FieldType.Delimited
            MasterReader.SetDelimiters(",")
            While Not MasterReader.EndOfData
                Try
                    Dim currentRow As String() = MasterReader.ReadFields()
                    MLE = New MasterListEntry(currentRow)
                    SNVT_master_list1.Add(Convert.ToInt32(currentRow(0)), MLE)

                Catch ex As MalformedLineException

                End Try
            End While
        End Using
    End Sub

    Public Function Num2SNVTType(ByVal ptName As String) As MasterListEntry
        ' Keys on the text after the last "#", e.g. "Temp#105" looks up 105; a name with no "#" is
        ' used whole.
        Dim SNVTnumText = ptName.Substring(ptName.LastIndexOf("#") + 1)
        If SNVT_master_list1.ContainsKey(SNVTnumText) Then Return SNVT_master_list1(SNVTnumText)
        System.Console.WriteLine(ptName & " does not denote a real SNVT type")
        ' Unknown numbers give a blank entry rather than Nothing.
        Return New MasterListEntry()
    End Function

    Public Class MasterListEntry
        Public Index As Integer
        Public Name As String
        Public Types As String()

        Sub New(ByVal line As String())

            Dim typeNum As Integer = line.Length - 2 'Number of data types

            Index = Convert.ToInt32(line(0))
            Name = line(1)
            ' For row "105,SNVT_temp,a,b" typeNum is 2, tempTypes has slots 0 to 2, and the copy
            ' fills slots 0 and 1.
            Dim tempTypes(typeNum) As String
            If typeNum > 0 Then Array.Copy(line, 2, tempTypes, 0, typeNum)
            Types = tempTypes
        End Sub

        Sub New()
        End Sub

    End Class

End Module
