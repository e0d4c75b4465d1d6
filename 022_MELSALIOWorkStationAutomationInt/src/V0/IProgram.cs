namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with programs.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IProgram
    {
        /// <summary>
        /// Creates a new function block program from a file.
        /// </summary>
        /// <param name="path">The path specifying the container and name for the object to create.</param>
        /// <param name="fileName">The path and file name of a file stored elsewhere.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateFunctionBlockProgram(ObjectPath path, string fileName, string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Saves function block program to the external file.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the function block program.</param>
        /// <param name="fileName">The path and file of the resulting file.</param>
        /// <param name="overwriteExistingFile">Determines if the new file is allowed to overwrite an existing file.
        /// An exception is thrown, if set to false and the file already exists.</param>
        [OperationContract]
        Result GetFunctionBlockProgramFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        /// <summary>
        /// Sets function block program from the specified file.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object to create.</param>
        /// <param name="fileName">The path and file name of a file stored elsewhere.</param>
        [OperationContract]
        Result SetFunctionBlockProgramFile(ObjectPath path, string fileName);

        /// <summary>
        /// Launches corresponding function block editor.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the function block program.</param>
        [OperationContract]
        Result LaunchFunctionBlockEditor(ObjectPath path);
    }
}
