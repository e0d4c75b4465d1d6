namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// A communication port of the NETWORK 8000 unit, as NW8000PortDefines.CapturePort returns it.
    /// </summary>
    public class NW8000CommunicationPort
    {
    }
}
