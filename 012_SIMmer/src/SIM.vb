Option Compare Text

Imports System.IO
Imports System.Xml

<Serializable()>
Public Class SIM

#Region " Define local variables, and properties "

    'SIM values
    Public name As String 'SIM num and letter, e.g. 009C
    Public XIFLocs As String() 'Location of XIF Used to populate this SIM
    Public selectedXIF As HandleXIFs.XIF 'XIF location.  This should align with SIM1.XIFLocs(0), but may not be the case
    Public type As Integer 'SIM Type number
    Public netAddr As Integer 'Netwok address
    Public parent As Integer 'Parent addresses
    Public unitAddr As Integer 'Unit address

    'XIF values
    Public SNVTs() As SNVT

    'Display stuff for datagridview.
    Public rowNum As Integer
    Public allowBlanks As Boolean

#End Region

#Region " Initialise Objects "

    Public Sub New(ByVal SIMBlock As String(), ByRef SIM_refs As Collection)
        'Initialise SIM from SIM data

        'Load SIM data into SNVT objects
        Dim index As Integer = 0
        Dim AI_References(32) As String
        Dim DI_References(32) As String
        Dim AO_References(32) As String
        Dim DO_References(32) As String
        Dim Blockdatas As String = ""
        Dim pointterList As String
        Dim pointIndex As Integer
        While index < SIMBlock.Length
            pointterList = SIMBlock(index).Replace(vbLf, "") 'Remove line feeds
            If pointterList.Contains("SIM:") And pointterList.Contains("block") And pointterList.Contains("of") Then
                pointIndex = pointterList.IndexOf("SIM:")
                name = Mid(pointterList, pointIndex, pointterList.LastIndexOf("block") - pointIndex).Trim

            ElseIf pointterList.Contains("SIM TYPE ") Then
                type = CInt(pointterList.Replace("TYPE", "").Replace("SIM", ""))

            ElseIf pointterList.Contains(" NETWORK ADDRESS ") Then
                netAddr = CInt(pointterList.Replace("NETWORK ADDRESS", "").Replace("NETAD", ""))

            ElseIf pointterList.Contains(" PARENT ADDRS ") Then
                parent = CInt(pointterList.Replace("PARENT ADDRS", "").Replace("PARNT", ""))

            ElseIf pointterList.Contains(" ADDRS OF UNIT ") Then
                unitAddr = CInt(pointterList.Replace("ADDRS OF UNIT", "").Replace("ADDR", ""))

            ElseIf pointterList.Contains(" BLOCK DATA ") And Not pointterList.Contains(" BLOCK DATA for") Then
                While pointterList.Contains(",") OrElse pointterList.Contains(" BLOCK DATA ")
                    Dim line1 As String = "DATA0 BLOCK DATA 0 "
                    Blockdatas &= Mid(pointterList, line1.Length + 9).Trim
                    index += 1
                    pointterList = SIMBlock(index)
                End While
                index -= 1

            ElseIf pointterList.Contains(" ANALOG INPUT ") Then
                Dim pointNum As Integer
                pointNum = CInt(Mid(pointterList.Trim, 4, 2))
                AI_References(pointNum) = Mid(pointterList, pointterList.IndexOf("ANALOG INPUT") + 16).Trim

            ElseIf pointterList.Contains(" DIGITAL INPUT ") Then
                Dim pointNum As Integer
                pointNum = CInt(Mid(pointterList.Trim, 4, 2))
                DI_References(pointNum) = Mid(pointterList, pointterList.IndexOf("DIGITAL INPUT") + 17).Trim

            ElseIf pointterList.Contains(" ANALOG OUTPUT ") Then
                Dim pointNum As Integer
                pointNum = CInt(Mid(pointterList.Trim, 3, 2))
                Dim SIM_Reference As String = name & ":AV" & pointNum
                For Each line As String In SIM_refs
                    If line.Contains(SIM_Reference) Then
                        AO_References(pointNum) = Mid(line, SIM_Reference.Length + 1)
                        SIM_refs.Remove(line.ToString)
                    End If
                Next

            ElseIf pointterList.Contains(" DIGITAL OUTPUT ") Then
                Dim pointNum As Integer
                pointNum = CInt(Mid(pointterList.Trim, 3, 2))
                Dim SIM_Reference As String = name & ":DV" & pointNum
                For Each line As String In SIM_refs
                    If line.Contains(SIM_Reference) Then
                        DO_References(pointNum) = Mid(line, SIM_Reference.Length + 1)
                        SIM_refs.Remove(line.ToString)
                    End If
                Next

            End If

            index += 1

        End While

        SNVTs = SNVTify(Blockdatas, AI_References, DI_References, AO_References, DO_References)

    End Sub

    Private Function SNVTify(ByVal Blockdatas As String, ByVal AI_References As String(),
                             ByVal DI_References As String(), ByVal AO_References As String(),
                             ByVal DO_References As String()) As SNVT()

        'Remove all instances of double commas
        Dim oldData As String = ""
        Do Until oldData Is Blockdatas
            oldData = Blockdatas
            Blockdatas = oldData.Replace(",,", ",").Trim
        Loop

        'Remove trailing comma, if present.
        If Right(Blockdatas, 1) = "," Then Blockdatas = Left(Blockdatas, Blockdatas.Length - 1)

        Dim SNVTsPlus As String() = Blockdatas.Replace(",,", "").Split(",")
        Dim shortened As Integer = 0
        If Blockdatas.Contains("HEARTBEAT") Then shortened = 1

        'SNVTify each piece of text
        Dim SNVTsIN(SNVTsPlus.Length - 1 - shortened) As SNVT
        Dim indexing As String = ""
        Dim slot As Integer = 0
        Dim pointIndex As String = 1
        For i As Integer = 0 To SNVTsPlus.Length - 1
            Dim pointdata As String = SNVTsPlus(i)
            If pointdata.Contains("HEARTBEAT=") Then Continue For 'Remove heatbeat
            If pointdata = "" Then Continue For 'Remove ""

            'Identify pointType
            If pointdata.Contains("AI=") Then
                pointIndex = 1
                indexing = "AIN"
                pointdata = pointdata.Replace("AI=", "")

            ElseIf pointdata.Contains("DI=") Then
                pointIndex = 1
                indexing = "DIN"
                pointdata = pointdata.Replace("DI=", "")

            ElseIf pointdata.Contains("AO=") Then
                pointIndex = 1
                indexing = "AV"
                pointdata = pointdata.Replace("AO=", "")

            ElseIf pointdata.Contains("DO=") Then
                pointIndex = 1
                indexing = "DV"
                pointdata = pointdata.Replace("DO=", "")

            End If

            'Make point;
            Dim newPoint As New SNVT(pointdata)
            newPoint.pointType = indexing & pointIndex

            'Attach points to reference list
            If indexing = "AIN" Then
                If Not IsNothing(AI_References(pointIndex)) Then
                    newPoint.references = AI_References(pointIndex).Split(",")
                End If

            ElseIf indexing = "DIN" Then
                If Not IsNothing(DI_References(pointIndex)) Then
                    newPoint.references = DI_References(pointIndex).Split(",")
                End If
            End If

            If indexing = "AV" Then
                If Not IsNothing(AO_References(pointIndex)) Then
                    newPoint.references = AO_References(pointIndex).Split(",")
                End If

            ElseIf indexing = "DV" Then
                If Not IsNothing(DO_References(pointIndex)) Then
                    newPoint.references = DO_References(pointIndex).Split(",")
                End If
            End If

            pointIndex += 1
            SNVTsIN(slot) = newPoint
            slot += 1

            If IsNothing(newPoint) Then
                System.Console.WriteLine("HOWWWW?")
            End If

        Next

        'Reorder the list.
        Array.Sort(SNVTsIN)

        'Return the list
        Return SNVTsIN

    End Function

