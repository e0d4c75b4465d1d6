/*
 * Declares alarm enumerations: MonitoredVariableFlags is a flag set whose bits 1, 2 and 4 may be
 * combined, ShuntOperator is a long-backed enum with two values, and Acknowledgement has three
 * levels.
 */
using System;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Alarms
{
    [Flags]
    public enum MonitoredVariableFlags
    {
        None        = 0,
        Forced      = 0x1,
        Overridden  = 0x2,
        Offline     = 0x4,
    }

    public enum ShuntOperator : long
    {
        And = 0,
        Or = 1,
    }

    public enum Acknowledgement
    {
        No = 0,
        Single = 1,
        Extended = 2,
    }
}
