/*
 * Declares a WCF service contract for custom types, which it identifies by LibraryHandle values.
 * An object path can be tested with CanBeCustomType and turned into a custom type. Objects can be
 * checked out, marked excluded, checked in, created from a type, attached to a type or detached
 * from it. The list of types and their versions can be read, and each type's name, description and
 * last-modified time can be read or changed. CreateCustomType and CheckinObject return a handle
 * inside Result<LibraryHandle>, and the per-type operations take that handle.
 */
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V200
{
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;
    using Entities;

    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface ICustomType
    {
        [OperationContract]
        Result<bool> CanBeCustomType(ObjectPath objectPath);

        [OperationContract]
        Result<LibraryHandle> CreateCustomType(ObjectPath objectPath, string name = null, string description = null);

        [OperationContract]
        Result<ObjectPath> GetCheckoutObject(ObjectPath objectPath);

        [OperationContract]
        Result CheckoutObject(ObjectPath objectPath);

        [OperationContract]
        Result UndoCheckoutObject(ObjectPath objectPath);

        [OperationContract]
        Result MarkObjectExcluded(ObjectPath objectPath, bool markExcluded);

        [OperationContract]
        Result<LibraryHandle> CheckinObject(ObjectPath objectPath, string name = null, string description = null);

        /// <summary>
        /// One handle and a list of object paths, so a single call covers every object in the list.
        /// </summary>
        [OperationContract]
        Result ChangeVersionTo(LibraryHandle customType, IList<ObjectPath> objects);

        [OperationContract]
        Result<ObjectPath> CreateObject(LibraryHandle customType, ObjectPath objectPath);

        [OperationContract]
        Result AttachObject(LibraryHandle customType, ObjectPath objectPath);

        [OperationContract]
        Result DetachObject(ObjectPath objectPath);

        /// <summary>
        /// The Result wraps a nullable LibraryHandle, so a successful call can still yield null.
        /// </summary>
        [OperationContract]
        Result<LibraryHandle?> GetCustomTypeFromObject(ObjectPath objectPath);

        /// <summary>
        /// includeAllVersions has no default, so every caller must state it.
        /// </summary>
        [OperationContract]
        Result<IList<ObjectPath>> GetObjectsAttachedToCustomType(LibraryHandle customType, bool includeAllVersions);

        [OperationContract]
        Result<IList<LibraryHandle>> GetCustomTypes();
        
        [OperationContract]
        Result<IList<LibraryHandle>> GetCustomTypeVersions(LibraryHandle customType);

        [OperationContract]
        Result<String> GetCustomTypeName(LibraryHandle customType);

        [OperationContract]
        Result<String> GetCustomTypeDescription(LibraryHandle customType);

        [OperationContract]
        Result<DateTime> GetCustomTypeLastModified(LibraryHandle customType);

        [OperationContract]
        Result SetCustomTypeName(LibraryHandle customType, String name);

        [OperationContract]
        Result SetCustomTypeDescription(LibraryHandle customType, String description);

        [OperationContract]
        Result DeleteCustomType(LibraryHandle customType);
    }
}
