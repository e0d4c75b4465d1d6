/*
 * Turns a LonWorks program ID, given as colon-separated hex groups, into a readable manufacturer
 * or device name. IDs whose first digit is below 8 are treated as text and decoded byte by byte,
 * with no table lookup. Other IDs are looked up in a constant table of manufacturer records packed
 * into one string, which is split afresh on every call; no other state is kept. An ID that passes
 * the format checks but finds no record, or whose first group is not 80 or 90, yields a text
 * starting with "Unknown".
 */
using System;
using System.Text;

namespace EVBETIX
{
    public partial class LonWorks
    {
        /// <summary>
        /// LonMark manufacturer codes: records are separated by "#" and hold "decimal;hex;name"
        /// </summary>
        private const string manufacturers = "104;68;ABB Gebäudetechnik AG#32;20;ABB Oy#39;27;ABB Metering SVM#91;5B;Acutherm#161;A1;Adic Co., Ltd.#171;AB;Agtatec AG#229;E5;AirTest Technologies, Inc.#83;53;Alco Controls (Copeland Corp.)#137;89;Alstom Transport SA#65;41;ALYA International Inc.#168;A8;Aquametro AG#63;3F;ATMI GmbH (MST Technology GmbH)#51;33;Auslon#160;A0;Axsys Automation#202;CA;BadgerMeter Inc. (Data Industrial Corporation)#97;61;BELIMO Automation AG#214;D6;Building Automation Products, Inc.#238;EE;Blue Earth, Inc.#93;5D;C&K Systems, Inc.#54;36;Camille Bauer AG#185;B9;Capelon AB#144;90;Capelon AB (CeTeLaB)#148;94;CAREL S.p.A.#178;B2;Carrier Corporation#145;91;CIAC#233;E9;Citylone#99;63;CNA Engineers Pte Ltd. (Hygreen Systems Pte. Ltd.)#89;59;Coactive Networks, Inc.#27;1B;Comelta#81;51;Computer Process Controls#34;22;Continental Control Sys#23;17;Control Solutions, Inc.#211;D3;Control Techniques#66;42;Cristal Controls Ltd.#96;60;CTI Products, Inc.#74;4A;Cummins Engine Co.#175;AF;Cypress Semiconductor#64;40;D&H Elektronik Anlagenbau#135;87;Daikin Applied#8;08;Danfoss#118;76;DCI Co., Ltd.#45;2D;Delmatic Ltd.#69;45;Develco Elektronik ApS#131;83;Distech Controls Inc.#103;67;Distech Controls SAS#68;44;Douglas Lighting Controls#203;CB;Draeger Safety AG & Co. KGaA#192;C0;Drucegrove Ltd.#26;1A;Eaton Electrical Inc. (MEM 250)#117;75;Eaton-Williams Group Ltd. (Vapac Humidity Control)#1;01;Echelon Corporation#248;F8;Ecosian#24;18;Efficient Building Automation Corp. (Circon)#209;D1;Electronic Theatre Controls, Inc.#222;DE;ELKA-Elektronik GmbH#46;2E;ELM Ltd.#116;74;Enel.it S.p.A.#100;64;Energy Controls International#61;3D;Enermet Oy#143;8F;ERCO Leuchten GmbH#90;5A;EWE TEL GmbH (Nodus GmbH)#1048575;FFFFF;Examples#151;97;Faiveley S.A.#149;95;FieldServer Technologies#124;7C;Firecom, Inc.#101;65;Fr. Sauter AG#80;50;Fuji Electric FA Components & Systems Co., Ltd.#198;C6;Fuji Electric Systems, Co., Ltd.#207;CF;Functional Devices, Inc.#235;EB;GD Midea Heating&Ventilating Equipment Co.,Ltd.#44;2C;GE Water Technologies (Osmonics/Lakewood)#70;46;Gebrüder Trox GmbH#174;AE;Gentec Inc.#73;49;Gesytec GmbH#206;CE;Gorenje d.d.#14;0E;Grayhill Inc.#85;55;Grundfos Management A/S#247;F7;Guangdong Rongwen Energy Science and Technology Group Co., Ltd.#210;D2;Gulf Security Technology Co. Ltd.#41;29;Hach Company#150;96;HalenSmart Company Limited#18;12;Heat-Timer Corporation#5;05;Helvar#163;A3;HERMOS Informatik GmbH#205;CD;Hitachi Ltd.#12;0C;Honeywell International, Inc. (12)#131084;2000C;Honeywell International, Inc. (12) - Field Programmed#55;37;Honeywell International, Inc. (55)#241;F1;Honeywell International, Inc. (E-Mon)#59;3B;Honeywell International, Inc. (Analytics)#240;F0;Hoshizaki America#199;C7;Hubbell Building Automation, Inc.#36;24;Hubbell Incorporated (Delaware) Wiring Device-Kellems#108;6C;Hüppelux (Hüppe Form)#231;E7;Hunter Douglas#28;1C;HyCal#139;8B;Hyundai Autonet Co., Ltd.#3;03;IBM#132;84;IDEC Corporation#9;09;IEC Intelligent Technologies#169;A9;Infranet Partners Limited#176;B0;Intellicom Innovation AB#125;7D;Intermoco Ltd. (Australon Enterprises)#60;3C;iPLON GmbH#225;E1;ISDE#11;0B;ISH#193;C1;Janitza electronic GmbH#17;11;Johnson Controls, Inc.#33;21;Johnson Controls/ESUSA#10;0A;Kaba Benzing GmbH (10)#52;34;Kaba Benzing GmbH (52)#184;B8;Kaifa Technology Co. Ltd.#173;AD;Kamstrup A/S#84;54;Kele & Associates#164;A4;Kieback & Peter GmbH & Co KG#111;6F;KITZ Corporation#127;7F;Knorr Brake Corp.#130;82;Kongsberg anaLogic AS#75;4B;Landert-Motoren AG (Tormax)#120;78;Legrand#232;E8;Lennox Industries#77;4D;Levec, Inc.#13;0D;Leviton Manufacturing Co.#204;CC;LG Electronics#50;32;Lighthouse Industries Ltd.#43;2B;Linton Systems#182;B6;Lochinvar Corporation#159;9F;LonMark Technical Staff#1047948;FFD8C;LonMark - AFS1#215;D7;LOYTEC electronics GmbH#218;DA;LS Industrial Systems Co., Ltd.#138;8A;Luminator#106;6A;LUXMATE Controls GmbH#200;C8;M+W Zander Facility Engineering GmbH#245;F5;Mangelberger Elektrotechnik GmbH#107;6B;Matrix Controls Pte. Ltd.#37;25;McQuay International#126;7E;MEIKOSHA Co., Ltd.#58;3A;Mentzel & Krutmann GmbH#166;A6;Microlab Sistemi S.r.l.#187;BB;MicroTask#162;A2;Mitsubishi Electric Corp.#2;02;Motorola, Inc.#35;23;MSR-Electronic-GmbH#223;DF;M-SYSTEM CO., LTD.#219;DB;Nanjing Lianhong Automation Co. Ltd.#146;92;Network-Controls Pte. Ltd.#98;62;NeuroLogic Research Corporation#181;B5;NICO Technology, Inc.#186;BA;OAS, Inc.#194;C2;Oiles Corporation#208;D0;Onicon Incorporated#62;3E;ORAS Oy#190;BE;Orion C&I Corporation#196;C4;Osaki Electric Co., Ltd.#113;71;Panasonic Electric Works Co., Ltd.#226;E2;Paragon Controls#40;28;PentaControl AG (Bircher Gebäudetechnik AG)#140;8C;PDL Industries Ltd.#47;2F;Philips Lighting B.V.#212;D4;Phoenix Controls Corporation#228;E4;PIC Electronics#141;8D;Plexus Technology Limited#30;1E;Power Measurement Ltd.#56;38;Programmed Water Technologies / Sloan Valve (56)#183;B7;Programmed Water Technologies / Sloan Valve (183)#243;F3;Programmed Water Technologies / Sloan Valve (243)#188;BC;PureChoice, Inc.#217;D9;Quantum Automation Pte Ltd.#195;C3;Quark Communications Inc.#180;B4;Raypak, Inc. (Rheem)#122;7A;Regin AB#53;35;Richards-Zeta Building Intelligence#72;48;Riken Keiki Co., Ltd.#136;88;Rockwell Automation#48;30;Safegard Systems Ltd. (NT Software Ltd)#115;73;Samson AG#191;BF;Samsung Electronics Co., Ltd.#110;6E;Samsung Heavy Industries Co., Ltd.#234;EA;Samsung SDS#4;04;Schlumberger (SILD)#16;10;Schneider Electric (Andover)#31;1F;Schneider Electric (CSI)#6;06;Schneider Electric (Lexel Group)#224;E0;Schneider Electric (Lexel/Merten)#21;15;Schneider Electric (Moeller/SVEA)#227;E3;Schneider Electric (Merten/SVEA)#20;14;Schneider Electric (Power)#19;13;Schneider Electric (TAC AB)#22;16;Schneider Electric (TAC LLC)#197;C5;Schneider Electric (Viconics Electronics Inc.)#49;31;Seaboard Process Controls, Inc.#246;F6;Secyourit GmbH#179;B3;Shanghai ChangXiang Computer Co., Ltd#177;B1;Shikoku Instrumentation Co., Ltd.#25;19;Siemens BT#114;72;Siemens BT (Korea)#129;81;Siemens BT (North America and Asia-Pacific)#105;69;Siemens BT (Staefa Controls USA)#242;F2;Simon, S.A.#220;DC;Siteco Control GmbH#15;0F;Smart Controls#201;C9;Solidyne Corp.#82;52;Somfy#92;5C;Sontay Open Systems, Ltd.#216;D8;SPI Systems Ltd.#230;E6;SPEGA - Spelsberg Gebaudeautomation GmbH + Co. KG#170;AA;Stifab Farex AB#172;AC;Surf Networks, Inc.#94;5E;SysMik GmbH Dresden#102;66;Telda Electronics#165;A5;Terasaki Electric Co., Ltd.#167;A7;The Watt Stopper#239;EF;Theben HTS AG#7;07;TMI#76;4C;Toshiba Corporation#78;4E;Toshiba Info Systems (Japan)#133;85;Toshiba Lighting & Technology Corporation#42;2A;Trane#29;1D;Trend Control Systems Ltd (Novar Trend)#142;8E;Tridium, Inc.#244;F4;Trustbridge#71;47;TSI Incorporated#213;D5;VaCom Technologies#189;BD;Vacon Plc#38;26;Vaisala Oy#147;93;Valvcon Corporation#237;ED;Veris Industries#128;80;Viessmann Werke GmbH u. Co.#236;EC;Vossloh-Schwabe Deutschland GmbH#221;DD;Voyant Solutions, LLC#121;79;Wabtec Corporation#112;70;WAGO#87;57;WAREMA electronic GmbH#123;7B;Watanabe Electric Industry Co., Ltd.#95;5F;Yamatake Corporation#57;39;Yaskawa Electric America#67;43;Yokogawa Electric Corporation#119;77;York International#86;56;Zone Controls#79;4F;zzz - reserved-0004F#88;58;zzz - reserved-00058#109;6D;zzz - reserved-0006D#134;86;zzz - reserved-00086#65280;FF00;zzz - reserved-0FF00";

