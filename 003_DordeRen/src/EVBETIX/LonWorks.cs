/*
 * Turns trace log lines from a TraceLogReader into LonWorksTelegram records and a per-address
 * LonWorksDevice list. ParseLonWorksLines keeps the lines from the nsp.pin.lon.comm.Log plugin
 * that carry a ' ->]' or ' <-]' marker. It passes each one through SetDefaultData, ProcessDevice,
 * Get.MessageInfo and UpdateDevice, in that order. ProcessDevice hands the device's last
 * transmitted code to Get.MessageInfo through ReplyToMessage, and UpdateDevice finds the device by
 * the DeviceId that ProcessDevice assigned. The nested static Get class cuts fixed character
 * positions out of each line and maps hex codes to readable labels.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Text;

namespace EVBETIX
{
    /// <summary>
    ///  This is the base class for LonWorks telegrams parsed from the log file using the TraceLogReader class
    /// </summary>
    public partial class LonWorks
    {
        //Initialize Private Data
        private string lastError;
        /// <summary>
        /// Index into traceLogLines of the line being parsed. It is kept in a field, not just the
        /// loop variable, so that the catch block in ParseLonWorksLines, which sits outside the
        /// loop, can still report which line threw.
        /// </summary>
        private int itemNumber;
        /// <summary>
        /// Starts false and is only replaced by the value Get.Ids returns. That value is either the
        /// one passed in or true, so once any telegram carries a subnet/node address the flag stays
        /// true for the rest of this object's life.
        /// </summary>
        private bool containsSubnetNode;
        /// <summary>
        /// ParseLonWorksLines reads this list by index, and its catch block indexes it again to
        /// quote the failing line's Content.
        /// </summary>
        private List<TraceLogLine> traceLogLines;           //from TraceLogReader loaded in contrusctor
        /// <summary>
        /// Telegrams in the order their lines were parsed. Each TelegramId is the list count at the
        /// time the telegram was created, so it equals the telegram's position here.
        /// </summary>
        private List<LonWorksTelegram> lonWorksTelegrams;
        /// <summary>
        /// Devices in order of first appearance. Each DeviceId is the list count at creation, so
        /// lonWorksDevices[id] finds the device; UpdateDevice depends on this.
        /// </summary>
        private List<LonWorksDevice> lonWorksDevices;

        //Initialize Public Data
        #region Public Member Variable Accessors
        public string LastError
        {
            get
            {
                return this.lastError;
            }
        }
        public bool ContainsSubnetNode
        {
            get
            {
                // True once Get.Ids has met a slash address such as [1/5] in any parsed line.
                return this.containsSubnetNode;
            }
        }
        /// <summary>
        /// Returns the list itself, so changes a caller makes to it and telegrams added by later
        /// parsing are both seen through the same reference.
        /// </summary>
        public List<LonWorksTelegram> LonWorksTelegrams
        {
            get
            {
                return this.lonWorksTelegrams;
            }
        }
        public List<LonWorksDevice> LonWorksDevices
        {
            get
            {
                // Like LonWorksTelegrams, this returns the live list that ProcessDevice appends to
                // and UpdateDevice indexes into.
                return this.lonWorksDevices;
            }
        }
        #endregion
        /// <summary>
        /// Constructor for LonWorks class - requires a TraceLogReader object with read trace log lines 
        /// </summary>
        /// <param name="tlr"></param>
        public LonWorks(TraceLogReader tlr)
        {
            // Only the list reference is stored here. No parsing happens until ParseLonWorksLines
            // is called, and the telegram and device lists start empty.
            this.traceLogLines = tlr.TraceLogLines; //list of TraceLogLine loaded from TraceLogReader
            this.lonWorksTelegrams = new List<LonWorksTelegram>();
            this.lonWorksDevices = new List<LonWorksDevice>();
        }

        /// <summary>
        /// Returns true when every line was handled and false on the first exception, after filling
        /// LastError. Telegrams and devices produced before the failing line stay in their lists.
        /// Neither list is cleared on entry, so a second call appends a fresh copy of every
        /// telegram and raises the device counters again.
        /// </summary>
        public bool ParseLonWorksLines()
        {
            try
            {
                //Iterate through every log line
                for (int i = 0; i < this.traceLogLines.Count(); i++)
                {
                    // This is the list position, which the catch block uses both in the message
                    // text and to look up the line's Content.
                    itemNumber = i; //for error reporting

                    // Both filter tests must hold: the marker and length test in
                    // ContainsParsableData, and an exact, case-sensitive match on the plugin name.
                    // Other lines are skipped without creating a telegram.
                    TraceLogLine currTLL = traceLogLines[i];

                    // filter to check for parseable lines
                    if (ContainsParsableData(currTLL.Content)
                        && currTLL.Plugin == "nsp.pin.lon.comm.Log")
                    {
                        // The id is taken from the count before the Add at the end of this block,
                        // so ids run 0, 1, 2 and so on with no gaps, even when lines are skipped.
                        LonWorksTelegram lwt = new LonWorksTelegram(this.lonWorksTelegrams.Count());

                        // Fills the header fields, direction, message and service type, code,
                        // addresses and payload. Every later step reads values set here.
                        SetDefaultData(
                            ref lwt,
                            currTLL);

                        // Must run before MessageInfo. For a received telegram it copies the
                        // device's last transmitted code into ReplyToMessage, which MessageInfo
                        // uses to pair replies with requests and isLacNet uses to recognise LacNet
                        // replies.
                        ProcessDevice(
                            ref lwt);    

                        // Classifies the telegram and fills Information and Content, plus flags
                        // and identity fields such as Error, LacNet, AppMessage, DeviceType or
                        // NeuronId.
                        Get.MessageInfo(
                            ref lwt);  

                        // Runs after MessageInfo so that the Error, LacNet and identity fields it
                        // copies onto the device are already decoded.
                        UpdateDevice(
                            ref lwt);    

                        // The telegram is added only after all four steps succeed. A throw in any
                        // step leaves it out of the list and ends the loop.
                        lonWorksTelegrams.Add(lwt);
                    }
                }

                // Reached only when no line threw.
                return true;
            }
            catch (Exception ex)
            {
                // Builds a three-part message separated by newlines: the exception text, the
                // failing list index and that line's raw content.
                this.lastError = "Error: " + ex.Message + "\nItem Number: " + itemNumber + "\nItem Content: " + traceLogLines[itemNumber].Content;
                return false;
            }
        }

        /// <summary>
        /// Rejects short lines before looking for markers, so that the fixed columns Get.Ids slices
        /// (19 to 34) exist. A 39-character line is dropped even when it carries a direction
        /// marker.
        /// </summary>
        private bool ContainsParsableData(string content)
        {
            if (content.Length < 40)
                return false;

            // Either arrow marker makes the line parseable. Get.Direction uses the same two
            // markers, so every line accepted here gets Tx or Rx, never NA.
            if (content.Contains(" ->]") || content.Contains(" <-]"))
                return true;

            return false;
        }

        /// <summary>
        /// Order matters here. Get.Ids picks the address column from the ServiceType that
        /// MessageServiceCode sets. Get.Data then finds the payload using the TransactionId and
        /// DeviceAddressLog that Get.Ids sets.
        /// </summary>
        private void SetDefaultData(ref LonWorksTelegram lwt, TraceLogLine tll)
        {
            // Header values are copied straight from the log line; the parsed content fields
            // follow.
            lwt.LineNumber = tll.LineNumber;
            lwt.Handle = tll.Handle;
            lwt.Plugin = tll.Plugin;
            lwt.TimeStamp = tll.TimeStamp;

            //get direction ->] or <-]
            lwt.Direction = Get.Direction(tll.Content);

            // Sets MessageType, ServiceType and either NvId or Code. The Get.Ids call that follows
            // feeds back into containsSubnetNode. The payload is then stored twice, as logged and
            // with every space removed, because the hex decoders index DataNoSpaces at two
            // characters per byte.
            Get.MessageServiceCode(ref lwt, tll);

            //Get subnet,node as integers, and as text as displayed in log record
            containsSubnetNode = Get.Ids(ref lwt, tll, containsSubnetNode);

            //Get data fields
            Get.Data(ref lwt, tll);

            //data without spaces for LacNet and other message types
            lwt.DataNoSpaces = lwt.Data.Replace(" ", "");
        }

        /// <summary>
        /// This module tracks the list of devices on the LonWorks network
        /// </summary>
        /// <param name="lwt">
        /// Telegram to assign to a device
        /// </param>
        private void ProcessDevice(ref LonWorksTelegram lwt)
        {
            // Linear search on the normalised DeviceAddress text; the first device with an equal
            // string wins. Because Get.Ids rewrites slash addresses to three-digit form, [1/5] and
            // [01/005] land on the same device.
            foreach (LonWorksDevice device in lonWorksDevices)
            {
                if (device.DeviceAddress == lwt.DeviceAddress)
                {
                    // Links the telegram to the existing device through the device's list index.
                    lwt.DeviceId = device.DeviceId;

                    // A transmitted telegram stores its code on the device. The next received,
                    // non-CMP telegram from the same address is then read as its reply.
                    if (lwt.Direction == "Tx")
                    {
                        device.Tx += 1;
                        device.ReplyToMessage = lwt.Code;
                    }
                    else if (lwt.Direction == "Rx" && lwt.MessageType != "CMP")
                    {
                        // Received completion events (MessageType CMP) are not counted as Rx and
                        // do not take the pending code. Example: a Tx with Code 61 to [001/005],
                        // then an Rx with Code 21 from [001/005]. The Rx gets ReplyToMessage 61,
                        // and MessageInfo routes it to NetworkManagementCommandOK.
                        device.Rx += 1;
                        lwt.ReplyToMessage = device.ReplyToMessage;
                    }

                    // Returning here skips the creation path below, so each address gets at most
                    // one device.
                    return;
                }
            }

            //if no device found add a new one
            LonWorksDevice newDevice = new LonWorksDevice(this.lonWorksDevices.Count());
            
            // The new DeviceId is the current count, which becomes the device's index once the Add
            // at the end of this method runs.
            lwt.DeviceId = newDevice.DeviceId;
            newDevice.DeviceAddress = lwt.DeviceAddress;
            // Subnet and Node are copied as Get.Ids set them. For addresses without a slash they
            // stay at the telegram's default of 0.
            newDevice.Subnet = lwt.Subnet;
            newDevice.Node = lwt.Node;

            // The first telegram from an address is counted the same way as later ones. A received
            // one has no earlier Tx to pair with, so its ReplyToMessage keeps the empty string set
            // by the LonWorksTelegram constructor.
            if (lwt.Direction == "Tx")
            {
                    newDevice.Tx += 1;
                    newDevice.ReplyToMessage = lwt.Code;
            }
            else if (lwt.Direction == "Rx" && lwt.MessageType != "CMP")
            {
                    newDevice.Rx += 1;
            }

            lonWorksDevices.Add(newDevice);
        }

        /// <summary>
        /// Merges the decoded facts from one telegram into its device. Error counts add up, and
        /// LacNet only turns on. Each identity string is replaced only by a non-empty value, so the
        /// device keeps the most recent non-empty value seen for that field.
        /// </summary>
        private void UpdateDevice(ref LonWorksTelegram lwt)
        {
            // Direct index lookup. It depends on ProcessDevice having set DeviceId to this
            // device's position in the list.
            LonWorksDevice device = lonWorksDevices[lwt.DeviceId];

            if (lwt.Error)
            {
                device.Errors += 1;
            }

            if (lwt.LacNet)
            {
                device.LacNet = true;
            }

            // Null and empty both mean nothing was decoded, so a telegram that says nothing about
            // the type does not wipe a value learned from an earlier one.
            if (lwt.DeviceType != null && lwt.DeviceType != "")
            {
                device.DeviceType = lwt.DeviceType;
            }
            if (lwt.DeviceVersion != null && lwt.DeviceVersion != "")
            {
                device.DeviceVersion = lwt.DeviceVersion;
            }
            if (lwt.ProgramId != null && lwt.ProgramId != "")
            {
                device.ProgramId = lwt.ProgramId;
            }
            if (lwt.NeuronId != null && lwt.NeuronId != "")
            {
                device.NeuronId = lwt.NeuronId;
            }
            if (lwt.Manufacturer != null && lwt.Manufacturer != "")
            {
                device.Manufacturer = lwt.Manufacturer;
            }
        }

        private partial class Get
        {
            /// <summary>
            /// Lower-casing does not change the arrow markers, so this matches the check in
            /// ContainsParsableData. The Tx marker is tested first, so a line holding both arrows
            /// counts as Tx. NA is returned only for lines with neither marker, and
            /// ParseLonWorksLines has already filtered those out.
            /// </summary>
            public static string Direction(string content)
            {
                if (content.ToLower().Contains(" ->]"))
                    return "Tx";
                if (content.ToLower().Contains(" <-]"))
                    return "Rx";
                return "NA";
            }

            /// <summary>
            /// Reads the message type from the first bracket and the service code from the second
            /// bracketed field. It runs before any other field is parsed, because Get.Ids and
            /// Get.MessageInfo depend on these values.
            /// </summary>
            public static void MessageServiceCode(ref LonWorksTelegram lwt, TraceLogLine tll)
            {
                // check XIF
                // get message type (CMP, CRQ, MSG, RSP)
                // is this a [XIF xx] message
                string content = tll.Content;

                // The substring starts after the first character and runs for as many characters
                // as the index of the first space, so it ends with that space, which Trim removes.
                // Example: content beginning '[CMP x' gives IndexOf(' ') = 4, Substring(1, 4) =
                // 'CMP ', and MessageType 'CMP'.
                lwt.MessageType = tll.Content.Substring(1, content.IndexOf(' ')).Trim();

                // Takes the piece after the first '] [' separator and cuts it at the next ']'.
                // Content without any '] [' makes index [1] throw, which ends the whole parse and
                // sets LastError.
                string msgCode = content.Split(new string[] { "] [" }, StringSplitOptions.None)[1].Split(new char[] { ']' })[0];

                // Service codes starting with 'xif', in any case, mark a network-variable
                // telegram. ServiceType becomes NV and the last space-separated word is parsed as
                // a decimal index, so 'XIF 12' gives NvId 12; a non-numeric last word throws. Code
                // is not set on this path and stays null.
                if (msgCode.ToLower().StartsWith("xif"))
                {
                    lwt.ServiceType = "NV";
                    lwt.NvId = Convert.ToInt32(msgCode.Split(' ').Last());
                }
                else
                {
                    // For every other telegram, Code is the text after the first '[' in the same
                    // second piece. For a piece 'X [61', Code is '61', which Get.MessageInfo later
                    // parses as hex.
                    lwt.ServiceType = msgCode.Trim();
                    lwt.Code = content.Split(new string[] { "] [" }, StringSplitOptions.None)[1].Split(new char[] { '[' })[1];
                }
            }

            public static bool Ids(ref LonWorksTelegram lwt, TraceLogLine tll, bool containsSubnetNode)
            {
                ushort addrStart = 33;    // all should have this index except for an NV
                if (lwt.ServiceType == "NV")
                {
                    addrStart = 34;
                }

                // TransactionId is the 14 characters at columns 19 to 32, trimmed.
                // DeviceAddressLog is the first space-separated word from the address column on,
                // after leading spaces are trimmed, so it can be a bracketed sub/node pair or a
                // bare id.
                lwt.TransactionId = tll.Content.Substring(19,14).Trim();
                lwt.DeviceAddressLog = tll.Content.Substring(addrStart).Trim().Split(new char[] { ' ' })[0].Trim();

                // A space exactly at the address column is the normal layout. Anything else there
                // means the other layout described below; the line gets the fixed label [No S/N]
                // and the subnet flag is left unchanged.
                if (tll.Content.Substring(addrStart, 1) != " ")
                {
                    // This is either not an end device and can't be seen at the NSP level. It will be a relative node id.
                    // This applies to messages like SECURITY and FILE XFER
                    lwt.DeviceAddress = "[No S/N]";
                    return containsSubnetNode;
                }
                else if (lwt.ServiceType == "NV")
                {
                    // Network-variable telegrams in the normal layout are all attributed to a
                    // single [LocalNode] device, whatever address is logged.
                    lwt.DeviceAddress = "[LocalNode]";
                    return containsSubnetNode;
                }

                // Only slash addresses set Subnet and Node and switch the subnet flag to true.
                if (lwt.DeviceAddressLog.Contains("/"))
                {
                    // if there is a /, this device address is a subnet/node address
                    // depending on the length of the subnet id the log can have [xx/xx] or [xxx/xxx]
                    // so formatting is necessary to display an id of [XXX/XXX] uniformly
                    string adr = lwt.DeviceAddressLog.Replace("[", "").Replace("]", "");

                    // Leading zeros are trimmed from each part. A part that is exactly '0' is left
                    // alone. A part of only zeros, such as '00', trims to empty, and PadLeft(1,
                    // '0') turns it back into '0', so Convert.ToInt16 gets at least one character.
                    string sub = adr.Split('/')[0];
                    if (sub != "0")
                    {
                        sub = sub.TrimStart(new char[]{'0'}).PadLeft(1, '0');
                    }

                    string nod = adr.Split('/')[1];
                    if (nod != "0")
                    {
                        nod = nod.TrimStart(new char[] { '0' }).PadLeft(1, '0');
                    }

                    // Example: a logged [01/005] becomes Subnet 1, Node 5 and DeviceAddress
                    // [001/005]. The fixed three-digit format is what lets ProcessDevice match
                    // differently padded forms of one address.
                    lwt.Subnet = Convert.ToInt16(sub);
                    lwt.Node = Convert.ToInt16(nod);
                    lwt.DeviceAddress = "[" + lwt.Subnet.ToString("000") + "/" + lwt.Node.ToString("000") + "]";

                    return true;
                }

                // otherwise this address is a node id or unique number or RH0xffffffff for Broadcast
                lwt.DeviceAddress = lwt.DeviceAddressLog;

                // Other addresses are kept exactly as logged, including the broadcast text that
                // DeviceAddressToString later shows as [Broadcast]. The subnet flag passes through
                // unchanged.
                return containsSubnetNode;
            }

            /// <summary>
            /// Extracts the payload text after the address. If the logged address has no '[',
            /// everything after the first occurrence of TransactionId in the line is taken,
            /// untrimmed. Otherwise the text after the first occurrence of DeviceAddressLog is cut
            /// at the next '[' and trimmed, which drops any trailing bracketed field.
            /// </summary>
            public static void Data(ref LonWorksTelegram lwt, TraceLogLine tll)
            {
                if (!lwt.DeviceAddressLog.Contains("["))
                {
                    lwt.Data = tll.Content.Substring(tll.Content.IndexOf(lwt.TransactionId) + lwt.TransactionId.Length);
                    return;
                }
                lwt.Data = tll.Content.Substring(tll.Content.IndexOf(lwt.DeviceAddressLog) + lwt.DeviceAddressLog.Length).Split(new char[] {'['})[0].Trim();
            }

            /// <summary>
            /// The checks run in a fixed order and the first match wins: CMP, NV, LacNet, the 5x
            /// and 6x/7x code families, the network-variable range, application codes, then failure
            /// (0x/1x) and success (2x/3x) replies paired through ReplyToMessage. Reordering them
            /// changes results; code 23, for example, can be LacNet, a success reply or an
            /// application code.
            /// </summary>
            public static void MessageInfo(ref LonWorksTelegram lwt)
            {
                long msgCode = -1;
                long replyMsgCode = -1;

                // Codes shorter than two characters stay at -1, which the application tests below
                // treat as having no code. Example: Code '8F' parses to 143 and falls in the 128
                // to 255 network-variable range.
                if (lwt.Code != null && lwt.Code.Length >= 2)
                {
                    msgCode = Convert.ToInt32(lwt.Code, 16);
                }

                // ReplyToMessage starts as the empty string, so a received telegram with no
                // earlier Tx keeps replyMsgCode at -1.
                if (lwt.ReplyToMessage != null && lwt.ReplyToMessage.Length >= 2)
                {
                    replyMsgCode = Convert.ToInt32(lwt.ReplyToMessage, 16);
                }

                if (lwt.MessageType == "CMP")
                {
                    lwt.Information = "Completion Event";
                    return;
                }

                // NV telegrams return here, before Code is read. They are the only telegrams whose
                // Code is never assigned, so the StartsWith calls below always see a value.
                if (lwt.ServiceType == "NV" || lwt.MessageType.ToLower() == "nv!" || lwt.MessageType.ToLower() == "nv?")
                {
                    lwt.Information = "XIF index " + lwt.NvId;
                    return;
                }

                // LacNet detection runs before the code-family tests, so a code-23 telegram that
                // isLacNet accepts never reaches the success-reply branch below.
                if (isLacNet(lwt))
                {
                    LacNetCommand(ref lwt);
                    return;
                }

                // Codes 5x are network diagnostic requests and 6x/7x are network management
                // requests, matched on the first hex digit of the text.
                if (lwt.Code.StartsWith("5"))
                {
                    NetworkDiagnosticCommand(ref lwt);
                    return;
                }

                if (lwt.Code.StartsWith("6") || lwt.Code.StartsWith("7"))
                {
                    NetworkManagementCommand(ref lwt);
                    return;
                }

                // Reached only when the first digit was not 5, 6 or 7. Codes 80 to FF are reported
                // as network variable messages.
                if (msgCode >= 128 && msgCode <= 255)
                {
                    lwt.Information = "Network Variable Message";
                    return;
                }

                // Transmitted codes up to 3E hex (62) count as application messages. Example: a Tx
                // with Code '1A' gives msgCode 26 and is marked AppMessage.
                if (lwt.Direction == "Tx" && msgCode != -1 && msgCode <= 62)
                {
                    lwt.Information = "Application Message";
                    lwt.AppMessage = true;
                    return;
                }

                // A received code in that range counts as an application message only when the
                // pending request was also in that range. An Rx 21 replying to a Tx 61 has
                // replyMsgCode 97, so it falls through to the reply branches.
                if (lwt.Direction == "Rx" && msgCode != -1 && msgCode <= 62 && replyMsgCode != -1 && replyMsgCode <= 62)
                {
                    lwt.Information = "Application Message";
                    lwt.AppMessage = true;
                    return;
                }

                // Failure replies (first digit 0 or 1) are decoded by the table that matches the
                // request family in ReplyToMessage. When the request belongs to neither family,
                // Information stays null.
                if (lwt.Code.StartsWith("0") || lwt.Code.StartsWith("1"))
                {
                    //failed completion of the request
                    string replyTo = lwt.ReplyToMessage;
                    if (replyTo.StartsWith("5"))
                    {
                        NetworkDiagnosticCommandError(ref lwt);
                        return;
                    }
                    if (replyTo.StartsWith("6") || replyTo.StartsWith("7"))
                    {
                        NetworkManagementCommandError(ref lwt);
                        return;
                    }
                }
                else if (lwt.Code.StartsWith("2") || lwt.Code.StartsWith("3"))
                {
                    //successful completion of the request
                    string replyTo = lwt.ReplyToMessage;
                    // Success replies (first digit 2 or 3) use the same pairing, with the OK
                    // tables.
                    if (replyTo.StartsWith("5"))
                    {
                        NetworkDiagnosticCommandOK(ref lwt);
                        return;
                    }
                    if (replyTo.StartsWith("6") || replyTo.StartsWith("7"))
                    {
                        NetworkManagementCommandOK(ref lwt);
                    }
                }
            }

            /// <summary>
            ///  Checks whether the telegram carries a LacNet command
            /// </summary>
            private static bool isLacNet(LonWorksTelegram lwt)
            {
                // Decides from the payload's first byte and the code/reply pairing whether the
                // telegram is LacNet. The result controls whether LacNetCommand decodes it.
                long lacNetCode = -1;

                // A first payload byte from 00 to 0D rules LacNet out, whatever the code; a
                // payload starting '0A' gives 10 and returns false. The first two characters must
                // be hex digits, or the parse throws and ends the run.
                if (lwt.DataNoSpaces.Length >= 2)
                {
                    //Get first two Hex digits
                    lacNetCode = Convert.ToInt32((lwt.DataNoSpaces.Substring(0, 2)), 16);

                    if (lacNetCode >= 0 && lacNetCode <= 9)
                    {
                        return false;
                    }

                    if (lacNetCode >= 10 && lacNetCode <= 13)
                    {
                        return false;
                    }
                }

                // Only code 23 is treated as LacNet. That covers every Tx with that code, and an
                // Rx with that code when the pending request was also 23 or there was none.
                if (lwt.Direction == "Tx" && lwt.Code == "23")
                {
                    return true;
                }

                if (lwt.Direction == "Rx" && lwt.Code == "23" && lwt.ReplyToMessage == "23")
                {
                    return true;
                }

                if (lwt.Direction == "Rx" && lwt.Code == "23"
                    && (lwt.ReplyToMessage == "" || lwt.ReplyToMessage == null))
                {
                    return true;
                }

                // A received MSG with code 23 whose payload begins with A0 also counts; A0 is the
                // alarm command decoded in LacNetCommand.
                if (lwt.Direction == "Rx" && lwt.Code == "23"
                    && lwt.MessageType == "MSG"
                    && lwt.DataNoSpaces.Length >= 4
                    && lwt.DataNoSpaces.Substring(0, 2) == "A0")
                {
                    return true;
                }

                return false;
            }


            /// <summary>
            /// Section for checking LacNet codes
            /// </summary>
            private static void LacNetCommand(ref LonWorksTelegram lwt)
            {
                // Marks the telegram so that UpdateDevice flags its device as LacNet. The command
                // is the first payload byte as two characters. The switch compares that text
                // exactly, so labels such as 6A match only in that letter case. A payload shorter
                // than one byte gives the empty command, which is reported as a plain completion.
                lwt.LacNet = true;

                if (lwt.DataNoSpaces.Length < 2)
                {
                    lwt.LacNetCommand = "";
                }
                else
                {
                    lwt.LacNetCommand = lwt.DataNoSpaces.Substring(0, 2);
                }

                // A received payload whose second byte is 01 marks an error. Cases below that
                // write Content replace this text, but Error stays true.
                if (lwt.Direction == "Rx" && lwt.DataNoSpaces.Length >= 4 && lwt.DataNoSpaces.Substring(2, 2) == "01")
                {
                    lwt.Error = true;
                    lwt.Content = "Completion Event Failure";
                }

                // Every case sets Information. Most cases only label the command; those that
                // decode the payload first check its length and usually its direction.
                switch (lwt.LacNetCommand)
                {
                    case "":
                        lwt.Information = "LacNet [OK] Completion Event";
                        break;
                    case "10":
                        //a0 10 0A 0001 05 5A455434363739353532
                        lwt.Information = "LacNet [10] IAm Heartbeat";
                        // The name length byte sits at characters 6-7 and the name's hex starts at
                        // 8, two characters per byte. Example: a length byte of '03' reads 6 hex
                        // characters from index 8 and turns them into text.
                        if (lwt.DataNoSpaces.Length > 8)
                        {
                            int nameLength = Convert.ToInt32(lwt.DataNoSpaces.Substring(6, 2), 16);
                            string nameString = lwt.DataNoSpaces.Substring(8, nameLength * 2);
                            lwt.Content = "Name: " + HexStringToString(nameString);
                        }
                        break;
                    case "11":
                        lwt.Information = "LacNet [11] Group Heartbeat";
                        break;
                    case "18":
                        lwt.Information = "LacNet [18] Restart Device";
                        break;
                    case "19":
                        lwt.Information = "LacNet [19] Set Address Par.";
                        break;
                    case "20":
                        lwt.Information = "LacNet [20] Get Address Par.";
                        break;
                    case "21":
                        lwt.Information = "LacNet [21] Set Lock";
                        break;
                    case "22":
                        lwt.Information = "LacNet [22] Get Lock";
                        break;
                    case "30":
                        lwt.Information = "LacNet [30] Set Device Address";
                        break;
                    case "31":
                        lwt.Information = "LacNet [31] Get Device Address";
                        break;
                    case "32":
                        lwt.Information = "LacNet [32] Set Device Name";
                        break;
                    case "33":
                        lwt.Information = "LacNet [33] Get Device Name";
                        break;
                    case "34":
                        lwt.Information = "LacNet [34] Get Device Info";
                        // Received replies longer than 8 characters give a version made of
                        // character 5, a dot, then everything from character 6. A payload
                        // '340001203' gives '1.203'.
                        if (lwt.DataNoSpaces.Length > 8 && lwt.Direction == "Rx")
                        {
                            lwt.Content = "Version: " + lwt.DataNoSpaces.Substring(5, 1) + "." + lwt.DataNoSpaces.Substring(6);
                            lwt.DeviceVersion = lwt.DataNoSpaces.Substring(5, 1) + "." + lwt.DataNoSpaces.Substring(6);
                        }
                        break;
                    case "35":
                        lwt.Information = "LacNet [35] Update Address";
                        break;
                    case "36":
                        lwt.Information = "LacNet [36] Get Device Version";
                        // Only a received reply of exactly 24 characters (12 bytes) is decoded.
                        // Counting bytes from 0, the software version uses the low digit of byte 3
                        // and bytes 4-5, the hardware version the low digit of byte 6 and bytes
                        // 7-8, and byte 2 is the type index mapped to a model label.
                        if (lwt.DataNoSpaces.Length == 24 && lwt.Direction == "Rx")
                        {
                            lwt.DeviceVersion = lwt.DataNoSpaces.Substring(7, 1) + "." + lwt.DataNoSpaces.Substring(8, 2) + "-" + lwt.DataNoSpaces.Substring(10, 2);
                            lwt.DeviceHardware = lwt.DataNoSpaces.Substring(13, 1) + "." + lwt.DataNoSpaces.Substring(14, 2) + "-" + lwt.DataNoSpaces.Substring(16, 2);
                            lwt.DeviceType = XentaType(Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16));
                            lwt.Content = "Type: " + lwt.DeviceType + " - SW: " + lwt.DeviceVersion + " - HW: " + lwt.DeviceHardware;
                        }
                        break;
                    case "40":
                        lwt.Information = "LacNet [40] TANV COV";
                        break;
                    case "41":
                        lwt.Information = "LacNet [41] TANV Request";
                        break;
                    case "42":
                        lwt.Information = "LacNet [42] TANV Request overflow";
                        break;
                    case "43":
                        lwt.Information = "LacNet [43] TANV Request Ack.";
                        break;
                    case "44":
                        lwt.Information = "LacNet [44] TANV Negative Ack.";
                        break;
                    case "50":
                        lwt.Information = "LacNet [50] Set I/O Config";
                        break;
                    case "51":
                        lwt.Information = "LacNet [51] Get I/O Config";
                        break;
                    case "60":
                        lwt.Information = "LacNet [60] Who Is Device";
                        // For a transmitted request, everything after the command byte is shown as
                        // text.
                        if (lwt.DataNoSpaces.Length >= 2 && lwt.Direction == "Tx")
                        {
                            lwt.Content = HexStringToString(lwt.DataNoSpaces.Substring(2));
                        }
                        break;
                    case "61":
                        lwt.Information = "LacNet [61] Who Has Module";
                        // Tx: byte 1 gives the name length, and the name's hex follows from
                        // character 4. Rx: a status byte of 01 means failure; otherwise the rest
                        // from character 4 is read as a 16-bit hex module id, so '0005' gives
                        // ModID 5.
                        if (lwt.DataNoSpaces.Length >= 4 && lwt.Direction == "Tx")
                        {
                            int nameLength = Convert.ToInt32(lwt.DataNoSpaces.Substring(2, 2), 16);
                            lwt.Content = HexStringToString(lwt.DataNoSpaces.Substring(4, nameLength * 2));
                        }
                        else if (lwt.DataNoSpaces.Length >= 4 && lwt.Direction == "Rx")
                        {
                            if (lwt.DataNoSpaces.Substring(2, 2) == "01")
                            {
                                lwt.Content = "Completion Event Failure";
                            }
                            else
                            {
                                lwt.Content = "ModID: " + Convert.ToInt16(lwt.DataNoSpaces.Substring(4), 16);
                            }
                        }
                        break;
                    case "62":
                        lwt.Information = "LacNet [62] Who Has Object";
                        // Tx: the name length is byte 2 and the name starts at character 6. Rx of
                        // at least 14 characters: the object id is the five bytes from character
                        // 4, and its first byte selects the kind of object in LObjId.
                        if (lwt.DataNoSpaces.Length >= 6 && lwt.Direction == "Tx")
                        {
                            int nvType = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int nameLength = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);
                            lwt.Content = HexStringToString(lwt.DataNoSpaces.Substring(6, nameLength * 2));
                        }
                        else if (lwt.DataNoSpaces.Length >= 14 && lwt.Direction == "Rx")
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(6, 2), 16);
                            lwt.Content = LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(4, 10));
                        }
                        break;
                    case "63":
                        lwt.Information = "LacNet [63] Read Value";
                        // Transmitted object ids are the five bytes after the command byte,
                        // characters 2 to 11.
                        if (lwt.DataNoSpaces.Length >= 12 && lwt.Direction == "Tx")
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);

                            lwt.Content = LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(2, 10));
                        }
                        else if (lwt.DataNoSpaces.Length >= 8 && lwt.Direction == "Rx")
                        {
                            // Rx: byte 2 is the data type code and the value starts at character
                            // 6. Boolean shows only the low digit of that byte, Integer parses the
                            // rest as hex, and Real reads it as a 32-bit float. Example:
                            // '630005002A' gives 'Type: Integer - Value: 42', and '6300083F800000'
                            // gives a Real value of 1.
                            lwt.Content = "Type: " + LObjIdDataType010508(lwt.DataNoSpaces.Substring(4, 2));

                            if (LObjIdDataType010508(lwt.DataNoSpaces.Substring(4, 2)) == "Boolean")
                            {
                                lwt.Content += " - Value: " + lwt.DataNoSpaces.Substring(7, 1);
                            }
                            else if (LObjIdDataType010508(lwt.DataNoSpaces.Substring(4, 2)) == "Integer")
                            {
                                lwt.Content += " - Value: " + Convert.ToInt32(lwt.DataNoSpaces.Substring(6), 16);
                            }
                            else if (LObjIdDataType010508(lwt.DataNoSpaces.Substring(4, 2)) == "Real")
                            {
                                lwt.Content += " - Value: " + IEEE754HexToSingle(lwt.DataNoSpaces.Substring(6));
                            }
                            else
                            {
                                lwt.Content += " - Value: " + lwt.DataNoSpaces.Substring(6);
                            }
                        }
                        break;
                    case "64":
                        lwt.Information = "LacNet [64] Write Value";

                        // Tx of at least 16 characters: the object id is at characters 2 to 11,
                        // the type code at 12-13 and the value from 14, decoded as in Read Value
                        // replies. For other types, the text from character 4 on is appended as
                        // raw hex.
                        if (lwt.DataNoSpaces.Length >= 16 && lwt.Direction == "Tx")
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);

                            lwt.Content = LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(2, 10));

                            if (LObjIdDataType010508(lwt.DataNoSpaces.Substring(12, 2)) == "Boolean")
                            {
                                lwt.Content += " - Value: " + lwt.DataNoSpaces.Substring(15, 1);
                            }
                            else if (LObjIdDataType010508(lwt.DataNoSpaces.Substring(12, 2)) == "Integer")
                            {
                                lwt.Content += " - Value: " + Convert.ToInt32(lwt.DataNoSpaces.Substring(14), 16);
                            }
                            else if (LObjIdDataType010508(lwt.DataNoSpaces.Substring(12, 2)) == "Real")
                            {
                                lwt.Content += " - Value: " + IEEE754HexToSingle(lwt.DataNoSpaces.Substring(14));
                            }
                            else
                            {
                                lwt.Content += " - Value: " + lwt.DataNoSpaces.Substring(4);
                            }
                        }
                        else if (lwt.DataNoSpaces.Length == 6 && lwt.Direction == "Rx")
                        {
                            // A 6-character received reply carries the type at characters 4-5 and
                            // a status digit at character 3; 0 is reported as OK, anything else as
                            // an error.
                            lwt.Content = "Type: " + LObjIdDataType010508(lwt.DataNoSpaces.Substring(4, 2));

                            if (lwt.DataNoSpaces.Substring(3, 1) == "0")
                            {
                                lwt.Content += " - OK";
                            }
                            else
                            {
                                lwt.Content += " - Error!";
                            }
                        }
                        break;
                    case "65":
                        lwt.Information = "LacNet [65] Get Override";

                        // Tx is decoded only when the object id's first hex digit is 8, meaning a
                        // first byte from 80 to 8F. Rx needs status 00; the override digit at
                        // character 7 shows False for 0 and True for 1, and any other digit adds
                        // nothing after 'Override: '.
                        if (lwt.DataNoSpaces.Length >= 12 && lwt.Direction == "Tx" && lwt.DataNoSpaces.Substring(2, 1) == "8")
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);

                            lwt.Content = LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(2, 10));
                        }
                        else if (lwt.DataNoSpaces.Length >= 8 && lwt.Direction == "Rx" && lwt.DataNoSpaces.Substring(2, 2) == "00")
                        {
                            lwt.Content = "Type: " + LObjIdDataType010508(lwt.DataNoSpaces.Substring(4, 2)) + " - Override: ";
                            if (lwt.DataNoSpaces.Substring(7, 1) == "0")
                            {
                                lwt.Content += "False";
                            }
                            else if (lwt.DataNoSpaces.Substring(7, 1) == "1")
                            {
                                lwt.Content += "True";
                            }
                        }
                        break;
                    case "66":
                        lwt.Information = "LacNet [66] Set Override";
                        break;
                    case "67":
                        lwt.Information = "LacNet [67] # of Week Schedules";
                        break;
                    case "68":
                        lwt.Information = "LacNet [68] # of Holiday Schedules";
                        break;
                    case "69":
                        lwt.Information = "LacNet [69] Read Week Schedule";
                        break;
                    case "6A":
                        lwt.Information = "LacNet [6A] Read Holiday Schedule";
                        break;
                    case "6B":
                        lwt.Information = "LacNet [6B] Write Week Schedule";
                        break;
                    case "6C":
                        lwt.Information = "LacNet [6C] Write Holiday Schedule";
                        break;
                    case "6D":
                        lwt.Information = "LacNet [6D] Who Is Module";
                        // Tx: the rest of the payload from character 2 is read as a hex module id.
                        // Rx: the characters from 6 on are shown as text.
                        if (lwt.Direction == "Tx" && lwt.DataNoSpaces.Length >= 4)
                        {
                            lwt.Content = "ModID: " + Convert.ToInt32(lwt.DataNoSpaces.Substring(2), 16);
                        }
                        else if (lwt.Direction == "Rx" && lwt.DataNoSpaces.Length >= 8)
                        {
                            lwt.Content = HexStringToString(lwt.DataNoSpaces.Substring(6));
                        }
                        break;
                    case "6E":
                        lwt.Information = "LacNet [6E] Who Is Object";
                        // Tx: the object id is read as in Read Value. Rx: the characters from 6 on
                        // are shown as text.
                        if (lwt.Direction == "Tx" && lwt.DataNoSpaces.Length >= 12)
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);
                            lwt.Content = LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(2, 10));
                        }
                        else if (lwt.Direction == "Rx" && lwt.DataNoSpaces.Length >= 8)
                        {
                            lwt.Content = HexStringToString(lwt.DataNoSpaces.Substring(6));
                        }
                        break;
                    case "6F":
                        lwt.Information = "LacNet [6F] Who Is Device Ack. [60]";
                        break;
                    case "90":
                        lwt.Information = "LacNet [90] Get Archive Reference";
                        break;
                    case "91":
                        lwt.Information = "LacNet [91] Set Archive Reference";
                        break;
                    case "92":
                        lwt.Information = "LacNet [92] Invalidate Archive";
                        break;
                    case "93":
                        lwt.Information = "LacNet [93] Validate Archive";
                        break;
                    case "94":
                        lwt.Information = "LacNet [94] Modem";
                        break;
                    case "95":
                        lwt.Information = "LacNet [95] Modem";
                        break;
                    case "96":
                        lwt.Information = "LacNet [96] Modem";
                        break;
                    case "97":
                        lwt.Information = "LacNet [97] Modem";
                        break;
                    case "98":
                        lwt.Information = "LacNet [98] Modem";
                        break;
                    case "99":
                        lwt.Information = "LacNet [99] Modem";
                        break;
                    case "9A":
                        lwt.Information = "LacNet [9A] Modem";
                        break;
                    case "9B":
                        lwt.Information = "LacNet [9B] Modem";
                        break;
                    case "9C":
                        lwt.Information = "LacNet [9C] Modem";
                        break;
                    case "9D":
                        lwt.Information = "LacNet [9D] Modem";
                        break;
                    case "9E":
                        lwt.Information = "LacNet [9E] Modem";
                        break;
                    case "9F":
                        lwt.Information = "LacNet [9F] Modem";
                        break;
                    case "A0":
                        //A0 0212 820000000003 0000 81 87 B9B93F   47534D4E56207E2036485A2061632D436F6D66
                        lwt.Information = "LacNet [A0] Alarm From Xenta";
                        // At least 30 characters (15 bytes) are needed: object id at 2 to 11,
                        // event code at 12-13, a seven-byte timestamp at 14 to 27 and the data tag
                        // at 28-29.
                        if (lwt.DataNoSpaces.Length >= 30)
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);

                            lwt.Content = "Obj: " +
                                          LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(2, 10))
                                          + " - Event: " + Event(Convert.ToInt32(lwt.DataNoSpaces.Substring(12, 2), 16))
                                          + " - Time: " + TimeFromB0(lwt.DataNoSpaces.Substring(14, 14))
                                          + " - Data: " + EventDataTag(Convert.ToInt32(lwt.DataNoSpaces.Substring(28, 2), 16));
                        }
                        break;
                    case "A1":
                        lwt.Information = "LacNet [A1] Alarm From Xenta Ack.";
                        // Same layout and length rule as the alarm case above.
                        if (lwt.DataNoSpaces.Length >= 30)
                        {
                            int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(2, 2), 16);
                            int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4, 2), 16);

                            lwt.Content = "Obj: " +
                                          LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(2, 10))
                                          + " - Event: " + Event(Convert.ToInt32(lwt.DataNoSpaces.Substring(12, 2), 16))
                                          + " - Time: " + TimeFromB0(lwt.DataNoSpaces.Substring(14, 14))
                                          + " - Data: " + EventDataTag(Convert.ToInt32(lwt.DataNoSpaces.Substring(28, 2), 16));
                        }
                        break;
                    case "A2":
                        lwt.Information = "LacNet [A2] Alarm Refresh";
                        break;
                    case "A3":
                        lwt.Information = "LacNet [A3] Alarm Refresh Ack.";
                        break;
                    case "A4":
                        lwt.Information = "LacNet [A4] Alarm Ack. in Vista";
                        break;
                    case "A5":
                        lwt.Information = "LacNet [A5] Get Alarm Text";
                        break;
                    case "A6":
                        lwt.Information = "LacNet [A6] Write Event";
                        break;
                    case "A7":
                        lwt.Information = "LacNet [A7] Read Event";
                        break;
                    case "A8":
                        lwt.Information = "LacNet [A8] Get Groups Online";
                        break;
                    case "B0":
                        lwt.Information = "LacNet [B0] Set Time";
                        // Set Time needs the command byte plus seven time bytes, 16 characters.
                        // Shorter payloads leave Content unset.
                        if (lwt.DataNoSpaces.Length < 16)
                        {
                            break;
                        }
                        lwt.Content = TimeFromB0(lwt.DataNoSpaces.Substring(2, 14));
                        break;
                    case "B1":
                        lwt.Information = "LacNet [B1] Get Time";
                        // Get Time has one extra byte before the time, so the time starts at
                        // character 4 and 18 characters are needed.
                        if (lwt.DataNoSpaces.Length < 18)
                        {
                            break;
                        }
                        lwt.Content = TimeFromB0(lwt.DataNoSpaces.Substring(4, 14));
                        break;
                    case "B2":
                        lwt.Information = "LacNet [B2] Set Time Data";
                        if (lwt.DataNoSpaces.Length < 38)
                        {
                            break;
                        }
                        // TimeFromB2 needs at least 36 hex characters from this point. The length
                        // check here guarantees them.
                        lwt.Content = TimeFromB2(lwt.DataNoSpaces.Substring(2));
                        break;
                    case "B3":
                        lwt.Information = "LacNet [B3] Get Time Data";
                        // Also one byte longer than the Set form: TimeFromB2 starts at character 4
                        // and needs 36 characters, so 40 in total.
                        if (lwt.DataNoSpaces.Length < 40)
                        {
                            break;
                        }
                        lwt.Content = TimeFromB2(lwt.DataNoSpaces.Substring(4));
                        break;
                    case "C0":
                        lwt.Information = "LacNet [C0] File Xfer LonTalk";
                        break;
                    case "C1":
                        lwt.Information = "LacNet [C1] File Xfer TAC";
                        break;
                    case "C2":
                        lwt.Information = "LacNet [C2] Get File Index [C1]";
                        break;
                    case "D0":
                        lwt.Information = "LacNet [D0] Set Log Definition";
                        break;
                    case "D1":
                        lwt.Information = "LacNet [D1] Get Log Definition";
                        break;
                    case "D2":
                        lwt.Information = "LacNet [D2] Clear Log Data";
                        break;
                    case "D3":
                        lwt.Information = "LacNet [D3] Get Log Setup";
                        break;
                    case "D4":
                        lwt.Information = "LacNet [D4] Log Transfer";
                        // Subcommand 24 is labelled 'Fetch log'. Payloads of at least 18
                        // characters add byte 5 as a decimal number, and an exact length of 24 or
                        // 18 marks the start or the end. Example: an 18-character payload starting
                        // D424 with byte 5 = 0A gives 'Fetch log 10 - end'.
                        if (lwt.DataNoSpaces.Length < 4)
                        {
                            break;
                        }
                        lwt.Content = "";
                        if (lwt.DataNoSpaces.Substring(2, 2) == "24")
                        {
                            lwt.Content += "Fetch log";
                        }
                        if (lwt.DataNoSpaces.Length >= 18)
                        {
                            lwt.Content += " " + Convert.ToInt32(lwt.DataNoSpaces.Substring(10, 2), 16);
                        }
                        if (lwt.DataNoSpaces.Length == 24)
                        {
                            lwt.Content += " - start";
                        }
                        else if (lwt.DataNoSpaces.Length == 18)
                        {
                            lwt.Content += " - end";
                        }
                        break;
                    case "E0":
                        lwt.Information = "LacNet [E0] Get Parser State";
                        if (lwt.DataNoSpaces.Length < 4)
                        {
                            break;
                        }
                        // Tx: the low digit of byte 1 selects get (0) or reset (1). Any other
                        // digit leaves Content unchanged.
                        if (lwt.Direction == "Tx")
                        {
                            string operation = lwt.DataNoSpaces.Substring(3, 1);
                            if (operation == "0")
                            {
                                lwt.Content = "Get parser state";
                                break;
                            }
                            else if (operation == "1")
                            {
                                lwt.Content = "Reset parser state";
                                break;
                            }
                        }
                        else
                        {
                            // Rx: status 01 is a failure. Otherwise at least 18 characters give
                            // the sub code (byte 1), an operation digit (character 5) and three
                            // 16-bit words: state at 6-9, error row at 10-13 and error column at
                            // 14-17.
                            if (lwt.DataNoSpaces.Substring(2, 2) == "01")
                            {
                                lwt.Content = "Completion Event Failure";
                                break;
                            }
                            if (lwt.DataNoSpaces.Length < 18)
                            {
                                break;
                            }
                            // errCode is reused as scratch space for each parsed number before
                            // that number is turned into text.
                            int errCode = Convert.ToInt32(lwt.DataNoSpaces.Substring(2, 2), 16);
                            string subCode = errCode.ToString();
                            // Operation digits other than 0 and 1 are shown as they are.
                            string operationCode = lwt.DataNoSpaces.Substring(5, 1);
                            if (operationCode == "0")
                            {
                                operationCode = "Finished";
                            }
                            else if (operationCode == "1")
                            {
                                operationCode = "Parsing";
                            }
                            errCode = Convert.ToInt32(lwt.DataNoSpaces.Substring(6, 4), 16);
                            string stateCode = errCode.ToString();
                            errCode = Convert.ToInt32(lwt.DataNoSpaces.Substring(10, 4), 16);
                            string errorRow = errCode.ToString();
                            errCode = Convert.ToInt32(lwt.DataNoSpaces.Substring(14, 4), 16);
                            string errorColumn = errCode.ToString();
                            lwt.Content = "Sub code: " + subCode + " - Operation: " + operationCode + " - State: " + stateCode;
                            // Row and column are appended only when the sub code or the state is
                            // not 0. Example: sub code 0, state 0003, row 000A, column 0004 gives
                            // 'State: 3 - Error row: 10 - Error column: 4'.
                            if (subCode != "0" || stateCode != "0")
                            {
                                lwt.Content += " - Error row: " + errorRow + " - Error column: " + errorColumn;
                            }
                        }
                        break;
                    case "E1":
                        lwt.Information = "LacNet [E1] Read Value Multiple";
                        if (lwt.DataNoSpaces.Length < 4)
                        {
                            break;
                        }
                        // The count is the low digit of byte 1, read as a hex digit, so it
                        // covers up to 15 values.
                        int valueCount = Convert.ToInt16(lwt.DataNoSpaces.Substring(3, 1), 16);
                        // Tx: each requested object takes 12 hex characters (6 bytes) from
                        // character 4, and LObjId gets the first 10 of them. With a count of 2,
                        // the ids start at characters 4 and 16.
                        if (lwt.Direction == "Tx")
                        {
                            lwt.Content = "Read " + valueCount + " public signals: ";
                            for (int v = 0; v < valueCount; v++)
                            {
                                int intLobjId1 = Convert.ToInt16(lwt.DataNoSpaces.Substring(4 + (v * 12), 2), 16);
                                int intLobjId2 = Convert.ToInt16(lwt.DataNoSpaces.Substring(6 + (v * 12), 2), 16);
                                lwt.Content += LObjId(intLobjId1, intLobjId2, lwt.DataNoSpaces.Substring(4 + (v * 12), 10)) + "; ";
                            }
                            // Removes the trailing '; ' left after the last entry.
                            lwt.Content = lwt.Content.TrimEnd(' ').TrimEnd(';');
                        }
                        else if (lwt.Direction == "Rx")
                        {
                            lwt.Content = "Read " + valueCount + " public signals: ";
                            // Rx entries have variable length, so yPos walks the payload. For each
                            // entry it skips a one-byte object type and reads the type byte. The
                            // value then takes 1 byte for 01, 2 bytes for 05 and 4 bytes for 08;
                            // other types advance past no value bytes.
                            int yPos = 4;
                            // Example: 'E1020001010005002A'. The count digit is 2. The first entry
                            // has type 01 at 6-7 and value digit 9 = '1'; the second has type 05
                            // at 12-13 and value 002A = 42. Any slice that runs past the end of a
                            // short payload is caught below and reported in Content, so a
                            // malformed reply does not stop ParseLonWorksLines.
                            try
                            {
                                for (int v = 0; v < valueCount; v++)
                                {
                                    yPos = yPos + 2; //skip object type
                                    // dataType keeps the raw two-character code; the Boolean,
                                    // Integer and Real branches below compare this code, not the
                                    // label.
                                    string dataType = lwt.DataNoSpaces.Substring(yPos, 2);
                                    lwt.Content += "Type: " + LObjIdDataType010508(dataType);
                                    yPos = yPos + 2;
                                    // Type 01: the value is one byte and only its low digit is
                                    // shown.
                                    if (dataType == "01")
                                    {
                                        lwt.Content += " - Value: " + lwt.DataNoSpaces.Substring(yPos + 1, 1);
                                        yPos = yPos + 2;
                                    }
                                    else if (dataType == "05")
                                    {
                                        lwt.Content += " - Value: " + Convert.ToInt32(lwt.DataNoSpaces.Substring(yPos, 4), 16);
                                        yPos = yPos + 4;
                                    }
                                    else if (dataType == "08")
                                    {
                                        lwt.Content += " - Value: " + IEEE754HexToSingle(lwt.DataNoSpaces.Substring(yPos, 8));
                                        yPos = yPos + 8;
                                    }
                                    // A separator follows every entry, including entries of
                                    // unknown type.
                                    lwt.Content += "; ";
                                }
                                // Same trailing-separator trim as in the Tx branch.
                                lwt.Content = lwt.Content.TrimEnd(' ').TrimEnd(';');
                            }
                            catch (Exception ex)
                            {
                                lwt.Content = "Read " + valueCount + " public signals: ERROR PARSING THE TELEGRAM... " + ex.Message;
                            }
                        }
                        break;
                    default:
                        // Commands not listed here still count as LacNet and keep their
                        // two-character code in the label.
                        lwt.Information = "LacNet [" + lwt.LacNetCommand + "] Unknown Command";
                        break;
                }
            }

            /// <summary>
            /// Labels diagnostic requests 51 to 54; other 5x codes show as unknown, with their
            /// code.
            /// </summary>
            private static void NetworkDiagnosticCommand(ref LonWorksTelegram lwt)
            {
                switch (lwt.Code)
                {
                    case "51":
                        lwt.Information = "Query Status";
                        break;
                    case "52":
                        lwt.Information = "Proxy Command";
                        break;
                    case "53":
                        lwt.Information = "Clear Status";
                        break;
                    case "54":
                        lwt.Information = "Query XCVR Status";
                        break;
                    default:
                        lwt.Information = "(" + lwt.Code + ") Unknown Command";
                        break;
                }
            }

            /// <summary>
            /// Failure replies to diagnostic requests. Each code is its request code minus 40 hex,
            /// so 11 for 51 up to 14 for 54. Every call marks the telegram as an error, which
            /// UpdateDevice adds to the device's error count.
            /// </summary>
            private static void NetworkDiagnosticCommandError(ref LonWorksTelegram lwt)
            {
                lwt.Error = true;

                switch (lwt.Code)
                {
                    case "11":
                        lwt.Information = "Query Status";
                        break;
                    case "12":
                        lwt.Information = "Proxy Command";
                        break;
                    case "13":
                        lwt.Information = "Clear Status";
                        break;
                    case "14":
                        lwt.Information = "Query XCVR Status";
                        break;
                    default:
                        lwt.Information = "(" + lwt.Code + ") Unknown Command";
                        break;
                }
            }

            /// <summary>
            /// Success replies to diagnostic requests use the request code minus 20 hex, so 31 for
            /// 51. Error is not set.
            /// </summary>
            private static void NetworkDiagnosticCommandOK(ref LonWorksTelegram lwt)
            {
                switch (lwt.Code)
                {
                    case "31":
                        lwt.Information = "Query Status";

                        // For Query Status replies of at least 24 characters, byte 11 holds the
                        // node state, and unlisted values add nothing. Content is appended to;
                        // concatenating onto a null Content gives just the new text. Example: byte
                        // 11 = 04 gives 'Status: Configured, Online'.
                        if (lwt.DataNoSpaces.Length >= 24)
                        {
                            switch (lwt.DataNoSpaces.Substring(22, 2))
                            {
                                case "02":
                                    lwt.Content += "Status: Unconfigured (but with an Application)";
                                    break;
                                case "03":
                                    lwt.Content += "Status: Applicationless and Unconfigured";
                                    break;
                                case "04":
                                    lwt.Content += "Status: Configured, Online";
                                    break;
                                case "06":
                                    lwt.Content += "Status: Configured, Hard Offline";
                                    break;
                                case "0C":
                                    lwt.Content += "Status: Configured, Soft Offline";
                                    break;
                                case "8C":
                                    lwt.Content += "Status: Configured, Bypass Offline";
                                    break;
                            }
                        }
                        break;
                    case "32":
                        lwt.Information = "Proxy Command";
                        break;
                    case "33":
                        lwt.Information = "Clear Status";
                        break;
                    case "34":
                        lwt.Information = "Query XCVR Status";
                        break;
                    default:
                        lwt.Information = "(" + lwt.Code + ") Unknown Command";
                        break;
                }
            }

            /// <summary>
            /// Labels network management requests and, for some of them, decodes the request
            /// payload into Content.
            /// </summary>
            private static void NetworkManagementCommand(ref LonWorksTelegram lwt)
            {
                switch (lwt.Code)
                {
                    case "61":
                        lwt.Information = "Query ID";
                        break;
                    case "62":
                        lwt.Information = "Respond to Query";
                        // A first payload byte of 01 means on; any other value means off.
                        if (lwt.DataNoSpaces.Length >= 2)
                        {
                            if (lwt.DataNoSpaces.Substring(0, 2) == "01")
                            {
                                lwt.Content = "Set ON";
                                break;
                            }
                            lwt.Content = "Set OFF";
                        }
                        break;
                    case "63":
                        lwt.Information = "Update Domain";
                        // Payloads of up to 2 characters are skipped. Otherwise the low digit of
                        // byte 0 is the domain index, and byte 1 is shown in hex and decimal;
                        // '0110' gives 'Domain 1: 10 (16 decimal)'.
                        if (lwt.DataNoSpaces.Length <= 2)
                        {
                            break;
                        }
                        lwt.Content = "Domain " + lwt.DataNoSpaces.Substring(1, 1) + ": " +
                                      lwt.DataNoSpaces.Substring(2, 2) + " (" +
                                      Convert.ToInt32(lwt.DataNoSpaces.Substring(2, 2), 16) + " decimal)";
                        break;
                    case "64":
                        lwt.Information = "Leave Domain";
                        break;
                    case "65":
                        lwt.Information = "Update Key";
                        break;
                    case "66":
                        lwt.Information = "Update Address";
                        // Only a payload of exactly 6 bytes is decoded. Bytes 0 and 1 are the
                        // entry and type/size. Byte 2 splits into a top domain bit and a 7-bit
                        // member/node, bytes 3 and 4 into high and low nibbles, and byte 5 is the
                        // group/subnet. Example: byte 2 = 85 is binary 10000101, so Domain 1 and
                        // Member/Node 5.
                        if (lwt.DataNoSpaces.Length != 12)
                        {
                            break;
                        }
                        lwt.Content =
                            "Entry: " +
                            Convert.ToInt32(lwt.DataNoSpaces.Substring(0, 2), 16)
                            + " - Type/Size: " +
                            Convert.ToInt32(lwt.DataNoSpaces.Substring(2, 2), 16)
                            + " - Domain: " +
                            HexStringToBinary(lwt.DataNoSpaces.Substring(4, 2)).Substring(0, 1)
                            + " - Member/Node: " +
                            Convert.ToInt32(HexStringToBinary(lwt.DataNoSpaces.Substring(4, 2)).Substring(1), 2)
                            + " - Rpt. timer: " +
                            Convert.ToInt32(HexStringToBinary(lwt.DataNoSpaces.Substring(6, 2)).Substring(0, 4), 2)
                            + " - Retry: " +
                            Convert.ToInt32(HexStringToBinary(lwt.DataNoSpaces.Substring(6, 2)).Substring(4), 2)
                            + " - Rcv. timer: " +
                            Convert.ToInt32(HexStringToBinary(lwt.DataNoSpaces.Substring(8, 2)).Substring(0, 4), 2)
                            + " - Tx timer: " +
                            Convert.ToInt32(HexStringToBinary(lwt.DataNoSpaces.Substring(8, 2)).Substring(4), 2)
                            + " - Group/Subnet: " +
                            Convert.ToInt32(HexStringToBinary(lwt.DataNoSpaces.Substring(10, 2)), 2);
                        break;
                    case "67":
                        lwt.Information = "Query Address";
                        break;
                    case "68":
                        lwt.Information = "Query Net Variable Config";
                        break;
                    case "69":
                        lwt.Information = "Update Group Address Data";
                        break;
                    case "6A":
                        lwt.Information = "Query Domain";
                        // A one-byte payload gives the domain index from its low digit.
                        if (lwt.DataNoSpaces.Length != 2)
                        {
                            break;
                        }
                        lwt.Content = "Domain " + lwt.DataNoSpaces.Substring(1, 1);
                        break;
                    case "6B":
                        lwt.Information = "Update Net Variable Config";
                        // Payloads of at least 4 bytes go to HexStringToNvCnfgRequest, which
                        // accepts only certain lengths and otherwise returns an error text.
                        if (lwt.DataNoSpaces.Length < 8)
                        {
                            break;
                        }
                        lwt.Content = HexStringToNvCnfgRequest(lwt.DataNoSpaces);
                        break;
                    case "6C":
                        lwt.Information = "Set Node Mode";
                        lwt.Content = "";
                        // Byte 0 gives the mode and byte 1 the state. Unlisted values add nothing,
                        // so Content can stay empty.
                        if (lwt.DataNoSpaces.Length >= 2)
                        {
                            switch (lwt.DataNoSpaces.Substring(0, 2))
                            {
                                case "00":
                                    lwt.Content += "Mode: Appl.Offline";
                                    break;
                                case "01":
                                    lwt.Content += "Mode: Appl.Online";
                                    break;
                                case "02":
                                    lwt.Content += "Mode: Appl.Reset";
                                    break;
                                case "03":
                                    lwt.Content += "Mode: Change State";
                                    break;
                            }
                        }
                        if (lwt.DataNoSpaces.Length >= 4)
                        {
                            switch (lwt.DataNoSpaces.Substring(2, 2))
                            {
                                case "02":
                                    lwt.Content += " - State: Appl.Unconfigured";
                                    break;
                                case "03":
                                    lwt.Content += " - State: No Appl.Unconfigured";
                                    break;
                                case "04":
                                    lwt.Content += " - State: Configured Online";
                                    break;
                                case "06":
                                    lwt.Content += " - State: Configured Offline";
                                    break;
                            }
                        }
                        break;
                    case "6D":
                        lwt.Information = "Read Memory";
                        break;
                    case "6E":
                        lwt.Information = "Write Memory";
                        break;
                    case "6F":
                        lwt.Information = "Checksum Recalculate";
                        break;
                    case "70":
                        lwt.Information = "Wink";
                        break;
                    case "71":
                        lwt.Information = "Memory Refresh";
                        break;
                    case "72":
                        lwt.Information = "Query SNVT";
                        break;
                    case "73":
                        lwt.Information = "Network Variable Fetch";
                        // Byte 0 is the index of the variable being fetched, shown in decimal.
                        if (lwt.DataNoSpaces.Length >= 2)
                        {
                            lwt.Content = "Fetch SNVT index: " + Convert.ToInt32(lwt.DataNoSpaces.Substring(0, 2), 16);
                        }
                        break;
                    case "7D":
                        lwt.Information = "Device Escape Code";
                        break;
                    case "7F":
                        lwt.Information = "Service PIN";
                        // NeuronId is the first six bytes as 12 hex digits. ProgramId comes from
                        // Data, which still has its spaces. With single spaces between bytes,
                        // Substring(18) skips six 'xx ' groups, and the remaining spaces become
                        // colons. ManufacturerFromProgramId receives the same colon form.
                        lwt.NeuronId = lwt.DataNoSpaces.Substring(0, 12);
                        lwt.ProgramId = lwt.Data.Substring(18).Replace(' ', ':');
                        lwt.Manufacturer = ManufacturerFromProgramId(lwt.Data.Substring(18).Replace(' ', ':'));
                        lwt.Content = "Neuron ID: " + lwt.NeuronId;
                        lwt.Content += " - Program ID: " + lwt.ProgramId;
                        lwt.Content += " - " + lwt.Manufacturer;
                        break;
                    default:
                        // HexStringToBinary pads to eight digits, so the first character is the
                        // top bit of the code byte.
                        if (HexStringToBinary(lwt.Code).Substring(0, 1) == "1")
                        {
                            lwt.Information = "NV message";
                        }
                        else
                        {
                            lwt.Information = "Unknown Command";
                        }
                        break;
                }
            }

            /// <summary>
            /// Failure replies to management requests. Each code is the request code minus 60 hex,
            /// so 01 for 61 and 1F for 7F. Every call sets Error. ReplyToMessage is overwritten
            /// with the request code the reply implies, replacing whatever ProcessDevice copied in.
            /// </summary>
            private static void NetworkManagementCommandError(ref LonWorksTelegram lwt)
            {
                lwt.Error = true;

                switch (lwt.Code)
                {
                    case "01":
                        lwt.Information = "Query ID";
                        lwt.ReplyToMessage = "61";
                        break;
                    case "02":
                        lwt.Information = "Respond to Query";
                        lwt.ReplyToMessage = "62";
                        break;
                    case "03":
                        lwt.Information = "Update Domain";
                        lwt.ReplyToMessage = "63";
                        break;
                    case "04":
                        lwt.Information = "Leave Domain";
                        lwt.ReplyToMessage = "64";
                        break;
                    case "05":
                        lwt.Information = "Update Key";
                        lwt.ReplyToMessage = "65";
                        break;
                    case "06":
                        lwt.Information = "Update Address";
                        lwt.ReplyToMessage = "66";
                        break;
                    case "07":
                        lwt.Information = "Query Address";
                        lwt.ReplyToMessage = "67";
                        break;
                    case "08":
                        lwt.Information = "Query Net Variable Config";
                        lwt.ReplyToMessage = "68";
                        break;
                    case "09":
                        lwt.Information = "Update Group Address Data";
                        lwt.ReplyToMessage = "69";
                        break;
                    case "0A":
                        lwt.Information = "Query Domain";
                        lwt.ReplyToMessage = "6A";
                        break;
                    case "0B":
                        lwt.Information = "Update Net Variable Config";
                        lwt.ReplyToMessage = "6B";
                        break;
                    case "0C":
                        lwt.Information = "Set Node Mode";
                        lwt.ReplyToMessage = "6C";
                        break;
                    case "0D":
                        lwt.Information = "Read Memory";
                        lwt.ReplyToMessage = "6D";
                        break;
                    case "0E":
                        lwt.Information = "Write Memory";
                        lwt.ReplyToMessage = "6E";
                        break;
                    case "0F":
                        lwt.Information = "Checksum Recalculate";
                        lwt.ReplyToMessage = "6F";
                        break;
                    case "10":
                        lwt.Information = "Wink";
                        lwt.ReplyToMessage = "70";
                        break;
                    case "11":
                        lwt.Information = "Memory Refresh";
                        lwt.ReplyToMessage = "71";
                        break;
                    case "12":
                        lwt.Information = "Query SNVT";
                        lwt.ReplyToMessage = "72";
                        lwt.Error = true;
                        break;
                    case "13":
                        lwt.Information = "Network Variable Fetch";
                        lwt.ReplyToMessage = "73";
                        break;
                    case "1D":
                        lwt.Information = "Device Escape Code";
                        lwt.ReplyToMessage = "7D";
                        break;
                    case "1F":
                        lwt.Information = "Service PIN";
                        lwt.ReplyToMessage = "7F";
                        break;
                    default:
                        // Failure codes with no matching request keep the ReplyToMessage they
                        // arrived with; Error is still set.
                        lwt.Information = "Completion Event Error";
                        break;
                }
            }

            /// <summary>
            /// Success replies to management requests. Each code is the request code minus 40 hex,
            /// so 21 for 61 and 3F for 7F. ReplyToMessage is again set from the table, and Error is
            /// left as it is.
            /// </summary>
            private static void NetworkManagementCommandOK(ref LonWorksTelegram lwt)
            {
                switch (lwt.Code)
                {
                    case "21":
                        lwt.Information = "Query ID";
                        lwt.ReplyToMessage = "61";
                        // Query ID replies of at least 9 bytes are decoded like a Service PIN
                        // message: NeuronId from the first 12 hex digits, ProgramId from the
                        // spaced Data after character 18.
                        if (lwt.DataNoSpaces.Length >= 18)
                        {
                            lwt.NeuronId = lwt.DataNoSpaces.Substring(0, 12);
                            lwt.ProgramId = lwt.Data.Substring(18).Replace(' ', ':');
                            lwt.Manufacturer = ManufacturerFromProgramId(lwt.Data.Substring(18).Replace(' ', ':'));
                            lwt.Content = "Neuron ID: " + lwt.NeuronId;
                            lwt.Content += " - Program ID: " + lwt.ProgramId;
                            lwt.Content += " - " + lwt.Manufacturer;
                        }
                        break;
                    case "22":
                        lwt.Information = "Respond to Query";
                        lwt.ReplyToMessage = "62";
                        break;
                    case "23":
                        lwt.Information = "Update Domain";
                        lwt.ReplyToMessage = "63";
                        break;
                    case "24":
                        lwt.Information = "Leave Domain";
                        lwt.ReplyToMessage = "64";
                        break;
                    case "25":
                        lwt.Information = "Update Key";
                        lwt.ReplyToMessage = "65";
                        break;
                    case "26":
                        lwt.Information = "Update Address";
                        lwt.ReplyToMessage = "66";
                        break;
                    case "27":
                        lwt.Information = "Query Address";
                        lwt.ReplyToMessage = "67";
                        break;
                    case "28":
                        lwt.Information = "Query Net Variable Config";
                        lwt.ReplyToMessage = "68";
                        break;
                    case "29":
                        lwt.Information = "Update Group Address Data";
                        lwt.ReplyToMessage = "69";
                        break;
                    case "2A":
                        lwt.Information = "Query Domain";
                        lwt.ReplyToMessage = "6A";
                        // Byte 0 is the domain id, shown in hex and decimal; '1F' gives 'Domain:
                        // 1F (31 decimal)'.
                        lwt.Content = "Domain: " + lwt.DataNoSpaces.Substring(0, 2) + " (" + Convert.ToInt32(lwt.DataNoSpaces.Substring(0, 2), 16) + " decimal)";
                        break;
                    case "2B":
                        lwt.Information = "Update Net Variable Config";
                        lwt.ReplyToMessage = "6B";
                        break;
                    case "2C":
                        lwt.Information = "Set Node Mode";
                        lwt.ReplyToMessage = "6C";
                        break;
                    case "2D":
                        lwt.Information = "Read Memory";
                        lwt.ReplyToMessage = "6D";
                        break;
                    case "2E":
                        lwt.Information = "Write Memory";
                        lwt.ReplyToMessage = "6E";
                        break;
                    case "2F":
                        lwt.Information = "Checksum Recalculate";
                        lwt.ReplyToMessage = "6F";
                        break;
                    case "30":
                        lwt.Information = "Wink";
                        lwt.ReplyToMessage = "70";
                        break;
                    case "31":
                        lwt.Information = "Memory Refresh";
                        lwt.ReplyToMessage = "71";
                        break;
                    case "32":
                        lwt.Information = "Query SNVT";
                        lwt.ReplyToMessage = "72";
                        break;
                    case "33":
                        lwt.Information = "Network Variable Fetch";
                        lwt.ReplyToMessage = "73";
                        if (lwt.DataNoSpaces.Length >= 2)
                        {
                            // Byte 0 is the index of the variable whose value is being returned.
                            lwt.Content = "Receiving value - SNVT index: " + Convert.ToInt32(lwt.DataNoSpaces.Substring(0, 2), 16);
                        }
                        break;
                    case "3D":
                        lwt.Information = "Device Escape Code";
                        lwt.ReplyToMessage = "7D";
                        break;
                    case "3F":
                        lwt.Information = "Service PIN";
                        lwt.ReplyToMessage = "7F";
                        break;
                    default:
                        // Success codes without an entry keep the ReplyToMessage they arrived
                        // with.
                        lwt.Information = "Completion Event OK";
                        break;
                }
            }

            /// <summary>
            /// Parses the hex text and returns base-2 digits left-padded to 8: '05' gives
            /// '00000101' and '85' gives '10000101'. Values above FF give more than 8 digits,
            /// because PadLeft does not truncate.
            /// </summary>
            private static string HexStringToBinary(string hexString)
            {
                return Convert.ToString(int.Parse(hexString, System.Globalization.NumberStyles.HexNumber), 2).PadLeft(8, '0');
            }

            /// <summary>
            /// Each pair of hex digits becomes one byte, and the bytes are read as ASCII, so
            /// '414243' gives 'ABC'. With an odd length, the integer division drops the last digit.
            /// A non-hex pair throws.
            /// </summary>
            private static string HexStringToString(string hexString)
            {
                byte[] bytes = new byte[hexString.Length / 2];
                for (int i = 0; i < bytes.Length; i++)
                {
                    bytes[i] = Convert.ToByte(hexString.Substring(i * 2, 2), 16);
                }
                return Encoding.ASCII.GetString(bytes);
            }

            private static string StringToHexString(string str)
            {
                StringBuilder sb = new StringBuilder();
                byte[] bytes = Encoding.ASCII.GetBytes(str);
                foreach (byte b in bytes)
                {
                    sb.Append(b.ToString("X2"));
                }
                return sb.ToString();
            }

            /// <summary>
            /// Picks a one-byte index and three configuration bytes, based on the payload length. 8
            /// characters: index, then bytes 1-3. 10 characters starting FF: the index is byte 1
            /// and the config bytes are 2-4. 10 characters otherwise: index byte 0, config bytes
            /// 1-3, last byte ignored. 14 characters: index byte 1, config bytes 2-4. Any other
            /// length returns 'Invalid data format'.
            /// </summary>
            private static string HexStringToNvCnfgRequest(string hexString)
            {
                string strIndex;
                string strBinary;

                if (hexString.Length == 8)
                {
                    strIndex = Convert.ToInt32(hexString.Substring(0, 2), 16).ToString();
                    strBinary =
                        HexStringToBinary(hexString.Substring(2, 2))
                        + HexStringToBinary(hexString.Substring(4, 2))
                        + HexStringToBinary(hexString.Substring(6, 2));
                }
                else if (hexString.Length == 10 && hexString.Substring(0, 2) == "FF")
                {
                    strIndex = Convert.ToInt32(hexString.Substring(2, 2), 16).ToString();
                    strBinary =
                        HexStringToBinary(hexString.Substring(4, 2))
                        + HexStringToBinary(hexString.Substring(6, 2))
                        + HexStringToBinary(hexString.Substring(8, 2));
                }
                else if (hexString.Length == 10 && hexString.Substring(0, 2) != "FF")
                {
                    strIndex = Convert.ToInt32(hexString.Substring(0, 2), 16).ToString();
                    strBinary =
                        HexStringToBinary(hexString.Substring(2, 2))
                        + HexStringToBinary(hexString.Substring(4, 2))
                        + HexStringToBinary(hexString.Substring(6, 2));
                }
                else if (hexString.Length == 14)
                {
                    strIndex = Convert.ToInt32(hexString.Substring(2, 2), 16).ToString();
                    strBinary =
                        HexStringToBinary(hexString.Substring(4, 2))
                        + HexStringToBinary(hexString.Substring(6, 2))
                        + HexStringToBinary(hexString.Substring(8, 2));
                }
                else
                {
                    return "Invalid data format";
                }

                // The 24 config bits are read from the most significant end: bit 0 priority, 1
                // direction, 2-7 selector high, 8-15 selector low, 16 turnaround, 17-18 service,
                // 19 authentication, 20-23 address index. Example: '0A80123C' gives index 10,
                // priority 1, direction 0, selector_hi 0, selector_lo 18, turnaround 0, service 1,
                // auth 1 and addr_index 12.
                string priority = Convert.ToInt32(strBinary.Substring(0, 1), 2).ToString();
                string direction = Convert.ToInt32(strBinary.Substring(1, 1), 2).ToString();
                string selectorHi = Convert.ToInt32(strBinary.Substring(2, 6), 2).ToString();
                string selectorLo = Convert.ToInt32(strBinary.Substring(8, 8), 2).ToString();
                string turnaround = Convert.ToInt32(strBinary.Substring(16, 1), 2).ToString();
                string service = Convert.ToInt32(strBinary.Substring(17, 2), 2).ToString();
                string authentication = Convert.ToInt32(strBinary.Substring(19, 1), 2).ToString();
                string addressIndex = Convert.ToInt32(strBinary.Substring(20, 4), 2).ToString();

                return "Index: " + strIndex + " - priority: " + priority + " - direction: " + direction + " - selector_hi: " + selectorHi + " - selector_lo: " + selectorLo + " - turnaround: " + turnaround + " - service: " + service + " - auth: " + authentication + " - addr_index: " + addressIndex;
            }

            /// <summary>
            /// Takes eight hex digits written most significant byte first and stores them in
            /// reverse order in the array. BitConverter reads bytes in the machine's order, which
            /// is little-endian on common platforms. Example: '3F800000' gives 1.0. Any parse error
            /// is written to the console, and 0 is returned.
            /// </summary>
            private static float IEEE754HexToSingle(string pValue)
            {
                byte[] avalue = new byte[4];
                float asingle = 0;
                try
                {
                    // Substring(6) takes everything from character 6 on, so the input must be
                    // exactly eight digits for this byte to parse.
                    avalue[0] = byte.Parse(pValue.Substring(6), System.Globalization.NumberStyles.HexNumber);
                    avalue[1] = byte.Parse(pValue.Substring(4, 2), System.Globalization.NumberStyles.HexNumber);
                    avalue[2] = byte.Parse(pValue.Substring(2, 2), System.Globalization.NumberStyles.HexNumber);
                    avalue[3] = byte.Parse(pValue.Substring(0, 2), System.Globalization.NumberStyles.HexNumber);
                    asingle = BitConverter.ToSingle(avalue, 0);
                }
                catch (Exception ex)
                {
                    System.Console.WriteLine(ex.Message);
                }
                return asingle;
            }

            private static string SingleToIEEE754Hex(float pValue)
            {
                byte[] netFormat = null;
                StringBuilder sb = new StringBuilder();
                try
                {
                    netFormat = BitConverter.GetBytes(pValue);
                    sb.Append(netFormat[3].ToString("X2"));
                    sb.Append(netFormat[2].ToString("X2"));
                    sb.Append(netFormat[1].ToString("X2"));
                    sb.Append(netFormat[0].ToString("X2"));
                }
                catch (Exception ex)
                {
                    sb.Append(ex.Message);
                }
                return sb.ToString();
            }

            /// <summary>
            /// Maps the type index from a LacNet 36 reply, 1 to 10, to a model label; other indexes
            /// give 'Unknown type'.
            /// </summary>
            private static string XentaType(int idx)
            {
                switch (idx)
                {
                    case 1:
                        return "Xenta 301";
                    case 2:
                        return "Xenta 302";
                    case 3:
                        return "Xenta 401";
                    case 4:
                        return "Xenta 402";
                    case 5:
                        return "Xenta 901";
                    case 6:
                        return "Xenta 281";
                    case 7:
                        return "Xenta 282";
                    case 8:
                        return "Xenta 283";
                    case 9:
                        return "Xenta 401B";
                    case 10:
                        return "Xenta 401C";
                    default:
                        return "Unknown type";
                }
            }

#region LObj and Time
            /// <summary>
            /// Names a five-byte object id given as 10 hex characters; intLobjId1 and intLobjId2
            /// are its first two bytes. First bytes 20, 21 and 24 are system objects. 81 with
            /// second byte 03 is the alarm object, and 81 otherwise is a signal or constant in
            /// module zero. Anything above 81 is in module (first byte minus 129). Other first
            /// bytes return an empty string.
            /// </summary>
            private static string LObjId(int intLobjId1, int intLobjId2, string strHex)
            {
                string strLobjId = "";
                
                if (intLobjId1 == 0x20) //32 - $System
                {
                    strLobjId = "$System";
                }
                else if (intLobjId1 == 0x21) //33 - $NetMon
                {
                    strLobjId = "$NetMon";
                }
                else if (intLobjId1 == 0x24) //36 - $Trendlog
                {
                    // For trend logs, the number is everything from character 4 on, that is bytes
                    // 2 to 4 read as one hex number.
                    strLobjId = "Trendlog #" + Convert.ToInt32(strHex.Substring(4), 16);
                }
                else if (intLobjId1 == 0x81 & intLobjId2 == 3) // 129 - $Alarms
                {
                    strLobjId = "$Alarms";
                }
                else if (intLobjId1 == 0x81)    //129
                {
                    strLobjId = LObjIdSigConst(strHex) + " - " + LObjIdDataType0123(strHex.Substring(5, 1));
                }
                else if (intLobjId1 > 0x81)     //129 
                {
                    // Example: '8201000005' has first byte 82, so module #1. Byte 1 = 01 makes it
                    // a public signal, numbered 0005 = 5. Digit 5 of the string is 0, so Boolean.
                    // The result is 'Public Signal #5 in module #1 - Boolean'.
                    strLobjId = LObjIdSigConst(strHex)
                        + " in module #" + (intLobjId1 - 129) //129 - Module Zero
                        + " - " + LObjIdDataType0123(strHex.Substring(5, 1));
                }

                return strLobjId;
            }

            /// <summary>
            /// Maps the one-byte type code used in value telegrams: 01 Boolean, 05 Integer, 08
            /// Real; other codes give 'Unknown'. LacNetCommand compares the returned text, so
            /// renaming a label changes how values are decoded.
            /// </summary>
            private static string LObjIdDataType010508(string strHex)
            {
                string strDataType;

                switch (strHex)
                {
                    case "01":
                        strDataType = "Boolean";
                        break;
                    case "05":
                        strDataType = "Integer";
                        break;
                    case "08":
                        strDataType = "Real";
                        break;
                    default:
                        strDataType = "Unknown";
                        break;
                }
                return strDataType;
            }

            /// <summary>
            /// Maps the single type digit taken from an object id, 0 to 2, to the same three
            /// labels.
            /// </summary>
            private static string LObjIdDataType0123(string strHex)
            {
                string strDataType;

                switch (strHex)
                {
                    case "0":
                        strDataType = "Boolean";
                        break;
                    case "1":
                        strDataType = "Integer";
                        break;
                    case "2":
                        strDataType = "Real";
                        break;
                    default:
                        strDataType = "Unknown";
                        break;
                }
                return strDataType;
            }

            /// <summary>
            /// Byte 1 of the object id selects a constant (00) or a signal (01), and the number is
            /// bytes 3 and 4 read as hex. Other byte 1 values give 'Unknown Signal'.
            /// </summary>
            private static string LObjIdSigConst(string strHex)
            {
                string strSignal = null;
                switch (strHex.Substring(2, 2))
                {
                    case "00":
                        strSignal = "Public Constant #" + Convert.ToInt32(strHex.Substring(6), 16);
                        break;
                    case "01":
                        strSignal = "Public Signal #" + Convert.ToInt32(strHex.Substring(6), 16);
                        break;
                    default:
                        strSignal = "Unknown Signal";
                        break;
                }
                return strSignal;
            }

            private static string LObjIdModule(string strHex)
            {
                string strModule = null;
                if (strHex == "81")
                {
                    strModule = "";
                }
                else
                {
                    strModule = " in module #" + (Convert.ToInt32(strHex, 16) - 129);
                }
                return strModule;
            }

            /// <summary>
            /// Formats seven time bytes given as 14 hex characters: a two-byte year, month, day, an
            /// hour byte, then minute and second. The top bit of the hour byte is the
            /// daylight-saving flag and its lower 7 bits are the hour. Example: an hour byte of 8E
            /// is binary 10001110, so hour 14 and DST 1.
            /// </summary>
            private static string TimeFromB0(string strHex)
            {
                return Convert.ToInt32(strHex.Substring(0, 4), 16) + "-" +
                    Convert.ToInt32(strHex.Substring(4, 2), 16).ToString("00") + "-" +
                    Convert.ToInt32(strHex.Substring(6, 2), 16).ToString("00") + " " +
                    Convert.ToInt32(HexStringToBinary(strHex.Substring(8, 2)).Substring(1, 7), 2).ToString("00") + ":" +
                    Convert.ToInt32(strHex.Substring(10, 2), 16).ToString("00") + ":" +
                    Convert.ToInt32(strHex.Substring(12, 2), 16).ToString("00") + " DST: " +
                    Convert.ToInt32(HexStringToBinary(strHex.Substring(8, 2)).Substring(0, 1), 2).ToString();
            }

            /// <summary>
            /// Character 1 is the DST mode, parsed as a decimal digit. The on-time is at 2 to 15,
            /// the off-time at 16 to 29 and the offset byte at 30-31. Characters 32 to 35 are
            /// parsed as well, so at least 36 characters are needed.
            /// </summary>
            private static string TimeFromB2(string strHex)
            {
                string strDstMode = DstMode(Convert.ToInt16(strHex.Substring(1, 1)));
                string strTimeOn = TimeFromB0(strHex.Substring(2, 14));
                string strTimeOff = TimeFromB0(strHex.Substring(16, 14));
                string strOffset = Convert.ToInt32(strHex.Substring(30, 2), 16).ToString();
                string strGmtOffset = Convert.ToInt32(strHex.Substring(32, 4), 16).ToString();

                return "DST Mode: " + strDstMode + " - On time: " + strTimeOn + " - Off time: " + strTimeOff + " - Offset: " + strOffset;
            }

            /// <summary>
            /// Maps the DST mode digit 0 to 3; anything else gives 'unknown'.
            /// </summary>
            private static string DstMode(int mode)
            {
                switch (mode)
                {
                    case 0:
                        return "Off";
                    case 1:
                        return "European";
                    case 2:
                        return "Manual";
                    case 3:
                        return "US";
                    default:
                        return "unknown";
                }
            }

            /// <summary>
            /// Maps the alarm event byte: 0 reset, 1 set, 2 acknowledged, anything else unknown.
            /// </summary>
            private static string Event(int evt)
            {
                switch (evt)
                {
                    case 0:
                        return "Reset";
                    case 1:
                        return "Set";
                    case 2:
                        return "Acknowledged";
                    default:
                        return "unknown";
                }
            }

            /// <summary>
            /// Maps the alarm data tag byte, 0 to 3, to its source label; anything else gives
            /// 'unknown'.
            /// </summary>
            private static string EventDataTag(int evt)
            {
                switch (evt)
                {
                    case 0:
                        return "None";
                    case 1:
                        return "System Msg";
                    case 2:
                        return "Netmon Msg";
                    case 3:
                        return "Log Msg";
                    default:
                        return "unknown";
                }
            }
#endregion
        }

        /// <summary>
        ///  This defines the structure for a LonWorks Telegram
        /// </summary>
        public class LonWorksTelegram
        {
            /// <summary>
            /// LonWorksTelegram holds one parsed line. telegramId is its index in
            /// LonWorksTelegrams, taken from the list count at creation.
            /// </summary>
            private int telegramId;
            private int lineNumber;
            private DateTime timeStamp;
            private string handle;
            private string plugin;
            /// <summary>
            /// Tx, Rx or NA from Get.Direction. ProcessDevice and the decoders compare it as exact
            /// text.
            /// </summary>
            private string direction;
            /// <summary>
            /// First word inside the opening bracket, such as CMP or MSG. CMP telegrams are left
            /// out of the device reply pairing.
            /// </summary>
            private string messageType;
            /// <summary>
            /// NV for xif service codes; otherwise the trimmed second bracketed field.
            /// </summary>
            private string serviceType;
            /// <summary>
            /// Decimal index from an xif service code; stays 0 for other telegrams.
            /// </summary>
            private int nvId;
            /// <summary>
            /// Hex text of the message code. It stays null for NV telegrams, which never assign it.
            /// </summary>
            private string code;
            /// <summary>
            /// Code of the request this telegram answers. It is copied from the device for received
            /// telegrams or set by the reply tables, and is empty when unknown.
            /// </summary>
            private string replyToMessage;
            /// <summary>
            /// Set by LacNetCommand; UpdateDevice carries it over to the device.
            /// </summary>
            private bool lacNet;
            /// <summary>
            /// First payload byte as two hex characters, set only for LacNet telegrams.
            /// </summary>
            private string lacNetCommand;
            /// <summary>
            /// True for codes up to 3E that MessageInfo classes as application messages.
            /// </summary>
            private bool appMessage;
            /// <summary>
            /// manufacturer, deviceType and deviceVersion are copied to the device by UpdateDevice
            /// when they are non-empty.
            /// </summary>
            private string manufacturer;
            private string deviceType;
            private string deviceVersion;
            private string deviceHardware;
            /// <summary>
            /// Columns 19 to 32 of the line, trimmed.
            /// </summary>
            private string transactionId;
            /// <summary>
            /// Normalised address used as the device key: [sss/nnn] for slash addresses,
            /// [LocalNode], [No S/N], or the logged text.
            /// </summary>
            private string deviceAddress;
            /// <summary>
            /// Address word exactly as it appears in the log line; Get.Data searches for it to find
            /// the payload.
            /// </summary>
            private string deviceAddressLog;
            /// <summary>
            /// Index of the owning device in LonWorksDevices.
            /// </summary>
            private int deviceId;
            private string neuronId;
            private string programId;
            private int subnet;
            private int node;
            /// <summary>
            /// Set by failure replies and LacNet failure status; UpdateDevice counts it on the
            /// device.
            /// </summary>
            private bool error;
            /// <summary>
            /// Short label of the decoded message.
            /// </summary>
            private string information;
            /// <summary>
            /// Decoded details; some decoders overwrite it and others append to it.
            /// </summary>
            private string content;
            /// <summary>
            /// Payload as logged, with its spaces. The Service PIN and Query ID decoding slice it
            /// by character position.
            /// </summary>
            private string data;
            /// <summary>
            /// Payload with spaces removed. The hex decoders index this string at two characters
            /// per byte.
            /// </summary>
            private string dataNoSpaces;

            #region Public Member Variable Accessors
            /// <summary>
            /// ReplyToMessage starts as an empty string rather than null, so telegrams that are
            /// never assigned a request code compare as empty in Get. The three flags start false.
            /// </summary>
            public LonWorksTelegram(int newId)
            {
                this.telegramId = newId;
                this.replyToMessage = "";
                this.error = false;
                this.lacNet = false;
                this.appMessage = false;
            }

            /// <summary>
            /// Shows the broadcast address text as [Broadcast]. Every other address, including
            /// [LocalNode], is returned as stored.
            /// </summary>
            public string DeviceAddressToString()
            {
                if (this.deviceAddress == "[LocalNode]")
                {
                    return this.deviceAddress.ToString();
                }
                else if (this.deviceAddress == "[RH0xffffffff]")
                {
                    return "[Broadcast]";
                }
                else
                {
                    return this.deviceAddress.ToString();
                }
            }

            public int TelegramId
            {
                get
                {
                    return this.telegramId;
                }
                set
                {
                    this.telegramId = value;
                }
            }
            public int LineNumber
            {
                get
                {
                    return this.lineNumber;
                }
                set
                {
                    this.lineNumber = value;
                }
            }
            public DateTime TimeStamp
            {
                get
                {
                    return this.timeStamp;
                }
                set
                {
                    this.timeStamp = value;
                }
            }
            public string Handle
            {
                get
                {
                    return this.handle;
                }
                set
                {
                    this.handle = value;
                }
            }
            public string Plugin
            {
                get
                {
                    return this.plugin;
                }
                set
                {
                    this.plugin = value;
                }
            }
            public string Direction
            {
                get
                {
                    return this.direction;
                }
                set
                {
                    this.direction = value;
                }
            }
            public string MessageType
            {
                get
                {
                    return this.messageType;
                }
                set
                {
                    this.messageType = value;
                }
            }
            public string ServiceType
            {
                get
                {
                    return this.serviceType;
                }
                set
                {
                    this.serviceType = value;
                }
            }
            public int NvId
            {
                get
                {
                    return this.nvId;
                }
                set
                {
                    this.nvId = value;
                }
            }
            public string Code
            {
                get
                {
                    return this.code;
                }
                set
                {
                    this.code = value;
                }
            }
            public string ReplyToMessage
            {
                get
                {
                    return this.replyToMessage;
                }
                set
                {
                    this.replyToMessage = value;
                }
            }
            public bool LacNet
            {
                get
                {
                    return this.lacNet;
                }
                set
                {
                    this.lacNet = value;
                }
            }
            public string LacNetCommand
            {
                get
                {
                    return this.lacNetCommand;
                }
                set
                {
                    this.lacNetCommand = value;
                }
            }
            public bool AppMessage
            {
                get
                {
                    return this.appMessage;
                }
                set
                {
                    this.appMessage = value;
                }
            }
            public string Manufacturer
            {
                get
                {
                    return this.manufacturer;
                }
                set
                {
                    this.manufacturer = value;
                }
            }
            public string DeviceType
            {
                get
                {
                    return this.deviceType;
                }
                set
                {
                    this.deviceType = value;
                }
            }
            public string DeviceVersion
            {
                get
                {
                    return this.deviceVersion;
                }
                set
                {
                    this.deviceVersion = value;
                }
            }
            public string DeviceHardware
            {
                get
                {
                    return this.deviceHardware;
                }
                set
                {
                    this.deviceHardware = value;
                }
            }
            public string TransactionId
            {
                get
                {
                    return this.transactionId;
                }
                set
                {
                    this.transactionId = value;
                }
            }
            public string DeviceAddress
            {
                get
                {
                    return this.deviceAddress;
                }
                set
                {
                    this.deviceAddress = value;
                }
            }
            public string DeviceAddressLog
            {
                get
                {
                    return this.deviceAddressLog;
                }
                set
                {
                    this.deviceAddressLog = value;
                }
            }
            public int DeviceId
            {
                get
                {
                    return this.deviceId;
                }
                set
                {
                    this.deviceId = value;
                }
            }
            public string NeuronId
            {
                get
                {
                    return this.neuronId;
                }
                set
                {
                    this.neuronId = value;
                }
            }
            public string ProgramId
            {
                get
                {
                    return this.programId;
                }
                set
                {
                    this.programId = value;
                }
            }
            public int Subnet
            {
                get
                {
                    return this.subnet;
                }
                set
                {
                    this.subnet = value;
                }
            }
            public int Node
            {
                get
                {
                    return this.node;
                }
                set
                {
                    this.node = value;
                }
            }
            public bool Error
            {
                get
                {
                    return this.error;
                }
                set
                {
                    this.error = value;
                }
            }
            public string Information
            {
                get
                {
                    return this.information;
                }
                set
                {
                    this.information = value;
                }
            }
            public string Content
            {
                get
                {
                    return this.content;
                }
                set
                {
                    this.content = value;
                }
            }
            public string Data
            {
                get
                {
                    return this.data;
                }
                set
                {
                    this.data = value;
                }
            }
            public string DataNoSpaces
            {
                get
                {
                    return this.dataNoSpaces;
                }
                set
                {
                    this.dataNoSpaces = value;
                }
            }
            #endregion
        }

        /// <summary>
        ///  This defines the structure for LonWorks Device from addresses in telegrams
        /// </summary>
        public class LonWorksDevice
        {
            /// <summary>
            /// LonWorksDevice groups every telegram sent to or from one normalised address.
            /// deviceId is its index in LonWorksDevices.
            /// </summary>
            private int deviceId;
            private string deviceAddress;
            /// <summary>
            /// tx counts every transmitted telegram; rx counts received ones except completion
            /// events.
            /// </summary>
            private int tx;
            private int rx;
            /// <summary>
            /// Incremented once for each telegram whose Error flag is set.
            /// </summary>
            private int errors;
            /// <summary>
            /// Code of the last telegram transmitted to this device. It is handed to the next
            /// received non-CMP telegram as that telegram's ReplyToMessage.
            /// </summary>
            private string replyToMessage;
            /// <summary>
            /// neuronId, programId, manufacturer, deviceType and deviceVersion are overwritten by
            /// UpdateDevice with each non-empty value a telegram decodes.
            /// </summary>
            private string neuronId;
            private string programId;
            /// <summary>
            /// subnet and node are filled from the telegram that created the device; both are 0 for
            /// addresses without a slash.
            /// </summary>
            private int subnet;
            private int node;
            /// <summary>
            /// Set once any of the device's telegrams decodes as LacNet, and never cleared.
            /// </summary>
            private bool lacNet;
            private string manufacturer;
            private string deviceType;
            private string deviceVersion;
            private string deviceHardware;

            #region Public Member Variable Accessors
            /// <summary>
            /// Starts with zero counters and an empty pending code, so the first received telegram
            /// has nothing to pair with.
            /// </summary>
            public LonWorksDevice(int newId)
            {
                this.deviceId = newId;
                this.lacNet = false;
                this.replyToMessage = "";
                this.tx = 0;
                this.rx = 0;
                this.errors = 0;
            }

            /// <summary>
            /// Same display rule as LonWorksTelegram.DeviceAddressToString: the broadcast address
            /// text shows as [Broadcast].
            /// </summary>
            public override string ToString()
            {
                if (this.deviceAddress == "[LocalNode]")
                {
                    return this.deviceAddress.ToString();
                }
                else if (this.deviceAddress == "[RH0xffffffff]")
                {
                    return "[Broadcast]";
                }
                else
                {
                    return this.deviceAddress.ToString();
                }
            }

            public int DeviceId
            {
                get
                {
                    return this.deviceId;
                }
                set
                {
                    this.deviceId = value;
                }
            }
            public string DeviceAddress
            {
                get
                {
                    return this.deviceAddress;
                }
                set
                {
                    this.deviceAddress = value;
                }
            }
            public int Tx
            {
                get
                {
                    return this.tx;
                }
                set
                {
                    this.tx = value;
                }
            }
            public int Rx
            {
                get
                {
                    return this.rx;
                }
                set
                {
                    this.rx = value;
                }
            }
            public int Errors
            {
                get
                {
                    return this.errors;
                }
                set
                {
                    this.errors = value;
                }
            }
            public string ReplyToMessage
            {
                get
                {
                    return this.replyToMessage;
                }
                set
                {
                    this.replyToMessage = value;
                }
            }
            public string NeuronId
            {
                get
                {
                    return this.neuronId;
                }
                set
                {
                    this.neuronId = value;
                }
            }
            public string ProgramId
            {
                get
                {
                    return this.programId;
                }
                set
                {
                    this.programId = value;
                }
            }
            public int Subnet
            {
                get
                {
                    return this.subnet;
                }
                set
                {
                    this.subnet = value;
                }
            }
            public int Node
            {
                get
                {
                    return this.node;
                }
                set
                {
                    this.node = value;
                }
            }
            public bool LacNet
            {
                get
                {
                    return this.lacNet;
                }
                set
                {
                    this.lacNet = value;
                }
            }
            public string Manufacturer
            {
                get
                {
                    return this.manufacturer;
                }
                set
                {
                    this.manufacturer = value;
                }
            }
            public string DeviceType
            {
                get
                {
                    return this.deviceType;
                }
                set
                {
                    this.deviceType = value;
                }
            }
            public string DeviceVersion
            {
                get
                {
                    return this.deviceVersion;
                }
                set
                {
                    this.deviceVersion = value;
                }
            }
            public string DeviceHardware
            {
                get
                {
                    return this.deviceHardware;
                }
                set
                {
                    this.deviceHardware = value;
                }
            }
            #endregion
        }

        public class DeviceAddressTranslation
        {
            public DeviceAddressTranslation()
            {
            }
        }
    }
}
