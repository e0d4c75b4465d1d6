namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.Collections.Generic;
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with the server.
    /// </summary>                
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface INavigate
    {
        /// <summary>
        /// Gets the type of the server.
        /// </summary>
        /// <returns>The server type.</returns>
        [OperationContract]
        Result<ServerType> GetServerType();

        /// <summary>
        /// Gets the path of the root object.
        /// </summary>
        /// <returns>The path of the root object.</returns>
        [OperationContract]
        Result<ObjectPath> RootObjectPath();

        /// <summary>
        /// Gets the children of the specified object.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the object to get the children.</param>
        /// <returns>The collection of the children of the specified object.</returns>
        [OperationContract]
        Result<IList<ObjectPath>> GetChildren(ObjectPath path);

        /// <summary>
        /// Creates a certain folder on the server. By setting
        /// createAllSubfoldersIfNecessary to true all subfolders on the
        /// given folder structure are created if necessary.
        /// </summary>
        /// <param name="folderPath">The path specifying the folder to create</param>
        /// <param name="createAllSubfoldersIfNecessary">If param createAllSubfoldersIfNecessary
        /// is set to true all subfolders on the specified folder structure are created</param>
        /// <returns>True if the creation was successful</returns>
        [OperationContract]
        Result CreateFolder(ObjectPath folderPath, bool createAllSubfoldersIfNecessary = false);

        /// <summary>
        /// Checks is specified object exists
        /// </summary>
        /// <param name="objectPath">The path specifying the container and name of the object to check</param>
        /// <returns>True if the given object exists</returns>
        [OperationContract]
        Result<bool> DoesObjectExist(ObjectPath objectPath);

        /// <summary>
        /// Checks if specified property exists
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>True if the given property exists</returns>
        [OperationContract]
        Result<bool> DoesPropertyExist(PropertyPath propertyPath);
    }
}
