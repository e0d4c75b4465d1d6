namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    /// <summary>
    /// Positions of the header values in the array NW8000ReadData.GetHeaderInformation returns.
    /// </summary>
    public enum StruxureSiteFile
    {
        BlockStart = 0,
        HostLoc = 1,
        TORRIDORLoc = 2,
        LCMLoc = 3,
    }
}
