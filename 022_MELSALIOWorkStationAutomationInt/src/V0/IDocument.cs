namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for creating and working with documents.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IDocument
    {
        /// <summary>
        /// Creates a new object and sets the path (which implies the ForeignAddress) and ContentInfo from a file
        /// </summary>
        /// <param name="path">The path specifying the container and name for the object to create.</param>
        /// <param name="fileName">Path and file name of a file stored elsewhere.</param>
        /// <param name="nameOfFile">Ignored.</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateFromFile(ObjectPath path, string fileName, string nameOfFile = null, string description = null, string note1 = null, string note2 = null);        

        /// <summary>
        /// Creates a new object and sets its ContentString.
        /// </summary>
        /// <param name="path">The path specifying the container and name for the object to create.</param>
        /// <param name="nameOfFile">Ignored when creating objects.</param>
        /// <param name="content">Content as a string</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">The additional note associated with the object that is created as attributes.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateFromString(ObjectPath path, string nameOfFile, string content, string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Creates a new object and sets its ContentBinary.
        /// </summary>
        /// <param name="path">The path specifying the container and name for the object to create.</param>
        /// <param name="nameOfFile">Ignored when creating objects.</param>
        /// <param name="content">Content as a byte array</param>
        /// <param name="description">Additional description of the object to create.</param>
        /// <param name="note1">The additional note associated with the object that is created as attributes.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateFromBytes(ObjectPath path, string nameOfFile, byte[] content, string description = null, string note1 = null, string note2 = null);

        /// <summary>
        /// Gets the information of the content stored for an object of type Document.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <returns>The object's ContentInfo.</returns>
        [OperationContract]
        Result<string> GetContentInfo(ObjectPath path);

        /// <summary>
        /// Gets the information of the content stored for an object of type Document.        
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <param name="mustUseFileApi">True means that Document is stored as file. False if it is stored as ContentString or ContentBinary.</param>
        /// <returns>The object's ContentInfo.</returns>
        [OperationContract(Name = "GetContentInfo_")]
        Result<string> GetContentInfo(ObjectPath path, out bool mustUseFileApi);

        /// <summary>
        /// Loads the content from the Document object and writes it to a file.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <param name="fileName">The path and file of the resulting file.</param>
        /// <param name="overwriteExistingFile">Determines if the new file is allowed to overwrite an existing file.
        /// An exception is thrown, if set to false and the file already exists.</param>
        [OperationContract]
        Result GetContentToFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        /// <summary>
        /// Reads the content from the Document object and returns it.
        /// If another object than a Document is specified, the call fails.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <returns>The object's content read as a string.</returns>
        [OperationContract]
        Result<string> GetContentToString(ObjectPath path);

        /// <summary>
        /// Reads the content from the Document object and returns it.
        /// If another object than a Document is specified, the call Fails.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <returns>The object's content read as a byte array.</returns>
        [OperationContract]
        Result<byte[]> GetContentToBytes(ObjectPath path);

        /// <summary>
        /// Sets the content of an existing object of type Document (stored by file into the aspect properties).        
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <param name="fileName">Path and file name of a file stored elsewhere.</param>
        /// <param name="nameOfFile">Optionally label of the file used only for the content information.</param>
        [OperationContract]
        Result SetContentFromFile(ObjectPath path, string fileName, string nameOfFile = null);        

        /// <summary>
        /// Sets the content of an already existing object to a string.        
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <param name="content">Content as a string.</param>
        /// <param name="nameOfFile">Label of the file used only for the content information (ignored when working with Documents).</param>
        [OperationContract]
        Result SetContentFromString(ObjectPath path, string content, string nameOfFile);

        /// <summary>
        /// Sets the content of an already existing object to a byte array.        
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object.</param>
        /// <param name="content">Content as a byte array.</param>
        /// <param name="nameOfFile">Label of the file used only for the content information (ignored when dealing with Documents).</param>
        [OperationContract]
        Result SetContentFromBytes(ObjectPath path, byte[] content, string nameOfFile);
    }
}
