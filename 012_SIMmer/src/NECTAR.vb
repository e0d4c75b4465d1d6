' Models simulation points (SNVT) read from "number#index" text and checks each one against a
' selected XIF device file, marking disagreements in index or input/output direction with an error
' level. ReadXIFs loads every .xif under the XIFs folder into XIF objects keyed by relative name.
' Each XIF holds a dictionary of entries numbered by the order of their VAR lines. SetSelectedXIF
' finds a point in that dictionary by the integer part of its number and must run before
' DisplaySNVTName, which colours the grid cells from the resulting error level. Points also sort
' by type prefix and write themselves as OI elements to XML.
Option Compare Text
Imports System.Xml

<Serializable()> _
Public Class SNVT
    Implements IComparable(Of SNVT)

    Public pointNum As Decimal 'This is the index in the 3rd list (not the index in the XIF)
    Public SNVTType As String 'This is the SNVT
    Public SNVTIndex As Integer
    Public XIFIndex As Integer
    Public SNVTName As String
    Public SNVTDetail As String
    Public pointType As String 'This is either AV or BV, but it should be called input or output
    Public references As String()
    Public backcolor As Color
    Public errorLevel As Integer
    '0=no problem, 
    '-1=Point type not match
    '1=snvt index not match. 
    '2=data type not match.
    '3=data type and index not match.

    Public Sub New(pt As String)
        ' Text is "number#index". For example, "5.2#83" gives pointNum 5.2 and SNVTIndex 83, and
        ' the ".2" picks the second master-list Types entry, since that part counts from 1.
        ' Without "#", SNVTIndex stays -1 and SNVTType and SNVTDetail stay unset.
        Dim lines As String() = pt.Split("#")
        pointNum = CDec(lines(0))
        SNVTIndex = -1
        If lines.Length > 1 Then
            Dim tmp As Integer = CInt(lines(1))
            SNVTIndex = tmp
            Dim MLE As MasterList.MasterListEntry = MasterList.Num2SNVTType(CStr(tmp))
            SNVTType = MLE.Name
            lines = lines(0).Split(".")
            If lines.Length > 1 Then SNVTDetail = MLE.Types(lines(1) - 1)
        End If
    End Sub
    Public Sub Display(dgv As DataGridView, colr As Color)
        ' Eleven cells, of which only columns 6, 8, 9 and 10 are filled here; the SNVT name and
        ' detail are filled later by column name.
        Dim dat(10) As String
        dat(6) = CStr(pointNum)
        dat(8) = SNVTDetail
        dat(9) = pointType
        dat(10) = Join(Me.references, ", ")
        dgv.Rows.Add(dat)

        ' The grid adds no empty new row, so the last row is the one just added.
        Dim row As Integer = dgv.Rows.Count - 1
        ' Kept so DisplaySNVTName can reuse this colour when there is no error.
        backcolor = colr
        dgv.Rows.Item(row).DefaultCellStyle.BackColor = colr

        ' A point never matched to an XIF has no SNVTName and keeps only the row colour.
        If Not IsNothing(SNVTName) Then Me.DisplaySNVTName(dgv, row)
    End Sub
    Public Sub SetSelectedXIF(x As HandleXIFs.XIF)
        errorLevel = 0 'reset error 
        If IsNothing(Me) OrElse IsNothing(Me.pointNum) Then Exit Sub

        ' The integer part of pointNum is the key, and it counts VAR entries in the XIF from 0, so
        ' point 5.2 looks up the sixth one. A point with no such entry returns with errorLevel 0
        ' and keeps any earlier name and type.
        Dim tmp As Object = Split(CStr(Me.pointNum), ".")
        Dim xe As HandleXIFs.XIFEntry = Nothing
        If Not x.SNVTDict.TryGetValue(CInt(tmp(0)), xe) Then
            Exit Sub
        End If
        ' The index check runs only when the SIM text carried an index.
        If SNVTIndex <> -1 Then
            If xe.SNVTIndex <> SNVTIndex Then
                Console.WriteLine("SNVT Index is not the same in SIM (" & SNVTIndex & ") and XIF (" & xe.SNVTIndex & ")")
                errorLevel += 1 'missmatch
            End If
        End If

        Dim x1 As String = xe.SNVTName
        ' Direction compares the third letter of the XIF name with the second letter of pointType,
        ' so "nviTemp" against "AI3" counts as a match; names starting "nci" are never flagged.
        ' The two checks add 1 and 2, giving levels 0 to 3.
        Dim xIsInput As Boolean = (x1.Chars(2) = "i"c)
        Dim sIsInput As Boolean = (pointType.Chars(1) = "I"c)
        If Left(x1, 3) <> "nci" AndAlso xIsInput <> sIsInput Then
            Console.WriteLine(x1 & " is not the same type as " & pointType)
            errorLevel += 2 'Missmatch
        End If

        ' The XIF values overwrite the index, name and master-list type, while SNVTIndex keeps the
        ' SIM number for the mismatch tooltip.
        Me.XIFIndex = xe.SNVTIndex
        Me.SNVTName = xe.SNVTName
        Dim MLE As MasterList.MasterListEntry = MasterList.Num2SNVTType(CStr(Me.XIFIndex))
        Me.SNVTType = MLE.Name
        If tmp.Length > 1 Then
            Me.SNVTDetail = MLE.Types(tmp(1) - 1)
        End If
    End Sub
    Public Sub DisplaySNVTName(dgv As DataGridView, row As Integer)
        Dim clr = Color.Empty
        Dim msg As String = ""
        ' Any level not handled below leaves Color.Empty and an empty tooltip.
        If errorLevel = 0 Then 'no problem
            clr = backcolor
            msg = SNVTName
        ElseIf errorLevel = -1 Then 'point issue
            clr = Color.Red
        ElseIf errorLevel = 1 Then 'snvt index not match. 
            clr = Color.LightBlue
            msg = "The XIF lists " & (Me.XIFIndex) & " as the SNVT index, but the SIM specifies " & Me.SNVTIndex
        ElseIf errorLevel = 2 Then 'data type not match. 
            clr = Color.Cyan
            msg = "The XIF lists " & Left(Me.SNVTName, 3) & " as the data type, but the SIM specifies " & Left(Me.pointType, 2)
        ElseIf errorLevel = 3 Then 'Both
            clr = Color.Aquamarine
            msg = "The XIF lists data type AND index that disagre with the SIM"
        End If

        ' Cells are found by column name, so the grid needs columns named SNVTName and SNVTDetail.
        With dgv.Rows.Item(row).Cells("SNVTName")
            .Value = Me.SNVTName
            .Style.BackColor = clr
            .ToolTipText = msg
        End With

        With dgv.Rows.Item(row).Cells("SNVTDetail")
            If IsNothing(Me.SNVTDetail) Then Me.SNVTDetail = ""
            .Value = Me.SNVTDetail
            .Style.BackColor = clr
            .ToolTipText = msg
        End With
    End Sub
    Public Function CompareTo(other As SNVT) As Integer Implements IComparable(Of SNVT).CompareTo
        ' Points with the same two-letter prefix sort by the number left after removing the prefix
        ' and any "N", so "AV3" comes before "AV12". Across prefixes the branches give the order
        ' DI, AI, DV, AV; for example "AI" against "DI" returns 1.
        Dim ThisType As String = Left(Me.pointType, 2)
        Dim OtherType As String = Left(other.pointType, 2)
        If ThisType = OtherType Then
            Dim ThisNum As Integer = CInt(Me.pointType.Replace(ThisType, "").Replace("N", ""))
            Dim otherNum As Integer = CInt(other.pointType.Replace(OtherType, "").Replace("N", ""))
            Return ThisNum.CompareTo(otherNum)
        Else
            If ThisType.Chars(1) = "I"c Then
                If OtherType.Contains("DI") Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                If OtherType.Contains("AV") Then
                    Return -1
                Else
                    Return 1
                End If

            End If
        End If
    End Function
    Public Sub WriteAsXML(XMLTW As XmlTextWriter)
        With XMLTW
            .WriteStartElement("OI")
            If Not IsNothing(Me.references) Then .WriteAttributeString("DESCR", String.Join(", ", Me.references))
            ' Only AV and DV points get NAME and TYPE; any other type writes an OI element with at
            ' most DESCR.
            If Me.pointType.Contains("AV") Then
                .WriteAttributeString("NAME", "Apt:" & Me.pointType)
                .WriteAttributeString("TYPE", "nw8000.Apt")
            ElseIf Me.pointType.Contains("DV") Then
                .WriteAttributeString("NAME", "Dpt:" & Me.pointType)
                .WriteAttributeString("TYPE", "nw8000.Dpt")
            End If
            .WriteEndElement()
        End With
    End Sub
