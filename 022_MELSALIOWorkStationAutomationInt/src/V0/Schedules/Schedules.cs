/*
 * Holds the AnyYear constant and week-of-month values, which skip 7 to 254 between LastWeek (6)
 * and AnyWeek (255).
 */
namespace MELSALIO.WorkStation.Automation.Interface.V0.Schedules
{
    public static class Constant
    {
        public const int AnyYear = 2155;
    }

    public enum WeekOfMonth
    {
        FirstWeek = 1,
        SecondWeek = 2,
        ThirdWeek = 3,
        FourthWeek = 4,
        FifthWeek = 5,
        LastWeek = 6,
        AnyWeek = 255,
    }
}
