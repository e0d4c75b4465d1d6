using System;

namespace MELSALIO.WorkStation.Automation.Interface.V200.Entities
{
    /// <summary>
    /// One version of a library custom type.
    /// </summary>
    [Serializable]
    public struct LibraryHandle
    {
        public LibraryHandle(string customType, int version)
        {
            CustomType = customType;
            Version = version;
        }

        public string CustomType { get; }

        public int Version { get; }
    }
}
