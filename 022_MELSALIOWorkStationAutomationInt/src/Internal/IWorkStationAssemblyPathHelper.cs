/*
 * Abstracts local-machine registry reads, assembly version lookups and file-system existence
 * checks. Registry keys travel as object, so only the implementation knows their concrete type.
 */
using System;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    internal interface IWorkStationAssemblyPathHelper
    {
        object LocalMachineOpenSubKey(string keyPath, bool wow6432Node);
        string[] GetValueNames(object registryKey);
        object GetValue(object registryKey, string name, object defaultValue = null);
        void CloseKey(object registryKey);
        Version GetCurrentAssemblyVersion();
        Version GetAssemblyVersion(string fileName);
        bool DirectoryExists(string directoryName);
        bool FileExists(string fileName);
    }
}
