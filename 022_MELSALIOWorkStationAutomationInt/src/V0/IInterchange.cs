namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for interchange with Microsoft Excel
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IInterchange
    {
        /// <summary>
        /// Creates one or more objects based on the contents of the specified
        /// file (Microsoft Excel).
        /// This call blocks until the import is done.
        /// </summary>
        /// <param name="fileName">Path and file name of a file stored elsewhere.</param>
        /// <param name="target">The path specifying container and name for the location to import.</param>
        [OperationContract]
        Result<string> Import(string fileName, ObjectPath target);
    }
}
