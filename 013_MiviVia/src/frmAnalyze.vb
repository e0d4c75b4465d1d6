Imports System.Text

Public Class frmAnalyze
#Region "Declarations"

    Private arrFl6 As New ArrayList
    Private arrFl7 As New ArrayList
    Private arrFl8 As New ArrayList
    Private arrFl9 As New ArrayList
    Private arrFl10 As New ArrayList

    ''' <summary>
    ''' Entries are separated by '#', and each holds three ';'-separated columns: a decimal code,
    ''' the same code in hex, and a name. GetManufacturer matches only the hex column (index 1) and
    ''' returns the name (index 2); the decimal column is never read. Matching compares exact text,
    ''' so the digits and letter case must agree, e.g. "08" matches but "8" does not.
    ''' </summary>
    Dim strManufacturer As String = "104;68;ABB Gebäudetechnik AG#32;20;ABB Oy#39;27;ABB Metering SVM#91;5B;Acutherm#161;A1;Adic Co., Ltd.#171;AB;Agtatec AG#229;E5;AirTest Technologies, Inc.#83;53;Alco Controls (Copeland Corp.)#137;89;Alstom Transport SA#65;41;ALYA International Inc.#168;A8;Aquametro AG#63;3F;ATMI GmbH (MST Technology GmbH)#51;33;Auslon#160;A0;Axsys Automation#202;CA;BadgerMeter Inc. (Data Industrial Corporation)#97;61;BELIMO Automation AG#214;D6;Building Automation Products, Inc.#238;EE;Blue Earth, Inc.#93;5D;C&K Systems, Inc.#54;36;Camille Bauer AG#185;B9;Capelon AB#144;90;Capelon AB (CeTeLaB)#148;94;CAREL S.p.A.#178;B2;Carrier Corporation#145;91;CIAC#233;E9;Citylone#99;63;CNA Engineers Pte Ltd. (Hygreen Systems Pte. Ltd.)#89;59;Coactive Networks, Inc.#27;1B;Comelta#81;51;Computer Process Controls#34;22;Continental Control Sys#23;17;Control Solutions, Inc.#211;D3;Control Techniques#66;42;Cristal Controls Ltd.#96;60;CTI Products, Inc.#74;4A;Cummins Engine Co.#175;AF;Cypress Semiconductor#64;40;D&H Elektronik Anlagenbau#135;87;Daikin Applied#8;08;Danfoss#118;76;DCI Co., Ltd.#45;2D;Delmatic Ltd.#69;45;Develco Elektronik ApS#131;83;Distech Controls Inc.#103;67;Distech Controls SAS#68;44;Douglas Lighting Controls#203;CB;Draeger Safety AG & Co. KGaA#192;C0;Drucegrove Ltd.#26;1A;Eaton Electrical Inc. (MEM 250)#117;75;Eaton-Williams Group Ltd. (Vapac Humidity Control)#1;01;Echelon Corporation#248;F8;Ecosian#24;18;Efficient Building Automation Corp. (Circon)#209;D1;Electronic Theatre Controls, Inc.#222;DE;ELKA-Elektronik GmbH#46;2E;ELM Ltd.#116;74;Enel.it S.p.A.#100;64;Energy Controls International#61;3D;Enermet Oy#143;8F;ERCO Leuchten GmbH#90;5A;EWE TEL GmbH (Nodus GmbH)#1048575;FFFFF;Examples#151;97;Faiveley S.A.#149;95;FieldServer Technologies#124;7C;Firecom, Inc.#101;65;Fr. Sauter AG#80;50;Fuji Electric FA Components & Systems Co., Ltd.#198;C6;Fuji Electric Systems, Co., Ltd.#207;CF;Functional Devices, Inc.#235;EB;GD Midea Heating&Ventilating Equipment Co.,Ltd.#44;2C;GE Water Technologies (Osmonics/Lakewood)#70;46;Gebrüder Trox GmbH#174;AE;Gentec Inc.#73;49;Gesytec GmbH#206;CE;Gorenje d.d.#14;0E;Grayhill Inc.#85;55;Grundfos Management A/S#247;F7;Guangdong Rongwen Energy Science and Technology Group Co., Ltd.#210;D2;Gulf Security Technology Co. Ltd.#41;29;Hach Company#150;96;HalenSmart Company Limited#18;12;Heat-Timer Corporation#5;05;Helvar#163;A3;HERMOS Informatik GmbH#205;CD;Hitachi Ltd.#12;0C;Honeywell International, Inc. (12)#131084;2000C;Honeywell International, Inc. (12) - Field Programmed#55;37;Honeywell International, Inc. (55)#241;F1;Honeywell International, Inc. (E-Mon)#59;3B;Honeywell International, Inc. (Analytics)#240;F0;Hoshizaki America#199;C7;Hubbell Building Automation, Inc.#36;24;Hubbell Incorporated (Delaware) Wiring Device-Kellems#108;6C;Hüppelux (Hüppe Form)#231;E7;Hunter Douglas#28;1C;HyCal#139;8B;Hyundai Autonet Co., Ltd.#3;03;IBM#132;84;IDEC Corporation#9;09;IEC Intelligent Technologies#169;A9;Infranet Partners Limited#176;B0;Intellicom Innovation AB#125;7D;Intermoco Ltd. (Australon Enterprises)#60;3C;iPLON GmbH#225;E1;ISDE#11;0B;ISH#193;C1;Janitza electronic GmbH#17;11;Johnson Controls, Inc.#33;21;Johnson Controls/ESUSA#10;0A;Kaba Benzing GmbH (10)#52;34;Kaba Benzing GmbH (52)#184;B8;Kaifa Technology Co. Ltd.#173;AD;Kamstrup A/S#84;54;Kele & Associates#164;A4;Kieback & Peter GmbH & Co KG#111;6F;KITZ Corporation#127;7F;Knorr Brake Corp.#130;82;Kongsberg anaLogic AS#75;4B;Landert-Motoren AG (Tormax)#120;78;Legrand#232;E8;Lennox Industries#77;4D;Levec, Inc.#13;0D;Leviton Manufacturing Co.#204;CC;LG Electronics#50;32;Lighthouse Industries Ltd.#43;2B;Linton Systems#182;B6;Lochinvar Corporation#159;9F;LonMark Technical Staff#1047948;FFD8C;LonMark - AFS1#215;D7;LOYTEC electronics GmbH#218;DA;LS Industrial Systems Co., Ltd.#138;8A;Luminator#106;6A;LUXMATE Controls GmbH#200;C8;M+W Zander Facility Engineering GmbH#245;F5;Mangelberger Elektrotechnik GmbH#107;6B;Matrix Controls Pte. Ltd.#37;25;McQuay International#126;7E;MEIKOSHA Co., Ltd.#58;3A;Mentzel & Krutmann GmbH#166;A6;Microlab Sistemi S.r.l.#187;BB;MicroTask#162;A2;Mitsubishi Electric Corp.#2;02;Motorola, Inc.#35;23;MSR-Electronic-GmbH#223;DF;M-SYSTEM CO., LTD.#219;DB;Nanjing Lianhong Automation Co. Ltd.#146;92;Network-Controls Pte. Ltd.#98;62;NeuroLogic Research Corporation#181;B5;NICO Technology, Inc.#186;BA;OAS, Inc.#194;C2;Oiles Corporation#208;D0;Onicon Incorporated#62;3E;ORAS Oy#190;BE;Orion C&I Corporation#196;C4;Osaki Electric Co., Ltd.#113;71;Panasonic Electric Works Co., Ltd.#226;E2;Paragon Controls#40;28;PentaControl AG (Bircher Gebäudetechnik AG)#140;8C;PDL Industries Ltd.#47;2F;Philips Lighting B.V.#212;D4;Phoenix Controls Corporation#228;E4;PIC Electronics#141;8D;Plexus Technology Limited#30;1E;Power Measurement Ltd.#56;38;Programmed Water Technologies / Sloan Valve (56)#183;B7;Programmed Water Technologies / Sloan Valve (183)#243;F3;Programmed Water Technologies / Sloan Valve (243)#188;BC;PureChoice, Inc.#217;D9;Quantum Automation Pte Ltd.#195;C3;Quark Communications Inc.#180;B4;Raypak, Inc. (Rheem)#122;7A;Regin AB#53;35;Richards-Zeta Building Intelligence#72;48;Riken Keiki Co., Ltd.#136;88;Rockwell Automation#48;30;Safegard Systems Ltd. (NT Software Ltd)#115;73;Samson AG#191;BF;Samsung Electronics Co., Ltd.#110;6E;Samsung Heavy Industries Co., Ltd.#234;EA;Samsung SDS#4;04;Schlumberger (SILD)#16;10;Schneider Electric (Andover)#31;1F;Schneider Electric (CSI)#6;06;Schneider Electric (Lexel Group)#224;E0;Schneider Electric (Lexel/Merten)#21;15;Schneider Electric (Moeller/SVEA)#227;E3;Schneider Electric (Merten/SVEA)#20;14;Schneider Electric (Power)#19;13;Schneider Electric (TAC AB)#22;16;Schneider Electric (TAC LLC)#197;C5;Schneider Electric (Viconics Electronics Inc.)#49;31;Seaboard Process Controls, Inc.#246;F6;Secyourit GmbH#179;B3;Shanghai ChangXiang Computer Co., Ltd#177;B1;Shikoku Instrumentation Co., Ltd.#25;19;Siemens BT#114;72;Siemens BT (Korea)#129;81;Siemens BT (North America and Asia-Pacific)#105;69;Siemens BT (Staefa Controls USA)#242;F2;Simon, S.A.#220;DC;Siteco Control GmbH#15;0F;Smart Controls#201;C9;Solidyne Corp.#82;52;Somfy#92;5C;Sontay Open Systems, Ltd.#216;D8;SPI Systems Ltd.#230;E6;SPEGA - Spelsberg Gebaudeautomation GmbH + Co. KG#170;AA;Stifab Farex AB#172;AC;Surf Networks, Inc.#94;5E;SysMik GmbH Dresden#102;66;Telda Electronics#165;A5;Terasaki Electric Co., Ltd.#167;A7;The Watt Stopper#239;EF;Theben HTS AG#7;07;TMI#76;4C;Toshiba Corporation#78;4E;Toshiba Info Systems (Japan)#133;85;Toshiba Lighting & Technology Corporation#42;2A;Trane#29;1D;Trend Control Systems Ltd (Novar Trend)#142;8E;Tridium, Inc.#244;F4;Trustbridge#71;47;TSI Incorporated#213;D5;VaCom Technologies#189;BD;Vacon Plc#38;26;Vaisala Oy#147;93;Valvcon Corporation#237;ED;Veris Industries#128;80;Viessmann Werke GmbH u. Co.#236;EC;Vossloh-Schwabe Deutschland GmbH#221;DD;Voyant Solutions, LLC#121;79;Wabtec Corporation#112;70;WAGO#87;57;WAREMA electronic GmbH#123;7B;Watanabe Electric Industry Co., Ltd.#95;5F;Yamatake Corporation#57;39;Yaskawa Electric America#67;43;Yokogawa Electric Corporation#119;77;York International#86;56;Zone Controls#79;4F;zzz - reserved-0004F#88;58;zzz - reserved-00058#109;6D;zzz - reserved-0006D#134;86;zzz - reserved-00086#65280;FF00;zzz - reserved-0FF00"
    ''' <summary>
    ''' Split once when the form is built, giving one list item per entry; GetManufacturer splits
    ''' each item again on ';' while it scans.
    ''' </summary>
    Dim arrManufacturer As New ArrayList(strManufacturer.Split(CChar("#")))

    ''' <summary>
    ''' Collected error text, one message per line, built by AddError and shown in a single message
    ''' box once reading ends.
    ''' </summary>
    Dim strErrors As String = ""
