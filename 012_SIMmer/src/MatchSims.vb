Option Compare Text

Module MatchSims

    ''' <summary>
    ''' Lists the names of the XIFs the SIM fits, packed from slot 0 into an array as long as the
    ''' dictionary, with unused slots left Nothing. A selected XIF missing from that list is cleared
    ''' from the SIM. A Nothing SIM gets an all-Nothing array.
    ''' </summary>
    Public Function GoodXIFS(ByVal SIM1 As SIM, ByVal XIFs As Dictionary(Of String, HandleXIFs.XIF)) As String()
        Dim names(XIFs.Keys.Count - 1) As String

        If IsNothing(SIM1) Then Return names

        Dim index As Integer = 0

        For Each XIFKey In XIFs.Keys
            Dim XIF As HandleXIFs.XIF = XIFs(XIFKey)
            If IsNothing(XIF) Then
                Continue For
            End If

            'Test if SIM 'fits' into XIF
            Dim matched As Boolean = SIM1.TestSNVTNames(XIF)

            If matched = True Then 'SIM fits in XIF
                names(index) = XIF.name
                index += 1
            End If
        Next

        'Remove default XIF if required
        If Not IsNothing(SIM1.selectedXIF) Then
            Dim found As Boolean = False
            For Each nm As String In names
                If SIM1.selectedXIF.name = nm Then
                    found = True
                    Exit For
                End If
            Next
            If found = False Then SIM1.selectedXIF = Nothing
        End If

        'Return XIFNames
        Return names

    End Function
    ''' <summary>
    ''' Unlike the dictionary overload, names keep each XIF's position: for XIFs A, B, C where only
    ''' C fits, the result is Nothing, Nothing, "C".
    ''' </summary>
    Public Function GoodXIFS(ByVal SIM1 As SIM, ByVal XIFs As HandleXIFs.XIF()) As String()
        Dim names(XIFs.Length - 1) As String

        If IsNothing(SIM1) Then Return names

        Dim index As Integer = 0
        While index < XIFs.Length
            Dim XIF As HandleXIFs.XIF = XIFs(index)
            If IsNothing(XIF) Then
                index += 1
                Continue While
            End If

            'Test if SIM 'fits' into XIF
            Dim matched As Boolean = SIM1.TestSNVTNames(XIF)
            If matched Then names(index) = XIF.name

            index += 1
        End While

        'Remove default XIF if required
        If Not IsNothing(SIM1.selectedXIF) Then
            Dim found As Boolean = False
            For Each nm As String In names
                If SIM1.selectedXIF.name = nm Then
                    found = True
                    Exit For
                End If
            Next
            If found = False Then SIM1.selectedXIF = Nothing
        End If

        'Return XIFNames
        Return names

    End Function

    ''' <summary>
    ''' Finds the XIF entry for the SNVT's point number, records that entry's SNVT index in XIFIndex
    ''' and returns its name. Mismatches add to errorLevel: 1 for a differing index, 2 for a
    ''' differing direction, so 3 for both. TestSNVTNames treats a Nothing result as failure.
    ''' </summary>
    Public Function Number2Name(ByRef SNVT1 As SNVT, ByVal XIF1 As HandleXIFs.XIF, ByVal allowBlanks As Boolean) As String

        If IsNothing(SNVT1) Then
            Return "Bad SNVT"
        End If

        SNVT1.errorLevel = 0

        If IsNothing(SNVT1.pointNum) Then
            MsgBox("SNVT has no point reference! Probably an invalid RPT")
            Return Nothing
        End If

        ' The fractional part is dropped, so 12.5 looks up point 12.
        Dim pointNum As Integer = Math.Floor(SNVT1.pointNum)
        Dim SNVT_info As HandleXIFs.XIFEntry = Nothing

        'Do we have an XIF entry with the correct point junber ?
        If XIF1.SNVTDict.TryGetValue(pointNum, SNVT_info) = False Then
            ' "No match" is not Nothing, so with allowBlanks an absent point does not make the SIM
            ' fail.
            If allowBlanks Then
                Return "No match"
            Else
                Return Nothing
            End If
        End If

        'Is the SNVT index valid?
        If SNVT1.SNVTIndex <> -1 Then
            If SNVT_info.SNVTIndex <> SNVT1.SNVTIndex Then
                System.Console.WriteLine("SNVT Index is not the same in SIM (" & SNVT1.SNVTIndex & ") and XIF (" & SNVT_info.SNVTIndex & ")")
                SNVT1.errorLevel += 1
            End If
        End If

        'Is the point type valid?
        Dim SNVTName = SNVT_info.SNVTName
        ' For "nviTemp" the third character is "i", an input; pointType "AIN3" has "I" second and
        ' is an input, while "AV3" is not.
        Dim SNVTIsInput As Boolean = SNVTName.Chars(2) = "i"c
        Dim RPTIsInput As Boolean = SNVT1.pointType.Chars(1) = "I"c
        ' Option Compare Text makes this prefix test case-insensitive.
        If Not (Left(SNVTName, 3) = "nci") Then 'Skip test for NCI. It is vaid no matter what
            If SNVTIsInput <> RPTIsInput Then
                System.Console.WriteLine(SNVTName & " is not the same type as " & SNVT1.pointType)
                SNVT1.errorLevel += 2
            End If
        End If

        'Set SNVTIndex
        SNVT1.XIFIndex = SNVT_info.SNVTIndex

        'Return
        Return SNVT_info.SNVTName

    End Function


End Module
