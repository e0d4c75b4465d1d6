using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    /// <summary>
    /// Operation and parameter names form the wire contract here as well, and WCF allows no
    /// overloads, hence the separate FromFile/FromString and ToFile/ToString pairs. For the file
    /// operations only the file name travels in the message, never the file contents, so the name
    /// is resolved by the service implementation and not by the caller. isScriptProgram chooses
    /// between a program, which has no return value and can run from Workflow, and a function;
    /// IsScriptProgram reports that choice back, true for a program and false for a function. The
    /// Set operations take no such flag. GetScriptToFile with overwriteExistingFile false leaves an
    /// existing file's contents in place.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IScript
    {
        /// <summary>
        /// Open the specified script in ALEX Editor/Builder.
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        [OperationContract]
        Result LaunchScriptEditor(ObjectPath path);

        /// <summary>
        /// Create a new script using an existing file.
        /// </summary>
        /// <param name="path">The parent container.</param>
        /// <param name="fileName">The name of the file to read from.</param>
        /// <param name="isScriptProgram">
        /// Indicates whether the newly created script is to be a script <em>program</em> -
        /// having no return value and executable via Workflow.</param>
        /// <param name="description">An optional description of the script.</param>
        /// <param name="note1">An optional 'note1' assigned to the script.</param>
        /// <param name="note2">An optional 'note2' assigned to the script.</param>
        /// <returns>A result value giving the status of the attempted operation.</returns>
        [OperationContract]
        Result CreateScriptFromFile(ObjectPath path, string fileName, bool isScriptProgram,
                                    string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Create a new script from a string variable.
        /// </summary>
        /// <param name="path">The parent container.</param>
        /// <param name="scriptCode">The script code to initialize the script object with.</param>
        /// <param name="isScriptProgram">
        /// Indicates whether the newly created script is to be a script <em>program</em> -
        /// having no return value and executable via Workflow.</param>
        /// <param name="description">An optional description of the script.</param>
        /// <param name="note1">An optional 'note1' assigned to the script.</param>
        /// <param name="note2">An optional 'note2' assigned to the script.</param>
        /// <returns>A result value giving the status of the attempted operation.</returns>
        [OperationContract]
        Result CreateScriptFromString(ObjectPath path, string scriptCode, bool isScriptProgram,
                                      string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Copy the contents of the specified script to the specified file.
        /// </summary>
        /// <param name="path">The target script to copy from.</param>
        /// <param name="fileName">The destination file to copy to.</param>
        /// <param name="overwriteExistingFile">
        /// Indicates if an existing file of the same name is overwritten.
        /// Can specify <c>false</c> to preserve the previous contents.
        /// </param>
        /// <returns>A result value giving the status of the attempted operation.</returns>
        [OperationContract]
        Result GetScriptToFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        /// <summary>
        /// Copy the contents of the specified script to the returned string variable.
        /// </summary>
        /// <param name="path">The target script to copy from.</param>
        /// <returns>A result value giving the status of the attempted operation.</returns>
        [OperationContract]
        Result<string> GetScriptToString(ObjectPath path);

        /// <summary>
        /// Copy the contents of the specified file to the specified script.
        /// </summary>
        /// <param name="path">The target script to copy to.</param>
        /// <param name="fileName">The source file to copy from.</param>
        /// <returns>A result value giving the status of the attempted operation.</returns>
        [OperationContract]
        Result SetScriptFromFile(ObjectPath path, string fileName);

        /// <summary>
        /// Copy the contents of the specified string variable to the specified script.
        /// </summary>
        /// <param name="path">The target script to copy to.</param>
        /// <param name="scriptCode">The string variable to copy from.</param>
        /// <returns>A result value giving the status of the attempted operation.</returns>
        [OperationContract]
        Result SetScriptFromString(ObjectPath path, string scriptCode);

        /// <summary>
        /// Retrieves whether the specified script is a script program or function.
        /// </summary>
        /// <param name="path">The target script to interrogate.</param>
        /// <returns>
        /// <c>true</c> if the script is a script program; 
        /// <c>false</c> if the script is a function.
        /// </returns>
        [OperationContract]
        Result<bool> IsScriptProgram(ObjectPath path);
    }
}
