/*
 * Defines the integer-valued retain levels that IConfigureProperty reads and sets.
 */
namespace MELSALIO.WorkStation.Automation.Interface.V201.Entities
{
    public enum RetainLevel
    {
        No = 0,
        WarmStart = 1,
        ColdStart = 2
    }
}
