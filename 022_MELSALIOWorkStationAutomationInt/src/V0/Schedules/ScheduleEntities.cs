using System;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Schedules
{
    /// <summary>
    /// A calendar entry: a date, a date range, or a weekday in a week of a month
    /// (<see cref="Constant.AnyYear"/> and <see cref="WeekOfMonth.AnyWeek"/> match every year or week).
    /// </summary>
    [Serializable]
    public struct CalendarItem
    {
        public CalendarItem(DateTime from, DateTime? to = null) : this()
        {
            From = from;
            To = to ?? from;
        }

        public CalendarItem(int month, WeekOfMonth weekOfMonth, DayOfWeek dayOfWeek, int year = Constant.AnyYear) : this()
        {
            Year = year;
            Month = month;
            WeekOfMonth = weekOfMonth;
            DayOfWeek = dayOfWeek;
        }

        public DateTime? From { get; }

        public DateTime? To { get; }

        public int? Year { get; }

        public int? Month { get; }

        public WeekOfMonth? WeekOfMonth { get; }

        public DayOfWeek? DayOfWeek { get; }
    }

    /// <summary>
    /// A weekly schedule entry: from a start time to an end time on a weekday the schedule holds a value.
    /// </summary>
    [Serializable]
    public struct ScheduleEvent<T>
    {
        public ScheduleEvent(DayOfWeek dayOfWeek, TimeSpan start, TimeSpan end, T value)
        {
            DayOfWeek = dayOfWeek;
            Start = start;
            End = end;
            Value = value;
        }

        public DayOfWeek DayOfWeek { get; }

        public TimeSpan Start { get; }

        public TimeSpan End { get; }

        public T Value { get; }
    }
}
