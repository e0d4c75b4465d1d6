using System;
using System.Collections.Generic;
using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
using MELSALIO.WorkStation.Automation.Interface.V0.Schedules;
using MELSALIO.WorkStation.Automation.Interface.V0.Units;

namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    [CLSCompliant(false)]
    public interface ISchedule
    {
        /// <summary>
        /// Create a new calendar.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="dates"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateCalendar(ObjectPath path, IList<CalendarItem> dates, string description = null,
                              string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new BACnet calendar.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="dates"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetCalendar(ObjectPath path, IList<CalendarItem> dates, string foreignAddress = null,
                                    string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Retrieve the date list of the specified scheduling object.
        /// If the supplied date list is not null, then the building object will be updated accordingly.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="dates"></param>
        /// <returns></returns>
        [OperationContract]
        Result<IList<CalendarItem>> GetSetCalendarDates(ObjectPath path, IList<CalendarItem> dates);

        /// <summary>
        /// Create a new analog (real number) schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateAnalogSchedule(ObjectPath path, IList<ScheduleEvent<double>> events, double? defaultValue = null,
                                    string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new BACnet (JCI) analog (real number) schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetAnalogSchedule(ObjectPath path, IList<ScheduleEvent<double>> events, double? defaultValue = null,
                                          string foreignAddress = null, string description = null, string note1 = null,
                                          string note2 = null);

        /// <summary>
        /// Create a new multistate (enumerated integer) schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateMultistateSchedule(ObjectPath path, IList<ScheduleEvent<int>> events, int? defaultValue = null,
                                        string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new BACnet (JCI) multistate (enumerated integer) schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetIntegerSchedule(ObjectPath path, IList<ScheduleEvent<int>> events, int? defaultValue = null,
                                           string foreignAddress = null, string description = null, string note1 = null,
                                           string note2 = null);

        /// <summary>
        /// Create a new (boolean) digital schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateDigitalSchedule(ObjectPath path, IList<ScheduleEvent<bool>> events, bool? defaultValue = null,
                                     string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new LON Menta/Xenta (boolean) digital schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateLonMentaXentaDigitalSchedule(ObjectPath path, IList<ScheduleEvent<bool>> events, bool? defaultValue = null,
                                                  string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new BACnet (JCI) (boolean) digital schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetDigitalSchedule(ObjectPath path, IList<ScheduleEvent<bool>> events, bool? defaultValue = null,
                                           string foreignAddress = null, string description = null,
                                           string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new BACnet (standard) (boolean) digital schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetBooleanSchedule(ObjectPath path, IList<ScheduleEvent<bool>> events, bool? defaultValue = null,
                                           string foreignAddress = null, string description = null,
                                           string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new BACnet (standard) multistate (enumerated integer) digital schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetMultistateSchedule(ObjectPath path, IList<ScheduleEvent<uint>> events, long? defaultValue = null,
                                              string foreignAddress = null, string description = null, string note1 = null,
                                              string note2 = null);

        /// <summary>
        /// Create a new BACnet (standard) enumerated (enumerated integer) digital schedule.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <param name="defaultValue"></param>
        /// <param name="foreignAddress"></param>
        /// <param name="description"></param>
        /// <param name="note1"></param>
        /// <param name="note2"></param>
        /// <returns></returns>
        [OperationContract]
        Result CreateBacnetEnumeratedSchedule(ObjectPath path, IList<ScheduleEvent<uint>> events, long? defaultValue = null,
                                              string foreignAddress = null, string description = null, string note1 = null,
                                              string note2 = null);

        /// <summary>
        /// Retrieve the events of the specified scheduling object.
        /// If the supplied event list is not null, then the building object will be updated accordingly.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <returns></returns>
        [OperationContract]
        Result<IList<ScheduleEvent<double>>> GetSetRealNumberEvents(ObjectPath path, IList<ScheduleEvent<double>> events);

        /// <summary>
        /// Retrieve the events of the specified scheduling object.
        /// If the supplied event list is not null, then the building object will be updated accordingly.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <returns></returns>
        [OperationContract]
        Result<IList<ScheduleEvent<int>>> GetSetIntegerEvents(ObjectPath path, IList<ScheduleEvent<int>> events);

        /// <summary>
        /// Retrieve the events of the specified scheduling object.
        /// If the supplied event list is not null, then the building object will be updated accordingly.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <returns></returns>
        [OperationContract]
        Result<IList<ScheduleEvent<bool>>> GetSetBooleanEvents(ObjectPath path, IList<ScheduleEvent<bool>> events);

        /// <summary>
        /// Retrieve the events of the specified scheduling object.
        /// If the supplied event list is not null, then the building object will be updated accordingly.
        /// </summary>
        /// <param name="path"></param>
        /// <param name="events"></param>
        /// <returns></returns>
        [OperationContract]
        Result<IList<ScheduleEvent<uint>>> GetSetUnsignedIntegerEvents(ObjectPath path, IList<ScheduleEvent<uint>> events);
    }
}
