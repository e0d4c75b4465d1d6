/*
 * Defines the entity enumerations for the interface: object types, flag sets for object, property
 * and value kinds, server types and operation result codes. The kind flag sets carry masks that
 * split a combined value into its type bits and its attribute bits. It also declares two internal
 * reference interfaces.
 */
using System;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    public enum ObjectType
    {
        None = 0,
        Graphic = 1,
        GraphicMenu = 2,
        ScriptProgram = 3,
        ScriptFunction = 4,
        ScriptB3Program = 5,
        ScriptB3Function = 6,
        ScriptInfinetProgram = 7,
        ScriptInfinetFunction = 8,
        FunctionBlockProgram = 9,
        XentaMentaProgram = 10,
        IaLonApplication = 11,
        Document = 12,
        SmartDriver = 13,
        Folder = 14,
        SystemFolder = 15,
        Server = 16,
        Shortcut = 17,
        ScriptMpxProgram = 18,
        ScriptMpxFunction = 19,
        FunctionBlockMpxProgram = 20,
    }

    [Flags]
    public enum ObjectKinds
    {
        None = 0,
        Aggregated = 0x0001,
        ReadOnly = 0x0002,
        Hidden = 0x0004,
        Shared = 0x0008,
        Excluded = 0x0010,
        CheckedOut = 0x0020,
        Protected = 0x0040,
        /// <summary>
        /// AttributeMask and ConvertMask both equal 0x7F, the union of all seven flags above
        /// (1+2+4+8+16+32+64 = 127), so masking with either keeps every defined kind and drops any
        /// other bit.
        /// </summary>
        AttributeMask = 0x007F,
        ConvertMask = 0x007F,
    }

    /// <summary>
    /// Bit 0 is NotSupported and lies outside TypeofMask. Bits 1 to 11 (TypeofMask 0xFFE) hold the
    /// kind, such as Variable or Table. Bits 20 to 31 (AttributeMask) hold attributes such as
    /// Hidden (0x10000000). AttributeMask is written unchecked because 0xFFF00000 is above
    /// int.MaxValue and so becomes a negative int. CompatibilityMask 0xFFF is TypeofMask plus bit
    /// 0.
    /// </summary>
    [Flags]
    public enum PropertyKinds
    {
        None = 0,

        // flags
        NotSupported = 1,

        // type
        Property = 2,
        Variable = 4,
        List = 8,
        Table = 16,

        // attribute flags
        Hidden = 268435456,

        // type mask
        TypeofMask = 0x00000FFE,

        // attribute mask
        AttributeMask = unchecked((int)0xFFF00000),

        // obsolete compatibility mask
        CompatibilityMask = 0x00000FFF,
    }

    /// <summary>
    /// Type flags run from String (2) to ObjectReference (256), and attribute flags from Nullable
    /// (0x100000) upward, so the two masks never overlap. For example, a nullable read-only double
    /// is 8 | 1048576 | 2097152 = 3145736. ANDing that with TypeofMask gives Double (8), and ANDing
    /// it with AttributeMask gives Nullable | ReadOnly. ConvertMask adds NotSupported, covering
    /// every defined flag.
    /// </summary>
    [Flags]
    public enum ValueKinds
    {
        None = 0,

        // flags
        NotSupported = 1,

        // type
        String = 2,
        Long = 4,
        Double = 8,
        Boolean = 16,
        DateTime = 32,
        Bytes = 64,

        PropertyReference = 128,
        ObjectReference = 256,

        // attribute flags
        Nullable = 1048576,
        ReadOnly = 2097152,
        Large = 4194304,
        WarmStartRetained = 8388608,
        ColdStartRetained = 16777216,
        Forced = 33554432,
        Overridden = 67108864,

        // user preferenced variable flags
        UnitConfigurable = 134217728,
        RetainLevelConfigurable = 268435456,

        // type mask
        TypeofMask = PropertyReference | ObjectReference | Boolean | Bytes | DateTime | Double | Long | String,

        // attribute mask
        AttributeMask = UnitConfigurable | RetainLevelConfigurable | Overridden | Forced | ColdStartRetained
                      | WarmStartRetained | Large | ReadOnly | Nullable,

        // obsolete compatibility mask
        CompatibilityMask = TypeofMask | NotSupported,

        // useful composite variable masks:
        ConvertMask = AttributeMask | CompatibilityMask,
    }

    /// <summary>
    /// Null is the zero value, so a default ServerType reads as Null.
    /// </summary>
    public enum ServerType
    {
        Null = 0,
        EnterpriseServer = 1,
        AutomationServer = 2,
        ProjectConfigurationServer = 3,
        ProjectConfigurationManager = 4,
        EnterpriseCentralServer = 5,
    }

    public enum ResultStatus
    {
        Ok                          = 0,
        SaveFailed                  = 1,
        OperationFailed             = 2,
        PropertyDoesNotExist		= 3,
        ObjectDoesNotExist			= 4,
        ConversionFailed			= 5,
        CompilationFailed			= 6,
        FileNotFound				= 7,
        UnexpectedFailure			= 8,
        CertificateFailure			= 9,
        CannotDetectVersion	        = 10,
        MethodNotSupported          = 11,
        ChangePasswordFailed        = 12,
    }
}

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    /// <remarks>
    /// Used by developers via hand-written code.
    /// </remarks>
    internal interface IReference
    {
        /// <summary>
        /// Gets the underlying string value.
        /// </summary>
        string Value { get; }
        bool IsNull { get; }
        bool IsLocked { get; }
        bool IsRelative { get; }
        bool IsServerAbsolute { get; }
        bool IsSystemAbsolute { get; }
    }

    /// <remarks>
    /// Used by developers via hand-written code.
    /// </remarks>
    internal interface IVariablesPropertyReference : IReference
    {
        int TransferRateSeconds { get; }
        int RetransmitMinutes { get; }
        double DeltaFilter { get; }
    }
}
