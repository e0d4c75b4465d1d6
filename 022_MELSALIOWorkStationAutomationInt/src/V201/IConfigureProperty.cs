/*
 * Declares a WCF service contract that configures two settings of a property, its unit and its
 * retain level. Each setting has the same group of five operations: ask whether it is
 * configurable, switch configuration on or off, ask whether it is configured, then set or get the
 * value.
 */
using MELSALIO.WorkStation.Automation.Interface.V201.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V201
{
    using System.ServiceModel;
    using V0.Entities;
    using V0.Units;

    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IConfigureProperty
    {
        [OperationContract]
        Result<bool> IsUnitConfigurable(PropertyPath propertyPath);

        [OperationContract]
        Result ConfigureUnit(PropertyPath propertyPath, bool configure);

        [OperationContract]
        Result<bool> IsUnitConfigured(PropertyPath propertyPath);

        /// <summary>
        /// The unit here is a required, non-nullable PrefixedUnit, whereas the alarm contract takes
        /// units as optional arguments.
        /// </summary>
        [OperationContract]
        Result SetUnit(PropertyPath propertyPath, PrefixedUnit unit);

        [OperationContract]
        Result<PrefixedUnit> GetUnit(PropertyPath propertyPath);

        // Retain Level

        [OperationContract]
        Result<bool> IsRetainLevelConfigurable(PropertyPath propertyPath);

        [OperationContract]
        Result ConfigureRetainLevel(PropertyPath propertyPath, bool configure);

        [OperationContract]
        Result<bool> IsRetainLevelConfigured(PropertyPath propertyPath);

        [OperationContract]
        Result SetRetainLevel(PropertyPath propertyPath, RetainLevel retainLevel);

        [OperationContract]
        Result<RetainLevel> GetRetainLevel(PropertyPath propertyPath);

    }
}