End Class
Public Module HandleXIFs
    Friend Const XIFDir As String = "\XIFs"
    Public Function AddUserXIF(ByVal ofd As System.Windows.Forms.OpenFileDialog)

        With ofd
            .FileName = "Select XIF(s)"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each f In .FileNames
                    Dim fn As String = IO.Path.GetFileName(f)
                    fn = IO.Path.Combine(FrmMainSIMmer.exeLocation, "XIFs", "user", fn)
                    If fn = f Then
                    Else
                        Try
                            FileCopy(f, fn)
                        Catch ex As System.IO.IOException
                            MsgBox(ex.Message)
                        End Try
                    End If
                Next
            End If
        End With

        Return ReadXIFs()
    End Function
    Public Function ReadXIFs() As Dictionary(Of String, XIF)
        Dim x As New Dictionary(Of String, XIF)
        Dim XIFs_dir As String = FrmMainSIMmer.exeLocation & XIFDir
        ' Subfolders are searched, so XIFs copied into "user" are loaded too.
        ' The extension is matched in any case, as on Windows, also where file names are case-sensitive.
        Dim As_XIFs As String() = System.IO.Directory.GetFiles(XIFs_dir, "*", IO.SearchOption.AllDirectories).Where(Function(f) f.EndsWith(".xif", StringComparison.OrdinalIgnoreCase)).ToArray()
        For Each fil In As_XIFs
            Dim tmp As New XIF(fil, FrmMainSIMmer.exeLocation & XIFDir)
            ' Add throws when two files produce the same name.
            x.Add(tmp.name, tmp)
        Next
        Return x
    End Function
    <Serializable()> _
    Public Class XIF
        Public name As String
        Public SNVTDict As Dictionary(Of Integer, XIFEntry)
        Public Sub New()
        End Sub
        Public Sub New(XIFLoc As String, XIFDir As String)
            name = XIFLoc.Replace(XIFDir, "").Replace(".xif", "").Replace(".XIF", "")
            Me.SNVTDict = Me.XIF2Dict(XIFLoc)
        End Sub
        Public Function Equals2(otherXIF As XIF) As Boolean
            Return name = otherXIF.name
        End Function
        Public Function XIF2Dict(XIFLoc As String) As Dictionary(Of Integer, XIFEntry)
            Dim xifdict As New Dictionary(Of Integer, XIFEntry)
            ' Lines are split on carriage return, so with CRLF endings each line after the first
            ' starts with a line feed, which is stripped only from VAR lines.
            Dim lines As String() = System.IO.File.ReadAllText(XIFLoc).Split(Chr(13))
            Dim tmpXIFEntry As New HandleXIFs.XIFEntry
            Dim tmpLine() As String
            Dim num As Integer = 0

            Dim i As Integer = 0
            Do Until i >= lines.Length
                Dim tmp As String = lines(i)
                ' A VAR line opens an entry named by its second whitespace-separated token.
                ' Scanning resumes two lines later and runs to the next line containing "*", whose
                ' token at index 1 is the SNVT index. A VAR with no later "*" line runs past the
                ' array and throws.
                If tmp.Contains("VAR") Then
                    tmpLine = tmp.Replace(Chr(10), "").Split()
                    tmpXIFEntry.SNVTName = tmpLine(1)
                    i += 1 'get the next line
                    i += 1
                    tmp = lines(i)
                    Do Until tmp.Contains("*")
                        i += 1
                        tmp = lines(i)
                    Loop
                    tmpLine = tmp.Split()
                    tmpXIFEntry.SNVTIndex = CInt(tmpLine(1))
                    ' Keys count entries from 0 in file order, matching the integer part of
                    ' pointNum in SetSelectedXIF.
                    xifdict.Add(num, tmpXIFEntry)
                    num += 1
                    ' A fresh entry is needed each time, since the dictionary holds references and
                    ' reusing one object would make every key share the last values.
                    tmpXIFEntry = New XIFEntry
                End If
                i += 1
            Loop
            Return xifdict
        End Function
    End Class
    <Serializable()> _
    Public Class XIFEntry
        Public SNVTIndex As Integer
        Public SNVTName As String
        Public Indentifier As String
        Public Sub New()
        End Sub
    End Class

End Module
