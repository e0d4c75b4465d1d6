/*
 * Implements the path-helper interface with the Windows registry, reflection and System.IO. Each
 * registry-key argument must be a RegistryKey from LocalMachineOpenSubKey, because the methods
 * cast it directly.
 */
using System;
using System.IO;

using Microsoft.Win32;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    internal class WorkStationAssemblyPathHelper : IWorkStationAssemblyPathHelper
    {
        private const string root6432 = @"SOFTWARE\Wow6432Node";
        private const string root6464 = @"SOFTWARE";

        public object LocalMachineOpenSubKey(string keyPath, bool wow6432Node)
        {
            // Joins keyPath under HKLM\SOFTWARE, or under HKLM\SOFTWARE\Wow6432Node when
            // wow6432Node is true. For example, 'Vendor\App' becomes
            // SOFTWARE\Wow6432Node\Vendor\App. The key opens read-only and is null if it does not
            // exist.
            return Registry.LocalMachine.OpenSubKey(Path.Combine(wow6432Node ? root6432 : root6464, keyPath));
        }

        public string[] GetValueNames(object registryKey)
        {
            return ((RegistryKey)registryKey).GetValueNames();
        }

        public object GetValue(object registryKey, string name, object defaultValue = null)
        {
            return ((RegistryKey)registryKey).GetValue(name, defaultValue);
        }

        public void CloseKey(object registryKey)
        {
            ((RegistryKey)registryKey).Close();
        }

        public Version GetCurrentAssemblyVersion()
        {
            try
            {
#pragma warning disable SCS0018
                // Takes the version of the assembly that holds this code; a FileLoadException
                // yields version 0.0.
                return new System.Reflection.AssemblyName(System.Reflection.Assembly.GetExecutingAssembly().FullName).Version;
#pragma warning restore SCS0018
            }
            catch (FileLoadException)
            {
                // Occurs for regsvcs utility
                return new Version();
            }
        }

        public Version GetAssemblyVersion(string fileName)
        {
            try
            {
#pragma warning disable SCS0018
                // Reads the version from the file's assembly metadata. A FileLoadException yields
                // 0.0, while other errors, such as a missing file, propagate.
                return System.Reflection.AssemblyName.GetAssemblyName(fileName).Version;
#pragma warning restore SCS0018
            }
            catch (FileLoadException)
            {
                // Occurs for regsvcs utility
                return new Version();
            }
        }

        public bool DirectoryExists(string directoryName)
        {
            return Directory.Exists(directoryName);
        }

        public bool FileExists(string fileName)
        {
            return File.Exists(fileName);
        }
    }
}
