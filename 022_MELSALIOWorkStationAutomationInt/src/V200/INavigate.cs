/*
 * Declares a WCF service contract for moving through the object tree. RootObjectPath gives a
 * starting path, GetChildren lists ObjectInfo entries under a path, and DoesObjectExist and
 * DoesPropertyExist test paths without reading them.
 */
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V200
{
    using System.Collections.Generic;
    using System.ServiceModel;

    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface INavigate
    {
        [OperationContract]
        Result<ServerType> GetServerType();

        [OperationContract]
        Result<ObjectPath> RootObjectPath();

        [OperationContract]
        Result<IList<ObjectInfo>> GetChildren(ObjectPath path);

        /// <summary>
        /// If createAllSubfoldersIfNecessary is omitted, it is false.
        /// </summary>
        [OperationContract]
        Result CreateFolder(ObjectPath folderPath, bool createAllSubfoldersIfNecessary = false);

        [OperationContract]
        Result<bool> DoesObjectExist(ObjectPath objectPath);

        [OperationContract]
        Result<bool> DoesPropertyExist(PropertyPath propertyPath);

        [OperationContract]
        Result<ObjectPath> GetObjectBasePath(ObjectPath path);
    }
}
