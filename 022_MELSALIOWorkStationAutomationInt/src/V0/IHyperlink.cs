namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System;
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with the hyperlink object.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IHyperlink
    {
        /// <summary>
        /// Creates a hyperlink object.
        /// </summary>
        /// <param name="path">The path specifying the container and name of the Hyperlink object to create.</param>
        /// <param name="link">The URI of the hyperlink</param>
        /// <param name="description">Additional description of the hyperlink.</param>
        /// <param name="note1">An additional note associated with this object.</param>
        /// <param name="note2">An additional note associated with this object.</param>
        [OperationContract]
        Result CreateHyperlink(ObjectPath path, Uri link, string description = null, string note1 = null, string note2 = null);            
    }
}
