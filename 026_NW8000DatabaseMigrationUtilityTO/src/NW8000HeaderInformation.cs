using System;
using System.Globalization;
using System.Reflection;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// This class will handle storing the file header information from the input
    /// file. This information will include the following (as stored in the NGC file)
    /// </summary>
    public class NW8000HeaderInformation
    {
        /// <summary>
        /// This is the starting location of the first block in this file.
        /// </summary>
        private int BlockStart;

        /// <summary>
        /// This is the TORRIDOR number we are using.
        /// </summary>
        private int TORRIDORNumber;

        /// <summary>
        /// This is the host we are using.
        /// </summary>
        private int HostNumber;

        /// <summary>
        /// This is the LCM number we are using.
        /// </summary>
        private int LCMNumber;

        /// <summary>
        /// TORRIDOR block count.
        /// </summary>
        private int TORRIDORBlockCount;

        ///User name, or site name as we call it internally.
        private string userInformation;

        /// <summary>
        /// VersionID letter.
        /// </summary>
        private string toolVersion;

        /// <summary>
        /// This routine will store the information recovered from the input file to the header.
        /// </summary>
        /// <param name="inData">Array of the decoded information.</param>
        public void PutData(int[] inData)
        {
            // Each value is read from inData at a position fixed by StruxureSiteFile. inData must
            // be long enough for all four positions, or this throws IndexOutOfRangeException.
            BlockStart  = inData[(int)StruxureSiteFile.BlockStart];
            TORRIDORNumber   = inData[(int)StruxureSiteFile.TORRIDORLoc];
            HostNumber  = inData[(int)StruxureSiteFile.HostLoc];
            LCMNumber   = inData[(int)StruxureSiteFile.LCMLoc];
        }


        /// <summary>
        /// Get the starting location of the first block.
        /// </summary>
        public int GetStart
        {
            get { return BlockStart; }
        }


        /// <summary>
        /// Get the data encoded the LCMNumber.
        /// </summary>
        public int GetLCM
        {
            get { return LCMNumber; }
        }

        /// <summary>
        /// This gets the field derived from the input file for this header.
        /// </summary>
        public int GetTORRIDOR
        {
            get { return TORRIDORNumber; }
        }

        /// <summary>
        /// This gets the field derived from the input file for this header.
        /// </summary>
        public int GetHost
        {
            get { return HostNumber; }
        }

        /// <summary>
        /// This gets the field derived from the input file for this header.
        /// </summary>
        public int GetBlockCount
        {
            set { TORRIDORBlockCount = value; }
            get { return TORRIDORBlockCount; }
        }

        /// <summary>
        /// We read this too from the block list, needs to be checked for good characters.
        /// </summary>
        public string gUserInformation 
        { 
            get { return userInformation; }
            set
            {
                // An empty name is stored as "No Name". A null value throws NullReferenceException
                // on Length.
                if(value.Length < 1)
                {
                    userInformation = "No Name";
                }
                else
                {
                    // Every non-empty name is passed through NW8CheckBadCharacter before it is
                    // stored. Because of that, the getter may return text that differs from what
                    // was set.
                    userInformation = NW8000BlockVariable.NW8CheckBadCharacter(value);
                }
            }
        }

            /// <summary>
            /// Getter/setter for the 'VersionID' string.
            /// </summary>
        public string ToolVersion {
            get { return toolVersion; }
            set { toolVersion = value; }  }

        /// <summary>
        /// This function returns the current version that we used to make this conversion.
        /// </summary>
        /// <returns>Version string</returns>
        internal string GetTransitionVersion()
        {
            Assembly entryAssembly = Assembly.GetEntryAssembly();
            string version = string.Empty;
            // GetEntryAssembly can return null, for example when the code is hosted by unmanaged
            // code. In that case the version shown in the heading is an empty string.
            if (entryAssembly != null)
            {
                Version AppVersion = entryAssembly.GetName().Version;
                version = string.Format(CultureInfo.CurrentCulture, "{0}", AppVersion);
            }
            return version;
        }
    }
}
