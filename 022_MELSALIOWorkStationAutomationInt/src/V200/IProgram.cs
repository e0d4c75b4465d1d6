/*
 * Declares a WCF service contract for function block programs. It creates them at an object path
 * from a file, with MPx and Xenta variants, copies the program file out or back in, and opens the
 * editor.
 */
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V200
{
    using System.ServiceModel;

    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IProgram
    {
        [OperationContract]
        Result CreateFunctionBlockProgram(ObjectPath path, string fileName, string description = null, string note1 = null, string note2 = null);

        [OperationContract]
        Result CreateMPxFunctionBlockProgram(ObjectPath path, string fileName, string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// overwriteExistingFile is required, so each call states whether an existing file at
        /// fileName may be replaced.
        /// </summary>
        [OperationContract]
        Result GetFunctionBlockProgramFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        [OperationContract]
        Result SetFunctionBlockProgramFile(ObjectPath path, string fileName);

        [OperationContract]
        Result LaunchFunctionBlockEditor(ObjectPath path);

        [OperationContract]
        Result CreateProgrammableXenta(ObjectPath path, string fileName, string description = null, string note1 = null, string note2 = null);
    }
}
