namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    /// <summary>
    /// Reference to a 64 bit integer value.
    /// </summary>
    public class REE
    {
        public long? Value { get; set; }
    }
}
