namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;

    using V0.Alarms;
    using V0.Entities;
    using V0.Units;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with alarms.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IAlarm
    {
        /// <summary>
        /// Creates an out of range alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="upperLimit">The upper limit of this alarm.</param>
        /// <param name="lowerLimit">The lower limit of this alarm.</param>
        /// <param name="deadband">The dead band of this alarm.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="monitoredVariableUnit">The unit of the monitored variable. If no unit is specified, the monitored variable's unit is used.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="aboveUpperLimitMessage">The alarm message when an alarm with this object is active and the limits are exceeded in the positive direction.</param>
        /// <param name="belowLowerLimitMessage">The alarm message when an alarm with this object is active and the limits are exceeded in the negative direction.</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="aboveUpperLimitPriority">The alarm priority when an alarm with this object is active
        /// and the range limits are exceeded in the positive direction (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="belowLowerLimitPriority">The alarm priority when an alarm with this object is active
        /// and the range limits are exceeded in the negative direction (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when a limit has been reset (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether shunt values 1 and 2 are inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined (And, Or).</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether shunt value 2 is inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated. The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm. Type Alarm Categories and Advisory Categories are possible.</param>
        /// <param name="causeNoteGroup">Use this property to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this property to be able to enter information about the corrective actions associated 
        /// with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateOutOfRangeAlarm(ObjectPath path,
            double upperLimit,
            double lowerLimit,
            double deadband,
            PropertyReference? monitoredVariable = null,
            PrefixedUnit? monitoredVariableUnit = null,
            bool? disabledByConfiguration = null,
            string aboveUpperLimitMessage = null,
            string belowLowerLimitMessage = null,
            string resetMessage = null,
            int? aboveUpperLimitPriority = null,
            int? belowLowerLimitPriority = null,
            int? resetPriority = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Creates a change of state alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="triggerValue">The value which triggers the alarm.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="alarmMessage">The alarm message.</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="alarmPriority">The alarm priority (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when the alarm changes to inactive (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether the shunt point bypass syntax should be inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined (And, Or).</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether the shunt point 2 bypass syntax should be inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated.
        /// The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm.</param>
        /// <param name="causeNoteGroup">Use this parameter to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this parameter to be able to enter information about the corrective actions 
        /// associated with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateChangeOfStateAlarm(ObjectPath path,
            bool triggerValue,
            PropertyReference? monitoredVariable = null,
            bool? disabledByConfiguration = null,
            string alarmMessage = null,
            string resetMessage = null,
            int? alarmPriority = null,
            int? resetPriority = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Creates a multi state alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="alarmMessage">The alarm message.</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="alarmPriority">The alarm priority (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when the alarm changes to inactive (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="offNormalValuesSingle">The values which are considered off normal (in combination with the range values). Only used for Multi State Alarm and Matching Text String Alarm.</param>
        /// <param name="offNormalValuesRange">The value ranges which are considered off normal (in combination with the single values). Only used for Multi State Alarm.</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether the shunt value 1 is inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined.</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether the shunt value 2 is inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated.
        /// The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm.</param>
        /// <param name="causeNoteGroup">Use this parameter to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this parameter to be able to enter information about the corrective actions 
        /// associated with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>        
        [OperationContract]
        Result CreateMultistateAlarm(ObjectPath path,
            PropertyReference? monitoredVariable = null,
            bool? disabledByConfiguration = null,
            string alarmMessage = null,
            string resetMessage = null,
            int? alarmPriority = null,
            int? resetPriority = null,
            IEnumerable<long> offNormalValuesSingle = null,
            IEnumerable<Tuple<long, long>> offNormalValuesRange = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Creates an out of reference range alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="upperDeviationLimit">The upper deviation from the reference value.</param>
        /// <param name="lowerDeviationLimit">The lower deviation from the reference value.</param>
        /// <param name="deadband">The dead band of this alarm.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="monitoredVariableUnit">The unit of the monitored variable. If no unit is specified, the monitored variable's unit is used.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="setPointReference">The reference variable against which the monitored variable is compared.</param>
        /// <param name="setPointReferenceUnit">The unit of the setpoint reference. If no unit is specified, the setpoint's unit is used.</param>
        /// <param name="aboveUpperLimitMessage">The alarm message when an alarm with this object is active and the limits are exceeded in the positive direction.</param>
        /// <param name="belowLowerLimitMessage">The alarm message when an alarm with this object is active and the limits are exceeded in the negative direction.</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="aboveUpperLimitPriority">The alarm priority when an alarm with this object is active
        /// and the range limits are exceeded in the positive direction (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="belowLowerLimitPriority">The alarm priority when an alarm with this object is active
        /// and the range limits are exceeded in the negative direction (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when a limit has been reset (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether the shunt value 1 is inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined (And, Or).</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether the shunt value 2 is inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated.
        /// The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm.</param>
        /// <param name="causeNoteGroup">Use this parameter to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this parameter to be able to enter information about the corrective actions 
        /// associated with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateOutOfReferenceRangeAlarm(ObjectPath path,
            double upperDeviationLimit,
            double lowerDeviationLimit,
            double deadband,
            PropertyReference? monitoredVariable = null,
            PrefixedUnit? monitoredVariableUnit = null,
            bool? disabledByConfiguration = null,
            PropertyReference? setPointReference = null,
            PrefixedUnit? setPointReferenceUnit = null,
            string aboveUpperLimitMessage = null,
            string belowLowerLimitMessage = null,
            string resetMessage = null,
            int? aboveUpperLimitPriority = null,
            int? belowLowerLimitPriority = null,
            int? resetPriority = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Creates a matching text string alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="offNormalValues">A collection of values which are considered off normal. Only used for Matching Text String Alarm.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="alarmMessage">The alarm message .</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="alarmPriority">The alarm priority (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when the alarm changes to inactive (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether the shunt value 1 is inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined (And, Or).</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether the shunt value 2 is inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated.
        /// The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm.</param>
        /// <param name="causeNoteGroup">Use this parameter to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this parameter to be able to enter information about the corrective actions 
        /// associated with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>                
        [OperationContract]
        Result CreateMatchingTextStringAlarm(ObjectPath path,
            PropertyReference? monitoredVariable = null,
            IEnumerable<string> offNormalValues = null,
            bool? disabledByConfiguration = null,
            string alarmMessage = null,
            string resetMessage = null,
            int? alarmPriority = null,
            int? resetPriority = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Creates an enumeration alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="offNormalValues">A collection of values which are considered off normal. Only used for Multi State Alarm and Matching Text String Alarm.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="alarmMessage">The alarm message .</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="alarmPriority">The alarm priority (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when the alarm changes to inactive (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether the shunt value 1 is inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined (And, Or).</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether the shunt value 2 is inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated.
        /// The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm.</param>
        /// <param name="causeNoteGroup">Use this parameter to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this parameter to be able to enter information about the corrective actions 
        /// associated with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateEnumerationAlarm(ObjectPath path,
            PropertyReference? monitoredVariable = null,
            IEnumerable<long> offNormalValues = null,
            bool? disabledByConfiguration = null,
            string alarmMessage = null,
            string resetMessage = null,
            int? alarmPriority = null,
            int? resetPriority = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Creates a variable status alarm.
        /// </summary>
        /// <param name="path">The path specifying container and name for the object to create.</param>
        /// <param name="monitoredVariableFlags">A bit mask of flags which are considered off normal.</param>
        /// <param name="monitoredVariable">The monitored variable of this alarm.</param>
        /// <param name="disabledByConfiguration">Whether this alarm is disabled by configuration.</param>
        /// <param name="alarmMessage">The alarm message .</param>
        /// <param name="resetMessage">The message when the alarm changes to inactive.</param>
        /// <param name="alarmPriority">The alarm priority (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="resetPriority">The alarm priority when the alarm changes to inactive (valid values: Emergency = 1, High = 2, Low = 3).</param>
        /// <param name="acknowledgeRequired">The acknowledgement required description of this alarm.</param>
        /// <param name="flashingAlert">Whether the alarm should flash on a display when this object is disabled by configuration.</param>
        /// <param name="audibleAlert">Whether the alarm should produce an audible sound when this object is disabled by configuration.</param>
        /// <param name="shuntPoint">The shunt point of this alarm.</param>
        /// <param name="invertShuntValue1">Whether the shunt value 1 is inverted.</param>
        /// <param name="shuntOperator">Specifies how shunt values 1 and 2 are combined (And, Or).</param>
        /// <param name="shuntPoint2">The shunt point 2 of this alarm.</param>
        /// <param name="invertShuntValue2">Whether the shunt value 2 is inverted.</param>
        /// <param name="timeDelayToAlarm">Specifies a time delay between when the monitored variable has set a new state and when the alarm status has been updated,
        /// for example to avoid shutting down the process due to short disturbances in the alarm signal.
        /// The time delay is given in units of seconds.</param>
        /// <param name="timeDelayToReset">Specifies a time delay between when the monitored variable has reset a new state and when the alarm status has been updated.
        /// The time delay is given in units of seconds.</param>
        /// <param name="category">The category of this alarm.</param>
        /// <param name="causeNoteGroup">Use this parameter to be able to enter information about possible causes of a specific alarm 
        /// in the form of a text note.</param>
        /// <param name="actionNoteGroup">Use this parameter to be able to enter information about the corrective actions 
        /// associated with a specific alarm in the form of a text note.</param>
        /// <param name="checklist">The checklist that should be followed if an alarm occurs. 
        /// Use this property to link a checklist of alarm or capital variants to the alarm object.</param>
        /// <param name="checklistRequired">Specifies whether operators have to follow the steps documented in a checklist 
        /// when such an alarm occurs.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>                
        [OperationContract]
        Result CreateVariableStatusAlarm(ObjectPath path,
            MonitoredVariableFlags monitoredVariableFlags,
            PropertyReference? monitoredVariable = null,
            bool? disabledByConfiguration = null,
            string alarmMessage = null,
            string resetMessage = null,
            int? alarmPriority = null,
            int? resetPriority = null,
            Acknowledgement? acknowledgeRequired = null,
            bool? flashingAlert = null,
            bool? audibleAlert = null,
            PropertyReference? shuntPoint = null,
            bool? invertShuntValue1 = null,
            ShuntOperator? shuntOperator = null,
            PropertyReference? shuntPoint2 = null,
            bool? invertShuntValue2 = null,
            double? timeDelayToAlarm = null,
            double? timeDelayToReset = null,
            ObjectReference? category = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Adds an attachment to the alarm.
        /// </summary>
        /// <param name="alarmPath">The path of the alarm.</param>
        /// <param name="name">The name of the attachment.</param>
        /// <param name="displayOnAlarm">If the attachment should be displayed on alarm or on demand.</param>
        /// <param name="attachment">Reference to an object that is used as the attachment.</param>
        /// <param name="description">Additional description of this object.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result AddAttachmentToAlarm(ObjectPath alarmPath,            
            string name,
            bool displayOnAlarm,
            ObjectReference attachment,
            string description = null,
            string note1 = null,
            string note2 = null);
    }
}
