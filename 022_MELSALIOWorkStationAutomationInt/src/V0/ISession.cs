using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    /// <summary>
    /// Save and Clear take no arguments and act on whatever changes earlier calls have accumulated;
    /// after Clear the automation assumes a cold start.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface ISession
    {
        /// <summary>
        /// Save any accumulated datapoint changes the specified building.
        /// </summary>
        /// <returns></returns>
        [OperationContract]
        Result Save();

        /// <summary>
        /// Clear any accumulated datapoint changes the specified building.
        /// </summary>
        /// <remarks>
        /// <para>The automation assumes a 'cold start' condition exists.</para>
        /// </remarks>
        /// <returns></returns>
        [OperationContract]
        Result Clear();
    }
}
