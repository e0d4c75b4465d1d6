namespace MELSALIO.WorkStation.Automation.Interface.V300
{
    using Entities = V0.Entities;
    using System;
    using System.ServiceModel;

    /// <summary>
    /// Import/export services.
    /// </summary>
    [ServiceContract()]
    [Entities::Enumerations(Relaxed = true)]
    public interface IInterchange
    {
        /// <summary>
        /// Imports instances from an exported dcs-file.
        /// </summary>
        /// <param name="fileName">File name of dcs-file to import from.</param>
        /// <param name="target">Target location to import instances to.</param>
        /// <param name="resolutionMethod">Conflict resolution method to use.</param>
        /// <returns>List of object paths for imported instances.</returns>
        [OperationContract]
        Entities::Result<String> Import(String fileName, Entities::ObjectPath target, V300.Entities.ResolutionMethod resolutionMethod);

        /// <summary>
        /// Exports specified object to a dsc-file.
        /// </summary>
        /// <param name="fileName">File name to export to.</param>
        /// <param name="exportObject">Object to export.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        Entities::Result Export(String fileName, Entities::ObjectPath exportObject);

        /// <summary>
        /// Imports a Custom Symbol Library or individual custom symbols from a custom symbol exported .dsc-file or a .oux-file to be used in the WorkStation
        /// </summary>
        /// <param name="fileName">File name of .dsc-file or .oux file to import.</param>
        /// <returns>Returned parameter is the custom symbol library name</returns>
        [OperationContract]
        Entities::Result<String> ImportCustomType(String fileName);

        /// <summary>
        /// Export the specified custom symbol library to a .dsc-file
        /// </summary>
        /// <param name="fileName">File name to export to.</param>
        /// <param name="libraryHandle">Handle to the custom symbol library.</param>
        /// <returns>Returned parameters is the custom symbols file name (.dsc)</returns>
        [OperationContract]
        Entities::Result ExportCustomType(String fileName, V200.Entities.LibraryHandle libraryHandle); 
    }
}
