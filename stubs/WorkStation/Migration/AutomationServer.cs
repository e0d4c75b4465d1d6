// Stand-in for the WorkStation's automation server (MELSALIO.WorkStation.Migration.dll), the host program that
// AutomationClient opens in process. The WorkStation itself can't be had: this server keeps what the client hands it
// and, as the licence check lives in the server, refuses every ticket. It serves no interfaces.
using System;
using System.Collections.Generic;
using MELSALIO.WorkStation.Automation.Interface.Internal;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Migration.HostedObjects
{
    public class AutomationServer : MarshalByRefObject, IAutomationServer
    {
        private readonly SerializableDictionary<string, string> info = new SerializableDictionary<string, string>();

        public void Initialize(bool executeSubProcessesHidden, bool debugMode)
        {
            info["Hidden"] = executeSubProcessesHidden.ToString();
            info["Debug"] = debugMode.ToString();
        }

        public string Open(string ticket, out string usedConfigurationFile)
        {
            usedConfigurationFile = string.Empty;
            return "The automation licence was refused: this WorkStation stand-in holds no licence.";
        }

        public object QueryInterface(string interfaceName)
        {
            return null;
        }

        public List<string> GetInterfaces()
        {
            return new List<string>();
        }

        public void RestoreFaultedInterface(string interfaceName)
        {
        }

        public string Close()
        {
            return string.Empty;
        }

        public SerializableDictionary<string, string> GetInternalInformation(int options, string message)
        {
            return info;
        }

        public string GetInfo(string key)
        {
            return info.TryGetValue(key, out var value) ? value : null;
        }

        public bool SetInfo(string key, string value)
        {
            info[key] = value;
            return true;
        }
    }
}
