/*
 * A mutable record of one property: its identifiers, its naming and type fields, and its value
 * kept in integer, real and string slots plus a general Value string.
 */
namespace EVBETIX_xbk_Analyzer
{
    public class EvbetixPropertyDb
    {
        public long? Id;
        public long? ObjectInstanceId;
        public string GUID;
        public string Name;
        public string Path;
        public string TypeName;
        public string Base;
        public long? IntValue;
        public double? RealValue;
        public string StringValue;
        public string Value;

        /// <summary>
        /// Every field starts null, so the nullable numbers can tell an unset value from zero.
        /// </summary>
        public EvbetixPropertyDb()
        {
            Id = null;
            ObjectInstanceId = null;
            GUID = null;
            Name = null;
            Path = null;
            TypeName = null;
            Base = null;
            IntValue = null;
            RealValue = null;
            StringValue = null;
            Value = null;
        }
    }
}