        /// <summary>
        /// Returns the manufacturer or device name for a program ID made of colon-separated hex
        /// groups ("80:00:0C:01:..."). A first digit below 8 means the ID is a device name written
        /// as hex pairs; otherwise the first group must be "80" or "90" and the third group is the
        /// manufacturer code, compared as text with the hex column of the table.
        /// </summary>
        private static string ManufacturerFromProgramId(string programId)
        {
            if (Convert.ToDouble(programId.Substring(0, 1)) < 8)
            {
                StringBuilder name = new StringBuilder();
                // Removing the colons leaves an even run of hex digits when every group has two,
                // e.g. "41:42:43" becomes "414243".
                string hex = programId.Replace(":", "");
                for (int i = 0; i < hex.Length; i += 2)
                {
                    // Each pair is read in base 16 and cast to a char, so "414243" yields "ABC".
                    // An odd number of digits ends with a Substring that reaches past the end and
                    // throws ArgumentOutOfRangeException.
                    name.Append((char)Convert.ToInt32(hex.Substring(i, 2), 16));
                }
                return name.ToString();
            }

            // Dropping the first character of the first group must leave exactly "0". Since only 8
            // or 9 can lead here, this accepts "80" and "90" and rejects e.g. "81", "8" or "800".
            if (programId.Split(':')[0].Substring(1) != "0")
            {
                return "Unknown manufacturer";
            }

            // The third group is the manufacturer code, e.g. "0C" for "80:00:0C:50:...". An ID
            // with fewer than three groups throws IndexOutOfRangeException here.
            string code = programId.Split(':')[2];
            // Records are tried in their stored order, so the first record with a matching code
            // wins.
            foreach (string manufacturer in manufacturers.Split('#'))
            {
                // The code is compared as exact text with the second field, the hex column, so
                // case and leading zeros count. For example, "0c" or "C" does not match a record
                // stored as "0C", and a record whose hex field is longer than two digits only
                // matches a group of that same length.
                if (manufacturer.Split(';')[1] == code)
                {
                    // The third field is the name, returned without its decimal or hex code.
                    return manufacturer.Split(';')[2];
                }
            }
            // The whole program ID, not just the code, is appended so the unmatched input stays
            // visible.
            return "Unknown - Code: " + programId;
        }
    }
}
