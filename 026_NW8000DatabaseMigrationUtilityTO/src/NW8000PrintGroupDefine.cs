/*
 * Reads the five print device entries of one print group from a raw database image.
 * DefinePrintGroup finds the third block through FindBlock's offset chain, skips 16 bytes plus 35
 * bytes for each earlier group, and decodes five 7-byte entries, each a type byte followed by six
 * data bytes. The image is held in a static field, so the latest constructor call decides what
 * every instance reads.
 */
using System;
using System.Collections.ObjectModel;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    internal class NW8000PrintGroupDefine
    {
        #region Private Properties

        private const Int32 PrintBlock = 3;
        private const Int32 PrintDeviceCount = 5;

        /// <summary>
        /// makes a copy of the NCS to store information
        /// </summary>
        private static Byte[] LocalData;

        #endregion Private Properties

        #region Public Properties

        public NW8000PrintGroupDefine(Byte[] workData)
        {
            LocalData = workData;
        }

        //**************************** ReadPrintDeviceDefines ******************************
        //Functionality:
        //  Read in the Print Devices defined in the Print Device Groups
        //**************************** NW8000PrintGroupDefine ******************************
        public Collection<NW8000PrintGroup> DefinePrintGroup(Int32 index)
        {
            Int32 address = FindBlock(PrintBlock);
            Collection<NW8000PrintGroup> groups = new Collection<NW8000PrintGroup>();
            // E.g. group index 2 starts 16 + 70 bytes into the block; the 35 bytes per group are
            // five entries of seven.
            address += 16 + (index * 35);
            for (Int32 group = 0; group < PrintDeviceCount; group++)
            {
                NW8000PrintGroup port = new NW8000PrintGroup();
                port.DeviceType = LocalData[address++];
                // Every case moves address six bytes past the type byte, so the next entry stays
                // aligned.
                switch (port.DeviceType)
                {
                    case 0:
                        port.HostLogicalName = "UnUsed";
                        address += 6;   //Not defined
                        break;

                    case 2:
                        // Type 2 holds the LAN, parent, device and extended node bytes, the
                        // zero-based port number and one fill byte.
                        port.LanNumber = LocalData[address++];
                        port.ParentNode = LocalData[address++];
                        port.DeviceNode = LocalData[address++];
                        port.ExtendedNode = LocalData[address++];
                        port.PortNumber = LocalData[address++];
                        ++address;      //Fill Byte
                        break;

                    case 1:
                        // Six name bytes are copied into seven slots, so the last character is
                        // NUL; each byte becomes the char with the same code, and HostLogicalName
                        // keeps the first five.
                        Byte[] array = new Byte[7];
                        Array.Copy(LocalData, address, array, 0, 6);
                        Char[] convert = new Char[7];
                        for (Int32 ans = 0; ans < 7; ans++)
                        {
                            convert[ans] = (Char)array[ans];
                        }
                        port.HostLogicalName = new String(convert);
                        address += 6;
                        break;

                    default:
                        address += 6;
                        break;
                }
                groups.Add(port);
            }
            return groups;
        }

        private static Int32 FindBlock(Int32 blockCount)
        {
            Int32 index = 128;
            Int32 sPointer = 3;
            for (Int32 group = 0; group < blockCount; group++)
            {
                // blockCount 3 reads Int32 values at offset 8, then at the first result plus 5,
                // then at the second result plus 5, and returns the last value read.
                index = sPointer + 5;
                sPointer = BitConverter.ToInt32(LocalData, index);
            }
            return sPointer;
        }

        #endregion Public Properties
    }
}
