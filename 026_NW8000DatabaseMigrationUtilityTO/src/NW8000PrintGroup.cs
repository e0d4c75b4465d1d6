/*
 * Holds one print device's network address fields and formats them as Net, TORRIDOR, LCM and port
 * text for the report. PortAddress reads all the fields at once, so it reflects whatever the
 * setters last stored.
 */
using System;
using System.Globalization;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    internal class NW8000PrintGroup
    {
        #region Private Properties

        private byte print_device_type;
        private byte lan_number;
        private byte parent_node;
        private byte device_node;
        private byte extended_node;
        private byte port_number;
        private String host_logical_name = String.Empty;

        #endregion Private Properties

        #region Public Properties

        public Byte DeviceType
        {
            get { return print_device_type; }
            set { print_device_type = value; }
        }

        public Int16 LanNumber
        {
            get { return lan_number; }
            // Only the low byte is stored, so 300 is kept as 44.
            set { lan_number = (Byte)value; }
        }

        public Byte ParentNode
        {
            get { return parent_node; }
            set { parent_node = value; }
        }

        public Byte DeviceNode
        {
            get { return device_node; }
            set { device_node = value; }
        }

        public Byte ExtendedNode
        {
            get { return extended_node; }
            set { extended_node = value; }
        }

        public Byte PortNumber
        {
            // Stored zero-based and shown one-based: a stored 0 reads as 1, and 255 wraps to 0.
            get { return (Byte)(port_number + 1); }
            set { port_number = value; }
        }

        //************************ PortAddress **************************
        //Functionality:
        //  Return a formatted address representing this port address
        //******************* NW8000PrintGroup ***********************
        public String PortAddress
        {
            get
            {
                Int32 net = 0;
                Int32 torridor = 0;
                String torridorName = String.Format(CultureInfo.CurrentCulture, "TORRIDOR");
                Int32 lcm = 0;
                String lcmName = String.Format(CultureInfo.CurrentCulture, "Local");

                // All three node bytes at zero means no address, shown as red error text.
                if ((lan_number == 0) && (parent_node == 0) && (device_node == 0))
                {
                    return String.Format(CultureInfo.CurrentCulture, "<FONT COLOR=\"Red\">Error undefined Address!</FONT>");
                }

                net = lan_number;
                // Node numbers above 32 are offset by 32, e.g. parent 35 gives TORRIDOR 3. A
                // device node above 96 gives LCM number device minus 96, and one from 33 to 96
                // replaces the TORRIDOR number.
                torridor = (parent_node > 32) ? parent_node - 32 : 0;

                if (device_node > 96)
                {
                    lcm = device_node - 96;
                    lcmName = String.Format(CultureInfo.CurrentCulture, "LCM");
                }
                else if (device_node > 32)
                {
                    torridor = device_node - 32;
                }
                if (lcm > 0)
                {
                    // E.g. LAN 1, parent 35, device 100 and stored port 0 give
                    // "Net01:TORRIDOR03:LCM04:P1".
                    return String.Format(CultureInfo.CurrentCulture, "Net{0:D2}:{4}{1:D2}:{3}{2:D2}:P{5}", net, torridor, lcm, lcmName, torridorName, PortNumber);
                }

                // Without an LCM the fourth part is the word Local, e.g. LAN 1, parent 0, device
                // 40 gives "Net01:TORRIDOR08:Local:P1".
                return String.Format(CultureInfo.CurrentCulture, "Net{0:D2}:{4}{1:D2}:{3}:P{5}", net, torridor, lcm, lcmName, torridorName, PortNumber);
            }
        }

        public String HostLogicalName
        {
            get { return host_logical_name; }
            // Keeps the first five characters; a shorter string makes Substring throw
            // ArgumentOutOfRangeException.
            set { host_logical_name = value.Substring(0, 5); }
        }

        #endregion Public Properties
    }
}
