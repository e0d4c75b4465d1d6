namespace MELSALIO.WorkStation.Automation.Interface.V202
{
    using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
    using MELSALIO.WorkStation.Automation.Interface.V0.Schedules;
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;

    /// <summary>
    /// Scheduling interface.
    /// </summary>
    [CLSCompliant(true)]
    [ServiceContract()]
    [Enumerations(Relaxed = true)]
    public interface ISchedule
    {
        /// <summary>
        /// Create a common pattern schedule calendar.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="dates">List of fixed dates for this calendar.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to calendar instance.</returns>
        [OperationContract]
        Result CreateCommonCalendar(ObjectPath path, IList<CalendarItem> dates, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a common pattern schedule for a real number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateCommonAnalogSchedule(ObjectPath path, IList<ScheduleEvent<double>> events, Double? defaultValue = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a common pattern schedule for a boolean.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateCommonDigitalSchedule(ObjectPath path, IList<ScheduleEvent<Boolean>> events, Boolean? defaultValue = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a common pattern schedule for a integer number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateCommonMultistateSchedule(ObjectPath path, IList<ScheduleEvent<Int32>> events, Int32? defaultValue = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule calendar.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="dates">List of fixed dates for this calendar.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to calendar instance.</returns>
        [OperationContract]
        Result CreateBacNetCalendar(ObjectPath path, IList<CalendarItem> dates, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule for a real number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetAnalogSchedule(ObjectPath path, IList<ScheduleEvent<Double>> events, Double? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule for a boolean.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetBooleanSchedule(ObjectPath path, IList<ScheduleEvent<Boolean>> events, Boolean? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule for a boolean.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetDigitalSchedule(ObjectPath path, IList<ScheduleEvent<Boolean>> events, Boolean? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule for an enumerated number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetEnumeratedSchedule(ObjectPath path, IList<ScheduleEvent<long>> events, long? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule for an integral number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetIntegerSchedule(ObjectPath path, IList<ScheduleEvent<Int32>> events, Int32? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern schedule for a unsigned long.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetMultistateSchedule(ObjectPath path, IList<ScheduleEvent<long>> events, long? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet pattern calendar.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="dates">List of fixed dates for this calendar.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to calendar instance.</returns>
        [OperationContract]
        Result CreateBacNetProxyCalendar(ObjectPath path, IList<CalendarItem> dates, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet proxy pattern schedule for a real number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetProxyAnalogSchedule(ObjectPath path, IList<ScheduleEvent<Double>> events, Double? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet proxy pattern schedule for a boolean.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetProxyBooleanSchedule(ObjectPath path, IList<ScheduleEvent<Boolean>> events, Boolean? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet proxy pattern schedule for an enumerated number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetProxyEnumeratedSchedule(ObjectPath path, IList<ScheduleEvent<long>> events, long? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet proxy pattern schedule for an integral number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetProxyIntegerSchedule(ObjectPath path, IList<ScheduleEvent<Int32>> events, Int32? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a BACnet proxy pattern schedule for a unsigned long.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a BACnet calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateBacNetProxyMultistateSchedule(ObjectPath path, IList<ScheduleEvent<long>> events, long? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a proprietary pattern calendar.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="dates">List of fixed dates for this calendar.</param>
        /// <param name="bacnetObjectId">Create a proprietary calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to calendar instance.</returns>
        [OperationContract]
        Result CreateMpxCalendar(ObjectPath path, IList<CalendarItem> dates, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a proprietary proxy pattern schedule for a real number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a proprietary calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateMpxAnalogSchedule(ObjectPath path, IList<ScheduleEvent<Double>> events, Double? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a proprietary proxy pattern schedule for a boolean.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a proprietary calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateMpxDigitalSchedule(ObjectPath path, IList<ScheduleEvent<Boolean>> events, Boolean? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a proprietary proxy pattern schedule for an enumerated number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a proprietary calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateMpxEnumeratedSchedule(ObjectPath path, IList<ScheduleEvent<long>> events, long? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a proprietary proxy pattern schedule for an integral number.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <param name="defaultValue">Default value when no schedule events are configured.</param>
        /// <param name="bacnetObjectId">Create a proprietary calendar object with a given object ID.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to schedule instance.</returns>
        [OperationContract]
        Result CreateMpxMultistateSchedule(ObjectPath path, IList<ScheduleEvent<long>> events, long? defaultValue = null, Int32? bacnetObjectId = null, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Get or set calendar data.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="dates">List of fixed dates for this calendar.</param>
        /// <returns>An ItemList containing all calendar entries.</returns>
        [OperationContract]
        Result<IList<CalendarItem>> GetSetCalendarDates(ObjectPath path, IList<CalendarItem> dates);

        /// <summary>
        /// Get or set schedule events for a scalar real number schedule.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <returns>List of schedule events for a scalar real number schedule.</returns>
        [OperationContract]
        Result<IList<ScheduleEvent<double>>> GetSetRealNumberEvents(ObjectPath path, IList<ScheduleEvent<double>> events);

        /// <summary>
        /// Get or set schedule events for a scalar integer schedule.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <returns>List of schedule events for a scalar integer schedule.</returns>
        [OperationContract]
        Result<IList<ScheduleEvent<int>>> GetSetIntegerEvents(ObjectPath path, IList<ScheduleEvent<int>> events);

        /// <summary>
        /// Get or set schedule events for a boolean schedule.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <returns>List of schedule events for a boolean schedule.</returns>
        [OperationContract]
        Result<IList<ScheduleEvent<bool>>> GetSetBooleanEvents(ObjectPath path, IList<ScheduleEvent<bool>> events);

        /// <summary>
        /// Get or set schedule events for an unsigned integer schedule.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="events">List of schedule events.</param>
        /// <returns>List of schedule events for an unsigned integer schedule.</returns>
        [OperationContract]
        Result<IList<ScheduleEvent<long>>> GetSetUnsignedIntegerEvents(ObjectPath path, IList<ScheduleEvent<long>> events);
    }
}
