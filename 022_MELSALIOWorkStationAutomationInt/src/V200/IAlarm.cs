/*
 * Declares a WCF service contract with one create operation per alarm kind and one operation that
 * adds an attachment to an alarm. Each operation takes an ObjectPath and returns a Result. The
 * create operations share a long common tail of optional, nullable parameters: messages,
 * priorities, acknowledgement, flashing and audible alerts, two shunt points with their invert
 * flags and an operator, alarm and reset delays, two categories, cause and action note groups, a
 * checklist, a description and two notes. They differ only in the leading parameters that define
 * the trigger. Apart from the path and those leading parameters, every argument defaults to null,
 * so a caller names only the settings it passes.
 */
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V200
{
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;
    using V0.Alarms;
    using V0.Units;

    /// <summary>
    /// Every method carries OperationContract, so every one is exposed to clients, and each has its
    /// own name rather than an overload.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IAlarm
    {
        /// <summary>
        /// upperLimit, lowerLimit and deadband are required plain doubles. The signature puts no
        /// order or range on them, so a call with lowerLimit 50 and upperLimit 10 is not rejected
        /// here. Messages and priorities each come in three forms: above the upper limit, below the
        /// lower limit, and reset.
        /// </summary>
        [OperationContract]
        Result CreateOutOfRangeAlarm(
            ObjectPath path,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// triggerValue is the one required trigger parameter and is a bool. Unlike the limit-based
        /// operations, this one takes a single alarm message and priority plus a reset pair, and it
        /// has no unit parameter.
        /// </summary>
        [OperationContract]
        Result CreateChangeOfStateAlarm(
            ObjectPath path,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// No trigger parameter is required here. Off-normal values can be passed as single longs,
        /// as Tuple&lt;long, long&gt; pairs, or both, and each list defaults to null. For example,
        /// offNormalValuesSingle {1, 4} with offNormalValuesRange {Tuple(10, 20)} passes two single
        /// values and one pair. The monitored variable's unit is optional.
        /// </summary>
        [OperationContract]
        Result CreateMultistateAlarm(
            ObjectPath path,
            PropertyReference? monitoredVariable = null,
            PrefixedUnit? monitoredVariableUnit = null,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Has the same shape as CreateOutOfRangeAlarm, but the required limits are deviation
        /// limits. It also adds an optional setPointReference with its own setPointReferenceUnit,
        /// which is separate from monitoredVariableUnit, so each reference carries its own unit.
        /// </summary>
        [OperationContract]
        Result CreateOutOfReferenceRangeAlarm(
            ObjectPath path,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Off-normal values are strings, and there is no unit parameter. Everything except path is
        /// optional, including the monitored variable and the value list.
        /// </summary>
        [OperationContract]
        Result CreateMatchingTextStringAlarm(
            ObjectPath path,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Has the same shape as CreateMatchingTextStringAlarm, except that the off-normal values
        /// are longs. Unlike CreateMultistateAlarm, it takes no range tuples and no unit.
        /// </summary>
        [OperationContract]
        Result CreateEnumerationAlarm(
            ObjectPath path,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// The required monitoredVariableFlags value stands in place of limits or value lists. It
        /// is not nullable, so a caller must always pass one, and it comes before the optional
        /// monitoredVariable.
        /// </summary>
        [OperationContract]
        Result CreateVariableStatusAlarm(
            ObjectPath path,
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
            ObjectReference? category2 = null,
            ObjectReference? causeNoteGroup = null,
            ObjectReference? actionNoteGroup = null,
            ObjectReference? checklist = null,
            bool? checklistRequired = null,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Unlike the create operations, name, displayOnAlarm and attachment are all required, and
        /// attachment is a non-nullable ObjectReference. Only description and the two notes may be
        /// left out.
        /// </summary>
        [OperationContract]
        Result AddAttachmentToAlarm(
            ObjectPath alarmPath,
            string name,
            bool displayOnAlarm,
            ObjectReference attachment,
            string description = null,
            string note1 = null,
            string note2 = null);
    }
}
