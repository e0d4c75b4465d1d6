Option Compare Text

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions

Module SaveLoad
    Public SIM_refs As Collection

    Public Function Save(ByVal allSIMS As SIM()) 'Serializes the SIM data into a file for later read in

        Dim SIMsFileName As String = My.Computer.Registry.GetValue(FrmMainSIMmer.RegistryEntry, "SIMsFileName", "")

        With FrmMainSIMmer.sfdSIMData
            If My.Computer.FileSystem.FileExists(SIMsFileName) Then
                .FileName = SIMsFileName
            Else
                .FileName = "SIMObjects.SIMmer"
            End If

            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then Return False 'Show Save File Dialog
            SIMsFileName = .FileName
        End With
        If Right(SIMsFileName, 7) <> ".SIMmer" Then SIMsFileName &= ".SIMmer" 'Mkae sure that there is an extension,
        ' if not then default to something.

        If My.Computer.FileSystem.FileExists(SIMsFileName) Then
            If (GetAttr(SIMsFileName) And FileAttribute.ReadOnly) Then
                MsgBox(SIMsFileName & vbCrLf & "is a write protected file.  you cannot save to it.", MsgBoxStyle.Exclamation, "error - readonly file")
                Return False
            End If
        End If

        My.Computer.Registry.SetValue(FrmMainSIMmer.RegistryEntry, "SIMsFileName", SIMsFileName)

        If My.Computer.FileSystem.FileExists(SIMsFileName) Then My.Computer.FileSystem.DeleteFile(SIMsFileName) 'Delete any preexisting file of the same name.

        'Open the file
        Dim FileStream As Stream = New FileStream(SIMsFileName, FileMode.Create)
        Dim BinaryFormatter As New BinaryFormatter

        Try
            BinaryFormatter.Serialize(FileStream, allSIMS) 'Serialize the data.
        Finally
            FileStream.Close()
        End Try
        Return True 'everything has gone as well as it should
    End Function

    Public Function LoadSIMmerFile(ByVal fileName As String) As SIM() 'This restores a SIM() from a binary *.SIMmer file

        If My.Computer.FileSystem.FileExists(fileName) Then
            'declare file and binary formatter
            Dim FileStream As Stream = New FileStream(fileName, FileMode.Open)
            Dim BinaryFormatter As New BinaryFormatter With {.Binder = New SIMmerBinder}
            Dim loadedSIMs As SIM()

            Try
                loadedSIMs = BinaryFormatter.Deserialize(FileStream) 'Deserialize the data
            Catch ex As Exception
                FileStream.Close()
                MsgBox("The selected file is not a vald SIMmr save file")
                Return Nothing
            End Try

            FileStream.Close()
            Return loadedSIMs
        Else
            MsgBox("The selected file does not exist")
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Lets the load read only the types that Save writes; any other type in the file ends the load.
    ''' </summary>
    Private Class SIMmerBinder
        Inherits Runtime.Serialization.SerializationBinder
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName)
            If t IsNot Nothing AndAlso (t.Assembly Is GetType(SIM).Assembly OrElse t Is GetType(Color) OrElse t Is EqualityComparer(Of Integer).Default.GetType() OrElse
                t Is GetType(Dictionary(Of Integer, HandleXIFs.XIFEntry)) OrElse t Is GetType(KeyValuePair(Of Integer, HandleXIFs.XIFEntry))) Then Return t
            Throw New Runtime.Serialization.SerializationException(typeName)
        End Function
    End Class

    Public Function ReadRPT(ByVal location As String) As SIM()
        'Loads SIMS, by reading an RPT file into the SIM() data structure.

        ScanRPTFile(location)

        Dim tempSIMs(255) As SIM '<- Initial length is arbitrarily set; grows as needed
        Dim totalSIMs As Integer = 0

        'Read RPT file.
        Dim myFile As String = IO.File.ReadAllText(location)

        'Split into SIM entries 
        Dim SIMraws As String() = Regex.Split(myFile, "(BLOCK DATA for)")

        'Process SIM entries
        For Each SIMraw In SIMraws
            'Split into lines
            Dim lines As String() = SIMraw.Split(CChar(vbCrLf))
            If lines.Length > 2 Then
                If Mid(lines(2).Trim, 1, 4) = "SIM:" Then
                    'Create new SIM(), if SIM data is arranged in bricks.
                    If totalSIMs > UBound(tempSIMs) Then ReDim Preserve tempSIMs(totalSIMs * 2 + 1)
                    tempSIMs(totalSIMs) = New SIM(lines, SIM_refs)
                    totalSIMs += 1
                End If
            End If
        Next

        Return tempSIMs 'Return results.

    End Function

    Private Function ScanRPTFile(ByVal location As String) As Boolean
        SIM_refs = New Collection

        'Read SIM objects into BlockData form
        Dim myFile As StreamReader = My.Computer.FileSystem.OpenTextFileReader(location)
        Dim SIM_Ref_Start As Integer
        Dim SIM_Ref_Num As String = ""
        Dim fileLine As String
        Dim done As Boolean = False
        Try
        While Not done
            If myFile.EndOfStream Then
                fileLine = "Block data for nothing, really."
                done = True
            Else
                fileLine = myFile.ReadLine
            End If

            Dim trimmedLine As String
            trimmedLine = SuperTrim(fileLine)
            If trimmedLine Like ("Block data for *") Then
                SIM_Ref_Num = ""
                trimmedLine = SuperTrim(myFile.ReadLine)
                If trimmedLine Like ("TORRIDOR File *") Then
                    trimmedLine = SuperTrim(myFile.ReadLine)
                    Dim LineBreak = InStr(trimmedLine, " ")
                    If LineBreak > 0 Then
                        SIM_Ref_Num = UCase(Left(trimmedLine, LineBreak - 1))
                    End If
                End If
            ElseIf trimmedLine Like ("* SIM:*:[AD]V#") Or trimmedLine Like ("* SIM:*:[AD]V1[0-6]") Then
                Dim SIM_Owner As String
                SIM_Owner = Mid(trimmedLine, InStrRev(Left(trimmedLine, InStrRev(trimmedLine, ":") - 1), ":") - 3)

                SIM_Ref_Start = InStr(trimmedLine, " ")

                If SIM_Ref_Start > 0 Then
                    Dim SIM_Ref As String
                    SIM_Ref = SIM_Owner & SIM_Ref_Num & ":" & Left(trimmedLine, SIM_Ref_Start - 1)
                    SIM_refs.Add(SIM_Ref, SIM_Ref)
                End If
            End If
        End While
        Finally
            myFile.Close()
        End Try

    End Function

    Private Function SuperTrim(ByVal str As String) As String
        Dim len As Integer

        If Not IsNothing(str) AndAlso str.Length > 0 Then
            str = Trim$(Replace(str, vbTab, " "))

            Do
                len = str.Length
                str = Replace(str, "  ", " ")
                If IsNothing(str) Then
                    Return ""
                End If
            Loop While len <> str.Length

            Return str
        End If

        Return ""
    End Function

End Module
