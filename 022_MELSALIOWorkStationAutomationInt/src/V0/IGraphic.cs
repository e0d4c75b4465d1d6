namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with graphic objects.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IGraphic
    {
        /// <summary>
        /// Creates a new graphic object and sets the path (which implies the ForeignAddress) 
        /// from a TgML file.
        /// </summary>
        /// <param name="path">The path specifying the container and name for the object to create.</param>
        /// <param name="fileName">Path and file name of a file stored elsewhere.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateFromFile(ObjectPath path, string fileName, string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Creates a new graphic object and sets its graphic content.
        /// </summary>
        /// <param name="path">The path specifying the container and name for the object to create.</param>
        /// <param name="tgmlString">TgML string to save in the graphic object.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateFromString(ObjectPath path, string tgmlString, string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Saves graphic object's content to a TgML file.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the graphic object.</param>
        /// <param name="fileName">The path and file of the resulting file.</param>
        /// <param name="overwriteExistingFile">Determines if the new file is allowed to overwrite an existing file.
        /// An exception is thrown, if set to false and the file already exists.</param>
        [OperationContract]
        Result GetTgmlToFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        /// <summary>
        /// Gets graphic object's content as a TgML formatted string
        /// of another object than the specified (without changing it).
        /// An exception is thrown, if this is not a graphic object.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the graphic object.</param>
        /// <returns>The TgML formatted string.</returns>
        [OperationContract]
        Result<string> GetTgmlToString(ObjectPath path);

        /// <summary>
        /// Sets the content of an existing graphic object of type graphic to specified TgML file.
        /// The file is copied to and stored within the graphic file property.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the graphic object.</param>
        /// <param name="fileName">Path and file name of a file stored elsewhere.</param>
        [OperationContract]
        Result SetTgmlFromFile(ObjectPath path, string fileName);

        /// <summary>
        /// Sets the content of an existing graphic object to a specified TgML string.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the graphic object.</param>
        /// <param name="content">TgML formatted string.</param>
        [OperationContract]
        Result SetTgmlFromString(ObjectPath path, string content);

        /// <summary>
        /// Launches corresponding graphic editor.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the graphic object.</param>
        [OperationContract]
        Result LaunchEditor(ObjectPath path);
    }
}