#End Region

#Region " SIM Methods "

    Sub UpdateXIFs(ByVal dgv)
        'Updates the XIF list in the datagridview

        ' The row's own combobox cell is refilled: Mono's grid inserts a cell assigned into a row
        ' instead of replacing the old one.
        Dim SIM_XIFs_cell As DataGridViewComboBoxCell = dgv.Rows(rowNum).Cells("XIFName")
        SIM_XIFs_cell.Value = Nothing
        SIM_XIFs_cell.Items.Clear()

        'Create dgv combobox and add values.
        For Each item As String In XIFLocs
            If Not IsNothing(item) Then SIM_XIFs_cell.Items.Add(item)
        Next
        If Not IsNothing(selectedXIF) Then SIM_XIFs_cell.Value = selectedXIF.name
        SIM_XIFs_cell.Items.Add("Add a XIF...")

    End Sub

    Public Sub ClearNames()
        'This purges SNVT Names and details from all SNVTs
        'Only used when changing to XIF file that does not contain the associated SNVTs

        For Each SNVT As SNVT In SNVTs
            If Not IsNothing(SNVT) Then
                SNVT.SNVTName = Nothing
                SNVT.SNVTDetail = Nothing
            End If
        Next

    End Sub

    Public Sub Display(ByVal dgv As DataGridView, ByVal colr As Color)
        'Send SIM data to datagridview

        'Add SIM data
        dgv.Rows.Add(name, Nothing, type, netAddr, parent, unitAddr)
        rowNum = dgv.Rows.Count - 1

        'Update XIFs
        UpdateXIFs(dgv)

        dgv.Rows(rowNum).DefaultCellStyle.BackColor = colr

        'Add SNVT data
        For Each SNVT In SNVTs
            If SNVT Is Nothing Then Continue For
            SNVT.Display(dgv, colr)
        Next

    End Sub

    Sub ReddrawSNVTNames(ByVal dgv As DataGridView)
        'Reapplies the SNVT names
        For i As Integer = 0 To SNVTs.Length - 1
            SNVTs(i).DisplaySNVTName(dgv, rowNum + i + 1)
        Next
    End Sub

    Public Sub SetSelectedXIF(ByVal x As HandleXIFs.XIF)
        selectedXIF = x
        For index As Integer = 0 To SNVTs.Length - 1
            If SNVTs(index) Is Nothing Then Continue For
            SNVTs(index).SetSelectedXIF(x)
        Next
    End Sub

    Public Function TestSNVTNames(ByVal x As HandleXIFs.XIF) As Boolean
        'Name SNVTs.  This will probably not generate names, but will determine
        'if there is at least potentially a valid set of SNVT names for a SIM

        If IsNothing(x) Then Return False
        For Each SNVT In SNVTs
            If IsNothing(Number2Name(SNVT, x, allowBlanks)) Then
                ClearNames() 'Clear names so that they do not confuse the issue
                'if test returns same total result.
                Return False 'If any of the SNVTs cannot be named, the entire SIM is
                'considered unnameable
            End If
        Next
        Return True
    End Function

#End Region

#Region "Export XML"

    Public Sub WriteAsXML(ByVal XMLTW As XmlTextWriter)

        Dim TW As XmlTextWriter = XMLTW

        If Not IsNothing(Me) Then
            With TW
                .WriteStartElement("OI")
                .WriteAttributeString("NAME", Me.name.Trim)
                .WriteAttributeString("TYPE", "system.base.Folder")

                For Each SNVT As SNVT In SNVTs
                    SNVT.WriteAsXML(XMLTW)
                Next

                .WriteEndElement()

            End With
        End If

    End Sub


#End Region


End Class
