/*
 * Declares the WCF service contract of the automation server: opening and closing a session,
 * listing and restoring interfaces, and reading or setting info values. Initialize and
 * QueryInterface carry no OperationContract, so WCF does not expose them to remote clients, and
 * they can only be called on a direct instance.
 */
using System.Collections.Generic;
using System.ServiceModel;

using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    [ServiceContract]
    public interface IAutomationServer
    {
        void Initialize(bool executeSubProcessesHidden, bool debugMode);

        [OperationContract]
        string Open(string ticket, out string usedConfigurationFile);

        object QueryInterface(string interfaceName);

        [OperationContract]
        List<string> GetInterfaces();

        [OperationContract]
        void RestoreFaultedInterface(string interfaceName);

        [OperationContract]
        string Close();

        [OperationContract]
        SerializableDictionary<string, string> GetInternalInformation(int options, string message);

        [OperationContract]
        string GetInfo(string key);

        [OperationContract]
        bool SetInfo(string key, string value);
    }
}
