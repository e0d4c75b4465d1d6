/*
 * Declares one WCF contract for network-variable work: binding a source object to target objects
 * under a profile, creating a network variable with a chosen direction, and looking up type names
 * by index within a server path.
 */
using System.Collections.Generic;
using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V192
{
    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface ILonWork
    {
        [OperationContract]
        Result CreateBindings(ObjectPath source, IList<ObjectPath> targets, ObjectPath profile,
            bool initialRead = true);

        [OperationContract]
        Result CreateNetworkVariable(ObjectPath nvtPath, string nvtType, bool directionOutput,
            string programId = "standard");

        /// <summary>
        /// GetNvtTypeName, GetCptTypeName and GetFptTypeName share one signature. Callers that omit
        /// programId and scope send "standard" and 0, the defaults compiled into their call.
        /// </summary>
        [OperationContract]
        Result<string> GetNvtTypeName(ObjectPath serverPath, int index,
            string programId = "standard", int scope = 0);

        [OperationContract]
        Result<string> GetCptTypeName(ObjectPath serverPath, int index,
            string programId = "standard", int scope = 0);

        [OperationContract]
        Result<string> GetFptTypeName(ObjectPath serverPath, int index,
            string programId = "standard", int scope = 0);
    }
}
