/*
 * Declares a WCF service contract for script objects. Each create, read and write operation comes
 * in a file-name form and a string form that otherwise take the same parameters. The create
 * operations also have MPx variants, and all of them require isScriptProgram. IsScriptProgram
 * returns a bool for a given path.
 */
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V200
{
    using System.ServiceModel;

    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IScript
    {
        [OperationContract]
        Result LaunchScriptEditor(ObjectPath path);

        /// <summary>
        /// isScriptProgram has no default and must come before the optional description and notes.
        /// </summary>
        [OperationContract]
        Result CreateScriptFromFile(
            ObjectPath path,
            string fileName,
            bool isScriptProgram,
            string description = null,
            string note1 = null,
            string note2 = null);

        [OperationContract]
        Result CreateScriptFromString(
            ObjectPath path,
            string scriptCode,
            bool isScriptProgram,
            string description = null,
            string note1 = null,
            string note2 = null);

        [OperationContract]
        Result CreateMPxScriptFromFile(
            ObjectPath path,
            string fileName,
            bool isScriptProgram,
            string description = null,
            string note1 = null,
            string note2 = null);

        [OperationContract]
        Result CreateMPxScriptFromString(
            ObjectPath path,
            string scriptCode,
            bool isScriptProgram,
            string description = null,
            string note1 = null,
            string note2 = null);

        /// <summary>
        /// Only the file form takes overwriteExistingFile. GetScriptToString returns the code
        /// inside the Result instead.
        /// </summary>
        [OperationContract]
        Result GetScriptToFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        [OperationContract]
        Result<string> GetScriptToString(ObjectPath path);

        [OperationContract]
        Result SetScriptFromFile(ObjectPath path, string fileName);

        [OperationContract]
        Result SetScriptFromString(ObjectPath path, string scriptCode);

        [OperationContract]
        Result<bool> IsScriptProgram(ObjectPath path);
    }
}
