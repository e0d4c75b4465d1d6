namespace MELSALIO.WorkStation.Automation.Interface.V300
{
    using Entities = V0.Entities;
    using System;
    using System.ServiceModel;

    /// <summary>
    /// Variable Configuration interface.
    /// </summary>
    [ServiceContract()]
    [Entities::Enumerations(Relaxed = true)]
    public interface IConfigurationMenu
    {
        /// <summary>
        /// Create a configuration menu by importing the definition from a file.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="fileName">Name of xml exported menu definition.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to configuration menu instance.</returns>
        [OperationContract]
        Entities::Result CreateFromFile(Entities::ObjectPath path, String fileName, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Create a configuration menu by importing the definition from a string.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="definitionString">XML string containing definition.</param>
        /// <param name="description">Create a description for this object.</param>
        /// <param name="note1">User note1 information (optional).</param>
        /// <param name="note2">User note2 information (optional).</param>
        /// <returns>Handle to configuration menu instance.</returns>
        [OperationContract]
        Entities::Result CreateFromString(Entities::ObjectPath path, String definitionString, String description = null, String note1 = null, String note2 = null);

        /// <summary>
        /// Exports the configuration menu definition to a file.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="fileName">Name of xml export.</param>
        /// <param name="overwriteExistingFile">Overwrite existing exported file if it exists any.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        Entities::Result GetDefinitionToFile(Entities::ObjectPath path, String fileName, Boolean overwriteExistingFile);

        /// <summary>
        /// Exports the configuration menu definition to a string.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <returns>Menu config string.</returns>
        [OperationContract]
        Entities::Result<String> GetDefinitionToString(Entities::ObjectPath path);

        /// <summary>
        /// Imports the configuration menu definition from a file.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="fileName">Name of xml export.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        Entities::Result SetDefinitionFromFile(Entities::ObjectPath path, String fileName);

        /// <summary>
        /// Imports the configuration menu definition from a string.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <param name="definitionString">XML string representing menu config.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        Entities::Result SetDefinitionFromString(Entities::ObjectPath path, String definitionString);

        /// <summary>
        /// Launch the SpecBuilder and opens the configuration menu definition in the editor window for viewing.
        /// </summary>
        /// <param name="path">Path to device.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        Entities::Result LaunchEditor(Entities::ObjectPath path);
    }
}
