/*
 * Wraps a raw Network 8000 database image so communication port entries can be read from it. The
 * image sits in a static field, so every instance reads whichever array was passed to the latest
 * constructor.
 */
using System;

//Read Information on Network 8000 Entrys
namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    internal class NW8000PortDefines
    {
        #region Private properties

        private static Byte[] inputData;

        #endregion Private properties

        #region Public Methods

        public NW8000PortDefines(byte[] readData)
        {
            inputData = readData;
        }

        public NW8000CommunicationPort CapturePort(Int32 index)
        {
            return new NW8000CommunicationPort();
        }

        private static Int32 FindBlock(Int32 blockCount)
        {
            Int32 index = 128;
            Int32 sPointer = 3;
            for (Int32 group = 0; group < blockCount; group++)
            {
                index = sPointer + 5;
                // Follows a chain of 32-bit offsets: starting from 3, each step reads the Int32
                // five bytes past the current offset.
                sPointer = BitConverter.ToInt32(inputData, index);
            }
            return sPointer;
        }

        #endregion Public Methods
    }
}
