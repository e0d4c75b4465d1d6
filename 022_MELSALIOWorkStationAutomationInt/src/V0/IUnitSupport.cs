using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
using MELSALIO.WorkStation.Automation.Interface.V0.Units;

namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    /// <summary>
    /// Within one quantity the Unit values share their upper 16 bits, e.g. Temperature_C 0x280001,
    /// Temperature_K 0x280002 and Temperature_F 0x280003 all start 0x28.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IUnitSupport
    {
        /// <summary>
        /// Converts a value from one engineering unit to another.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="fromUnit">Must specify unit <see cref="Unit"/> and optional <see cref="UnitPrefix"/>.</param>
        /// <param name="toUnit">Must specify unit <see cref="Unit"/> and optional <see cref="UnitPrefix"/>.</param>
        /// <returns></returns>
        [OperationContract]
        Result<double> ConvertValue(double value, PrefixedUnit fromUnit, PrefixedUnit toUnit);
    }
}