#End Region

    Private Sub frmAnalyze_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim stmFile As System.IO.StreamReader
        Dim strData As String = ""

        ' Sets the designed size as the smallest size the user may shrink the form to.
        Me.MinimumSize = Me.Size

        ' Cleared at the start so errors from an earlier analysis are not shown again.
        strErrors = "" ' Reset errors

        ' The path comes from the text box on the main form, so that form must be loaded and hold
        ' a path before this one opens.
        Dim strFile As String = My.Forms.baseForm.txtFile.Text

        ' The grids are emptied so that a reload shows only the current file.
        dgvLine06.Rows.Clear()
        dgvLine07.Rows.Clear()
        dgvLine08.Rows.Clear()
        dgvLine09.Rows.Clear()
        dgvLine10.Rows.Clear()

        ' The description lists must be filled before the loop, because every field row looks up
        ' its text by index.
        AddFields()

        ' Encoding.Default reads the file in the system's default code page, so non-ASCII text is
        ' decoded the way that code page defines it.
        stmFile = New IO.StreamReader(strFile, System.Text.Encoding.Default)
        Try

            strData = stmFile.ReadLine
            ' One-based counter of the current file line; each If below handles exactly one value
            ' of it.
            Dim intLoop As Integer = 1
            Dim blnComment As Boolean = False

            While strData IsNot Nothing
                If intLoop = 5 Then
                    txtProgID.Text = strData.Trim
                    ' GetManufacturer returns Object, hence the conversion. It also relabels
                    ' lblManu to show whether a device name or a manufacturer is displayed.
                    txtManu.Text = CType(GetManufacturer(strData), String)
                End If
                If intLoop = 6 Then
                    ' Fields are split on every single space, so two spaces in a row give an empty
                    ' field that still takes a position and shifts the numbers of later fields.
                    Dim fields As New ArrayList(Split(strData, " ", , CompareMethod.Binary))
                    For i As Integer = 0 To fields.Count - 1
                        Dim strActual As String = ""
                        Dim strDescr As String

                        Try
                            ' A field past the end of arrFl6 makes the index throw. The exception
                            ' is caught here and the row is labelled Unknown, so parsing
                            ' continues.
                            strDescr = arrFl6(i).ToString
                        Catch ex As Exception
                            strDescr = "Unknown"
                        End Try

                        ' Field positions are zero-based here and shown one-based in the grid, so
                        ' i = 2 is field 3. Each branch either fills strActual with a decoded
                        ' value or changes strDescr. A field that matches no branch keeps an empty
                        ' decoded value.
                        If i = 2 Or i = 19 Then
                            ' Boolean fields
                            strActual = ToBool(fields.Item(i).ToString)
                        ElseIf i >= 5 And i <= 10 Then
                            ' Buffer Count Fields
                            strActual = EncodedBufferCount(fields.Item(i).ToString)
                        ElseIf i >= 11 And i <= 14 Then
                            ' Buffer Size Fields
                            strActual = EncodedBufferSize(fields.Item(i).ToString)
                        ElseIf i = 15 Then
                            ' Application type
                            strDescr &= ApplicationType(fields.Item(i).ToString)
                        ElseIf i = 20 Then
                            ' Optionality specifiers
                            If fields.Item(i).ToString <> "1" Then
                                ' This check records its own message and leaves strActual empty,
                                ' so the NA check below does not add a second one.
                                AddError("Line 6 field " & CStr(i + 1) & " is invalid - must be 1")
                            End If
                        ElseIf i >= 26 And i <= 27 Then
                            ' ECS Flag 0/1
                            strDescr = EcsFlag(fields.Item(i).ToString)
                        End If

                        ' The row columns are the one-based field number, the raw text, the
                        ' decoded value and the description.
                        dgvLine06.Rows.Add(i + 1, fields.Item(i), strActual, strDescr)

                        ' Only EncodedBufferCount and EncodedBufferSize return NA, for codes
                        ' outside their tables, e.g. a buffer count of 1 or 16. On this line the
                        ' check therefore flags only fields 6 to 15.
                        If strActual = "NA" Then
                            AddError("Line 6 field " & CStr(i + 1) & " is invalid")
                        End If

                    Next
                End If
                If intLoop = 7 Then
                    Dim fields As New ArrayList(Split(strData, " ", , CompareMethod.Binary))
                    For i As Integer = 0 To fields.Count - 1
                        Dim strActual As String = ""
                        ' There is no local Catch here: a field index beyond the arrFl7 entries
                        ' throws to the outer handler, which records the message and ends parsing.
                        Dim strDescr As String = arrFl7.Item(i).ToString

                        ' Only the first two fields are decoded; the rest are shown raw.
                        If i = 0 Then
                            ' Processor model
                            strActual = ProcessorModel(fields.Item(i).ToString)
                        ElseIf i = 1 Then
                            ' Processor clock rate
                            strActual = ProcessorClockRate(fields.Item(i).ToString)
                        End If

                        dgvLine07.Rows.Add(i + 1, fields.Item(i), strActual, strDescr)

                        If strActual = "NA" Then
                            AddError("Line 7 field " & CStr(i + 1) & " is invalid")
                        End If

                    Next
                End If
                If intLoop = 8 Then
                    Dim fields As New ArrayList(Split(strData, " ", , CompareMethod.Binary))
                    For i As Integer = 0 To fields.Count - 1
                        Dim strActual As String = ""
                        Dim strDescr As String = arrFl8(i).ToString

                        If i = 0 Then
                            ' Boolean fields
                            strActual = ToBool(fields.Item(i).ToString)
                        ElseIf i = 1 Then
                            ' Standard transceiver Type
                            strActual = TransceiverId(fields.Item(i).ToString)
                        ElseIf i = 2 Then
                            ' Field 3 is checked for the value 1 instead of being decoded, so its
                            ' decoded column stays empty.
                            If fields.Item(i).ToString <> "1" Then
                                AddError("Line 8 field " & CStr(i + 1) & " is invalid - must be 1")
                            End If
                        ElseIf i = 3 Then
                            ' Transceiver Interface Type
                            strActual = TransceiverType(fields.Item(i).ToString)
                        ElseIf i = 4 Then
                            ' Transceiver Interface Rate
                            strActual = TransceiverInterfaceRate(fields.Item(i).ToString)
                        ElseIf i = 6 Then
                            ' Processor Clock Rate
                            strActual = ProcessorClockRate(fields.Item(i).ToString)
                        End If

                        dgvLine08.Rows.Add(i + 1, fields.Item(i), strActual, strDescr)

                        If strActual = "NA" Then
                            AddError("Line 8 field " & CStr(i + 1) & " is invalid")
                        End If

                    Next
                End If
                If intLoop = 9 Then
                    Dim fields As New ArrayList(Split(strData, " ", , CompareMethod.Binary))
                    For i As Integer = 0 To fields.Count - 1
                        Dim strActual As String = ""
                        Dim strDescr As String = arrFl9(i).ToString

                        ' Only fields 3 and 5 are decoded, as booleans; the bit rates and data
                        ' bytes are shown raw.
                        If i = 2 Or i = 4 Then
                            ' Boolean fields
                            strActual = ToBool(fields.Item(i).ToString)
                        End If

                        dgvLine09.Rows.Add(i + 1, fields.Item(i), strActual, strDescr)

                        If strActual = "NA" Then
                            AddError("Line 9 field " & CStr(i + 1) & " is invalid")
                        End If

                    Next
                End If
                If intLoop = 10 Then
                    Dim fields As New ArrayList(Split(strData, " ", , CompareMethod.Binary))
                    For i As Integer = 0 To fields.Count - 1
                        Dim strActual As String = ""
                        Dim strDescr As String = arrFl10(i).ToString

                        If i = 8 Then
                            ' Boolean fields
                            strActual = ToBool(fields.Item(i).ToString)
                        ElseIf i = 9 Then
                            ' Processor clock rate
                            strActual = ProcessorClockRate(fields.Item(i).ToString)
                        End If

                        dgvLine10.Rows.Add(i + 1, fields.Item(i), strActual, strDescr)

                        If strActual = "NA" Then
                            AddError("Line 10 field " & CStr(i + 1) & " is invalid")
                        End If

                    Next
                End If

                If blnComment And strData = "" Then
                    blnComment = False
                ElseIf intLoop = 12 Then
                    ' Check for device description
                    blnComment = True
                End If

                ' Each line of the self-documentation block is measured on its own. Leading and
                ' trailing double quotes are removed, so a quoted 60-character text is 60 long and
                ' passes. Clearing blnComment stops all further length checks,
                ' so at most one such error is raised.
                If blnComment And strData.Trim(Chr(34)).Length > 60 Then
                    ' More than 60 characters in self-documentation string have been entered. Raise an error.
                    blnComment = False
                    AddError("Device self-documentation string too long")
                End If
                ' ReadLine returns Nothing at the end of the file, which ends the loop.
                strData = stmFile.ReadLine

                intLoop += 1
            End While
        Catch ex As Exception
            ' Any exception in the loop ends reading, for example a failed number conversion in
            ' EcsFlag or GetManufacturer. Lines after that point are not checked, but errors
            ' gathered so far are kept and still shown.
            Console.WriteLine(ex.Message)
            AddError("Parsing stopped, remaining lines were not checked: " & ex.Message)
        Finally
            ' Runs on both paths, so the file is released even when parsing stopped early.
            stmFile.Close()
            stmFile.Dispose()
        End Try

        ' The message box appears only when at least one error was recorded, with every error on
        ' its own line.
        If strErrors <> "" Then
            MessageBox.Show(strErrors, "Error in header definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Function GetManufacturer(ByVal HexCode As String) As Object
        ' This result is kept when no table entry matches the hex group.
        Dim strRet As String = "Unknown - Code: " & HexCode

        If CDbl(HexCode.Substring(0, 1)) < 8 Then
            ' Colons are removed first so that HexToStr sees an unbroken run of hex digit pairs.
            strRet = HexToStr(HexCode.Replace(":", ""))
            lblManu.Text = "Device name"
        Else
            lblManu.Text = "Manufacturer"
            ' The first group must be one leading character followed by "0". For example, "80"
            ' passes, while "81" or a lone "8" gives Unknown manufaturer.
            If HexCode.Split(CChar(":"))(0).Substring(1) <> "0" Then
                strRet = "Unknown manufaturer"
            Else
                ' Group index 2 is the one compared with the table's hex column, so the ID needs
                ' at least three groups.
                HexCode = HexCode.Split(CChar(":"))(2)
                For Each strMan As String In arrManufacturer
                    If strMan.Split(CChar(";"))(1) = HexCode Then
                        strRet = strMan.Split(CChar(";"))(2)
                        ' The first matching entry wins; later entries with the same hex text are
                        ' never reached.
                        Exit For
                    End If
                Next
            End If
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Turns a string of hex digit pairs into characters, one per pair; for example, "4142" gives
    ''' "AB". An empty input returns an empty string. An odd length makes the last Substring throw,
    ''' because it asks for two characters.
    ''' </summary>
    Public Function HexToStr(ByVal Data As String) As String
        Dim strString As String = ""

        For intLoop As Integer = 0 To Data.Length - 1 Step 2
            ' The &H prefix lets CInt parse the pair as hex, and ChrW then turns the value, 0 to
            ' 255, into that Unicode character.
            strString &= ChrW(CInt("&H" & Data.Substring(intLoop, 2)))
        Next

        Return strString
    End Function

    ''' <summary>
    ''' Appends to the five description lists in field order, so a description's position in its
    ''' list equals the zero-based field index used by frmAnalyze_Load.
    ''' </summary>
    Private Sub AddFields()
        ' Line 3
        ' No data provided

        ' Line 4
        ' No data provided

        ' Line 5
        ' No data provided

        ' ######################################################
        ' Populate the Arrays
        ' Line 6
        arrFl6.Add("Number of non-ECS domains. Must be set to 2. May be set to 1 for devices that are not LONMARK certified.")
        arrFl6.Add("Number of non-ECS address table entries. Set to 0 to 15 for non-ECS devices; for ECS devices, set to the actual number of address table entries or 15 (whichever is less)")
        arrFl6.Add("Handles incoming application messages.")
        arrFl6.Add("Number of static network variable declarations in the application. Set to 0 to 4096.")
        arrFl6.Add("Number of non-ECS message tags. Set to 0 to 15 for non-ECS devices; for ECS devices, set to the actual number of message tags or 15 (whichever is less).")
        arrFl6.Add("Number of network input buffers.")
        arrFl6.Add("Number of network output buffers.")
        arrFl6.Add("Number of priority network output buffers.")
        arrFl6.Add("Number of priority application output buffers.")
        arrFl6.Add("Number of application output buffers.")
        arrFl6.Add("Number of application input buffers.")
        arrFl6.Add("Network input buffer size.")
        arrFl6.Add("Network output buffer size.")
        arrFl6.Add("Application output buffer size.")
        arrFl6.Add("Application input buffer size.")
        ' The text ends in a colon and a space because frmAnalyze_Load appends the decoded
        ' ApplicationType result to it for field 16.
        arrFl6.Add("Application type: ")
        arrFl6.Add("Size of the network variable configuration table for MIP applications (not host applications) with network interface selection enabled. Set to 0 for all other applications.")
        arrFl6.Add("Number of receive transaction buffers.")
        arrFl6.Add("Number of network variable alias table entries provided by the device. Set to 0 to 8192.")
        arrFl6.Add("Relaxed binding constraints are allowed.")
        arrFl6.Add("Specifies whether the statistics-relative address references are allowed. Set to 1.")
        arrFl6.Add("Maximum size memory block that may be written at a time. For devices with flash memory, this is the flash sector size. For other devices, this value is 11 bytes.")
        arrFl6.Add("Maximum number of network variables this device supports (Field 4 + the maximum number of dynamic network variables supported by the application).")
        arrFl6.Add("Minimum network management protocol version number. Set to 0.")
        arrFl6.Add("Maximum network management protocol version number. Set to 1 for devices that support ECS commands. Otherwise, set to 0.")
        arrFl6.Add("Binding constraint level; 2 if two output network variables on the same device that are not polled by an input network variable may use the same network variable selector.")
        ' For fields 27 and 28 the grid shows the EcsFlag bit list in place of this text, because
        ' the caller replaces strDescr.
        arrFl6.Add("ECS flag 0. Set to 0 for non-ECS devices. Set to the encoded decimal value of the following bits for ECS devices.")
        arrFl6.Add("ECS flag 1. Set to 0 for non-ECS devices. Set to the encoded decimal value of the following bits for ECS devices.")
        arrFl6.Add("Reserved. Set to 0")
        arrFl6.Add("Reserved. Set to 0")
        arrFl6.Add("Reserved. Set to 0")
        arrFl6.Add("Reserved. Set to 0")
        arrFl6.Add("Number of domains. Set this to the value in field 1.")
        arrFl6.Add("Number of address table entries. For non-ECS devices, set this to the value in field 2.")
        arrFl6.Add("Number of message tags. For non-ECS devices, set this to the value in field 5.")
        arrFl6.Add("Reserved. Set to 0.")
        arrFl6.Add("Reserved. Set to 0.")
        arrFl6.Add("Reserved. Set to 0.")
        arrFl6.Add("Reserved. Set to 0.")
        arrFl6.Add("The network management version number of the device. Set to 1 if Neuron firmware is 13 or lower. Set to 2 if Neuron firmware is 14 or higher.")
        arrFl6.Add("The network management capabilities of the device. Set to 0 if Neuron firmware is 13 or lower. Set to 1 if Neuron firmware is 14 or higher.")
        arrFl6.Add("Reserved. Set to 0.")
        arrFl6.Add("The number of dynamic functional blocks supported by the device. Set to 0 if not supported. Must also specify a value in field 28.")

        ' ######################################################
        ' Line 7
        arrFl7.Add("Protocol processor model.")
        arrFl7.Add("Protocol processor clock rate")
        arrFl7.Add("System firmware major revision number encoded as a decimal integer value.")
        arrFl7.Add("Receive transaction block size in bytes.")
        arrFl7.Add("Transaction control block size in bytes.")
        arrFl7.Add("Number of bytes of on-chip RAM from the end of the system area that precedes the receive transaction blocks to the first user variable or the end of on-chip RAM, whichever comes first.")
        arrFl7.Add("Number of bytes of off-chip RAM from the end of the available RAM that may be used by the Neuron Chip firmware to the first user variable or the end of off-chip RAM, whichever comes first.")
        arrFl7.Add("Domain table entry size in bytes.")
        arrFl7.Add("Address table entry size in bytes.")
        arrFl7.Add("Network variable configuration table entry size in bytes.")
        arrFl7.Add("Number of bytes from the beginning of the domain area up to the first byte of user code in EEPROM.")
        arrFl7.Add("Network variable alias table entry size in bytes. Set to 0 if aliases are not supported in the device.")
        arrFl7.Add("The base clock rate factor. Must be set to either 10000000 or 13107200. This value combined with the protocol processor clock rate (field 2) determines the base clock rate of the device.")
        arrFl7.Add("VELNOREL Credit Indicator. Set to 0 or an empty field if VELNOREL FX must deduct a credit when commissioning this device. Set to 1 if the device does not require VELNOREL credits.")

        ' ######################################################
        ' Line 8
        arrFl8.Add("Boolean that specifies whether a standard transceiver type is used. Set to 1 if a standard transceiver type is used, otherwise set to 0.")
        arrFl8.Add("Standard transceiver type.")
        arrFl8.Add("Reserved. Set to 1.")
        arrFl8.Add("Transceiver interface type.")
        arrFl8.Add("Transceiver interface rate.")
        arrFl8.Add("Number of priority slots on the channel (0 – 127).")
        arrFl8.Add("Minimum clock rate for the channel.")
        arrFl8.Add("Average packet size in bytes.")
        arrFl8.Add("Protocol processor oscillator accuracy in parts per million.")
        arrFl8.Add("Protocol processor oscillator wakeup time in microseconds.")

        ' ######################################################
        ' Line 9
        arrFl9.Add("Channel bit rate in bits per second.")
        arrFl9.Add("Special purpose mode alternate channel bit rate in bits per second. Set to 0 for devices that do not use special purpose mode transceivers.")
        arrFl9.Add("Specifies whether a special purpose mode transceiver controls the preamble.")
        arrFl9.Add("Special purpose mode wakeup pin direction. Set to 0 for input, 1 for output. Set to 0 for devices that do not use special purpose mode transceivers.")
        arrFl9.Add("The device can override the general purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")
        arrFl9.Add("General purpose data used for special purpose mode.")

        ' ######################################################
        ' Line 10
        arrFl10.Add("Receive start delay.")
        arrFl10.Add("Receive end delay.")
        arrFl10.Add("Indeterminate time.")
        arrFl10.Add("Minimum interpacket time.")
        arrFl10.Add("Preamble length.")
        arrFl10.Add("Turnaround time (microseconds).")
        arrFl10.Add("Missed preamble time.")
        arrFl10.Add("Packet qualification time.")
        arrFl10.Add("Raw data overrides the timing values.")
        arrFl10.Add("Raw data clock rate.")
        arrFl10.Add("Raw data bytes for the communications parameters.")
        arrFl10.Add("Raw data bytes for the communications parameters.")
        arrFl10.Add("Raw data bytes for the communications parameters.")
        arrFl10.Add("Raw data bytes for the communications parameters.")
        arrFl10.Add("Raw data bytes for the communications parameters.")

    End Sub

    ''' <summary>
    ''' Only the exact text "1" is True; "0", an empty field or any other value gives False. NA is
    ''' never returned, so boolean fields never raise an invalid-field error.
    ''' </summary>
    Private Function ToBool(ByVal enc As String) As String
        If enc = "1" Then
            Return "True"
        Else
            Return "False"
        End If
    End Function

    ''' <summary>
    ''' Maps an encoded buffer count to the actual count; for example, 7 gives 11 and 15 gives 191.
    ''' Code 1 is absent, so 1, values above 15 and non-numeric text return NA, which the caller
    ''' reports as an invalid field.
    ''' </summary>
    Private Function EncodedBufferCount(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "0"
            Case "2"
                Return "1"
            Case "3"
                Return "2"
            Case "4"
                Return "3"
            Case "5"
                Return "5"
            Case "6"
                Return "7"
            Case "7"
                Return "11"
            Case "8"
                Return "15"
            Case "9"
                Return "23"
            Case "10"
                Return "31"
            Case "11"
                Return "47"
            Case "12"
                Return "63"
            Case "13"
                Return "95"
            Case "14"
                Return "127"
            Case "15"
                Return "191"
            Case Else
                Return "NA"
        End Select
    End Function

    ''' <summary>
    ''' Table lookup for buffer sizes: 0 gives 255, 2 gives 20 and 15 gives 210. Code 1 and anything
    ''' outside 0 to 15 return NA.
    ''' </summary>
    Private Function EncodedBufferSize(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "255"
            Case "2"
                Return "20"
            Case "3"
                Return "21"
            Case "4"
                Return "22"
            Case "5"
                Return "24"
            Case "6"
                Return "26"
            Case "7"
                Return "30"
            Case "8"
                Return "34"
            Case "9"
                Return "42"
            Case "10"
                Return "50"
            Case "11"
                Return "66"
            Case "12"
                Return "82"
            Case "13"
                Return "114"
            Case "14"
                Return "146"
            Case "15"
                Return "210"
            Case Else
                Return "NA"
        End Select
    End Function

    ''' <summary>
    ''' The result is appended to the field description rather than placed in the decoded column, so
    ''' an unknown code never produces NA. Code 0 and unlisted codes both read Unknown.
    ''' </summary>
    Private Function ApplicationType(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "Unknown"
            Case "1"
                Return "MIP application without a host application; no network variables or message tags"
            Case "2"
                Return "Neuron hosted application; 62 network variables and 62 aliases maximum"
            Case "3"
                Return "Host application with host selection of network variables (both ECS and non-ECS); 4096 network variables and 8192 aliases maximum"
            Case "4"
                Return "Host application with network interface selection of network variables"
            Case "5"
                Return "Reserved"
            Case "6"
                Return "Host application with network interface selection of network variables; 254 network variables and 127 aliases maximum."
            Case "7"
                Return "Neuron hosted application; 254 network variables and 127 aliases maximum."
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Splits the value into its low eight bits, lowest bit first, and lists each as True or False.
    ''' Example: "5" gives True - False - True - False - False - False - False - False. Bits above
    ''' 128 are ignored, and text that is not a whole number makes Convert.ToInt32 throw, which ends
    ''' the parse.
    ''' </summary>
    Private Function EcsFlag(ByVal enc As String) As String
        Dim iFlag As Int32 = Convert.ToInt32(enc)

        Dim flags As New ArrayList
        flags.Add((iFlag And 1) <> 0)
        flags.Add((iFlag And 2) <> 0)
        flags.Add((iFlag And 4) <> 0)
        flags.Add((iFlag And 8) <> 0)
        flags.Add((iFlag And 16) <> 0)
        flags.Add((iFlag And 32) <> 0)
        flags.Add((iFlag And 64) <> 0)
        flags.Add((iFlag And 128) <> 0)

        Dim strflags As String = "ECS flags (All False for non-ECS devices): "
        For i = 0 To 7
            strflags &= flags(i) & " - "
        Next

        ' The loop leaves a trailing " - ". The first Trim drops the final space, Trim("-") drops
        ' the dash, and the last Trim drops the space before it.
        strflags = strflags.Trim.Trim(CChar("-")).Trim
        Return strflags
    End Function

    ''' <summary>
    ''' Unlisted codes return the not-a-chip text rather than NA, so this field never raises an
    ''' invalid-field error.
    ''' </summary>
    Private Function ProcessorModel(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "Neuron 3150 Chip or FT 3150 Smart Transceiver"
            Case "1"
                Return "PL 3150 Smart Transceiver"
            Case "8"
                Return "Neuron 3120 Chip"
            Case "9"
                Return "Neuron 3120E1 Chip"
            Case "10"
                Return "Neuron 3120E2 Chip"
            Case "11"
                Return "Neuron 3120E3 Chip"
            Case "12"
                Return "Neuron 3120A20 Chip"
            Case "13"
                Return "Neuron 3120E5 Chip"
            Case "14"
                Return "Neuron CY3120E4 Chip or FT 3120 Smart Transceiver"
            Case "15"
                Return "PL 3120-E4 Smart Transceiver"
            Case "16"
                Return "Neuron CY7C53120L8 Chip"
            Case "17"
                Return "PL 3170 Smart Transceiver"
            Case "32"
                Return "FT 5000 Smart Transceiver"
            Case "33"
                Return "Neuron 5000 Chip"
            Case Else
                Return "Not a Neuron Chip or Smart Transceiver"
        End Select
    End Function

    ''' <summary>
    ''' Each step in the code doubles the rate, from 625 kHz at 1 to 40 MHz at 7. Code 0 and
    ''' anything above 7 give Unknown, not NA.
    ''' </summary>
    Private Function ProcessorClockRate(ByVal enc As String) As String
        Select Case enc
            Case "1"
                Return "625 kHz"
            Case "2"
                Return "1.25 MHz"
            Case "3"
                Return "2.5 MHz"
            Case "4"
                Return "5 MHz"
            Case "5"
                Return "10 MHz"
            Case "6"
                Return "20 MHz"
            Case "7"
                Return "40 MHz"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Unlisted codes, such as 17 or 25 to 141, return Unknown, and the caller raises no error for
    ''' them.
    ''' </summary>
    Private Function TransceiverId(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "CUSTOM"
            Case "1"
                Return "TP/XF-1250"
            Case "2"
                Return "TP/XF-78"
            Case "3"
                Return "TP/RS485-39"
            Case "4"
                Return "RF-10"
            Case "5"
                Return "PL-10"
            Case "6"
                Return "BACKPLANE"
            Case "7"
                Return "TP/FT-10"
            Case "8"
                Return "PL-20C"
            Case "9"
                Return "PL-20N"
            Case "10"
                Return "PL-30"
            Case "11"
                Return "TP/RS485-78"
            Case "12"
                Return "TP/RS485-625"
            Case "13"
                Return "TP/RS485-1250"
            Case "14"
                Return "DC-78"
            Case "15"
                Return "DC-625"
            Case "16"
                Return "DC-1250"
            Case "18"
                Return "PL-20C-LOW"
            Case "19"
                Return "PL-20N-LOW"
            Case "20"
                Return "PL-20A"
            Case "21"
                Return "PL-20A-LOW"
            Case "22"
                Return "IP-10L"
            Case "23"
                Return "IP-10W"
            Case "24"
                Return "FO-20S"
            Case "142"
                Return "DC33-78"
            Case "143"
                Return "DC33-625"
            Case "144"
                Return "DC33-1250"
            Case "145"
                Return "DC-1250/SECD"
            Case "146"
                Return "DC-2500/SECD"
            Case "152"
                Return "FO-20L"
            Case "154"
                Return "IP-852"
            Case "254"
                Return "Pyxos-FT"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 3 and 4 are not listed, so they give Unknown like any other unlisted value.
    ''' </summary>
    Private Function TransceiverType(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "Not specified"
            Case "1"
                Return "Single ended"
            Case "2"
                Return "Special purpose"
            Case "5"
                Return "Differential"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Each step halves the rate, rounded in the text, from 1.25 Mbps at 0 to 0.6 kbps at 11;
    ''' anything else gives Unknown.
    ''' </summary>
    Private Function TransceiverInterfaceRate(ByVal enc As String) As String
        Select Case enc
            Case "0"
                Return "1.25 Mbps"
            Case "1"
                Return "625 kbps"
            Case "2"
                Return "312.5 kbps"
            Case "3"
                Return "156.3 kbps"
            Case "4"
                Return "78.1 kbps"
            Case "5"
                Return "39.1 kbps"
            Case "6"
                Return "19.5 kbps"
            Case "7"
                Return "9.8 kbps"
            Case "8"
                Return "4.9 kbps"
            Case "9"
                Return "2.4 kbps"
            Case "10"
                Return "1.2 kbps"
            Case "11"
                Return "0.6 kbps"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Joins messages with a newline and adds none before the first, so the message box text has no
    ''' blank first line.
    ''' </summary>
    Private Sub AddError(ByVal err As String)
        If strErrors = "" Then
            strErrors = err
        Else
            strErrors &= Environment.NewLine & err
        End If
    End Sub
End Class
