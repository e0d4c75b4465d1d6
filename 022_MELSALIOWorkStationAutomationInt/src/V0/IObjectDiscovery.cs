namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.Collections.Generic;
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with object discovery.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IObjectDiscovery
    {
        /// <summary>
        /// Gets the info of the properties of the specified object.
        /// </summary>
        /// <param name="objectPath">The path specifying the container and name of the object to get the property info.</param>
        /// <returns>The collection of the property infos.</returns>
        [OperationContract]
        Result<List<PropertyInfo>> GetPropertyInfo(ObjectPath objectPath);
        
        /// <summary>
        /// Returns the property info of the specified property, if it exists
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>The property info</returns>
        [OperationContract(Name = "GetPropertyInfo_")]
        Result<PropertyInfo> GetPropertyInfo(PropertyPath propertyPath);
    }
}
