namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
	/// <summary>
	/// Messages class, to centralize error, warning & other messages.
	/// </summary>
	public class Messages
	{
		/// <summary>
		/// Enumerator of issues to be tracked.
		/// </summary>
		public enum Issues
		{
			/// <summary>
			/// Not Supported.
			/// </summary>
			NOT_SUPPORTED,

			/// <summary>
			/// Create a schedule for this block.
			/// </summary>
			CREATE_SCHEDULE,

			/// <summary>
			/// Missing block reference.
			/// </summary>
			MISSING_REFERENCE,

			/// <summary>
			/// Trend clear not used.
			/// </summary>
			TREND_CLEAR,

			/// <summary>
			/// Schedule Migrated.
			/// </summary>
			SCHEDULE_MIGRATED,

			/// <summary>
			/// No Define Link found.
			/// </summary>
			NO_DEFINE_LINK,

			/// <summary>
			/// Bad Link found.
			/// </summary>
			BAD_LINK,

			/// <summary>
			/// Bad Unit found.
			/// </summary>
			BAD_UNITS,

			/// <summary>
			/// Range Check Unit.
			/// </summary>
			RANGE_CHECK,

			/// <summary>
			/// No Log Point.
			/// </summary>
			NO_LOG_POINT,

			/// <summary>
			/// Link Not Found.
			/// </summary>
			LINK_NOT_FOUND,

			/// <summary>
			/// Non Schedule Link Found.
			/// </summary>
			NON_SCHEDULE_LINK,

			/// <summary>
			/// Missing Input Link Found.
			/// </summary>
			MISSING_INPUT_LINK,

			/// <summary>
			/// External Link Found.
			/// </summary>
			EXTERNAL_LINK,

			/// <summary>
			/// Combined Schedules Found.
			/// </summary>
			COMBINED_SCHEDULES,

			/// <summary>
			/// Schedule Linked.
			/// </summary>
			SCHEDULE_LINK,

			/// <summary>
			/// Trend String Found.
			/// </summary>
			TREND_STRING,

			/// <summary>
			/// Duplicate device address.
			/// </summary>
			DUPLICATE_ADDRESS,

			/// <summary>
			/// Empty Schedule found.
			/// </summary>
			EMPTY_SCHEDULE,

			/// <summary>
			/// Address Range Error found.
			/// </summary>
			ADDRESS_RANGE,
		}
	}
}
