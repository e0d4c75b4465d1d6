/*
 * Declares six WCF service contracts through which a client works on a workstation's object tree:
 * navigating and checking existence, inspecting objects and properties, creating, renaming,
 * copying, deleting and sharing objects, reading and writing typed property values and units,
 * handling document content, and working with function block programs. Each operation returns a
 * Result or Result<T> from the shared entities namespace. Objects and properties are addressed by
 * ObjectPath and PropertyPath values. The contracts share no state here. What ties them together
 * is that paths produced by one, such as RootObjectPath, ResolveObjectReference or CopyObject, are
 * the input to the others.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
using MELSALIO.WorkStation.Automation.Interface.V0.Units;

namespace MELSALIO.WorkStation.Automation.Interface.V180
{
    /// <summary>
    /// Combines object creation with typed property access. Writes go through a single object-typed
    /// setter, while reads use one getter per value type, so each reply has a concrete result type.
    /// </summary>
    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IAdvanced
    {
        /// <summary>
        /// Optional argument defaults are C# values filled in at the caller's compile time. A
        /// client built against this interface therefore sends false for isAggregated and isHidden,
        /// and null for the text fields, unless it passes them.
        /// </summary>
        [OperationContract]
        Result CreateObject(ObjectPath path, string typeName, string foreignAddress = null, string description = null,
            string note1 = null, string note2 = null, bool isAggregated = false, bool isHidden = false);

        /// <summary>
        /// Because value is declared as object, the serializer only recognizes these listed
        /// reference types, and lists of them, when they arrive in that parameter.
        /// </summary>
        [OperationContract]
        [ServiceKnownType(typeof(PropertyReference))]
        [ServiceKnownType(typeof(ObjectReference))]
        [ServiceKnownType(typeof(VariablesPropertyReference))]
        [ServiceKnownType(typeof(List<PropertyReference>))]
        [ServiceKnownType(typeof(List<ObjectReference>))]
        Result SetPropertyValue(PropertyPath propertyPath, object value);

        /// <summary>
        /// The nullable long lets the reply carry no value. The Double, Boolean and DateTime
        /// getters below follow the same pattern, while the string and reference getters can use
        /// null directly.
        /// </summary>
        [OperationContract]
        Result<long?> GetPropertyValueLong(PropertyPath propertyPath);

        [OperationContract]
        Result<string> GetPropertyValueString(PropertyPath propertyPath);

        [OperationContract]
        Result<double?> GetPropertyValueDouble(PropertyPath propertyPath);

        [OperationContract]
        Result<bool?>GetPropertyValueBoolean(PropertyPath propertyPath);

        [OperationContract]
        Result<DateTime?> GetPropertyValueDateTime(PropertyPath propertyPath);

        [OperationContract]
        Result<VariablesPropertyReference> GetPropertyValueVariableReference(PropertyPath propertyPath);

        [OperationContract]
        Result<PropertyReference> GetPropertyValuePropertyReference(PropertyPath propertyPath);

        [OperationContract]
        Result<ObjectReference> GetPropertyValueObjectReference(PropertyPath propertyPath);

        [OperationContract]
        Result<List<PropertyReference>> GetPropertyValuePropertyReferenceList(PropertyPath propertyPath);

        [OperationContract]
        Result<List<ObjectReference>> GetPropertyValueObjectReferenceList(PropertyPath propertyPath);

        /// <summary>
        /// IsUnitConfigurable, ConfigureUnit and GetUnit work as a set on one property's unit, with
        /// PrefixedUnit as the value exchanged.
        /// </summary>
        [OperationContract]
        Result<bool> IsUnitConfigurable(PropertyPath propertyPath);

        [OperationContract]
        Result ConfigureUnit(PropertyPath propertyPath, PrefixedUnit unit);

        [OperationContract]
        Result<PrefixedUnit> GetUnit(PropertyPath propertyPath);

        /// <summary>
        /// ResolveObjectReference and ResolvePropertyReference take a reference string together
        /// with an object path. They return an ObjectPath or PropertyPath that the other operations
        /// accept.
        /// </summary>
        [OperationContract]
        Result<ObjectPath> ResolveObjectReference(ObjectPath objectPath, string objectReference);

        [OperationContract]
        Result<PropertyPath> ResolvePropertyReference(ObjectPath objectPath, string propertyReference);

        /// <summary>
        /// Returns only a Result. IObjectManagement.RenameObject is a separate operation that also
        /// returns an ObjectPath; because the two sit in different contracts, both can keep the
        /// same name.
        /// </summary>
        [OperationContract]
        Result RenameObject(ObjectPath objectPath, string newName);

        [OperationContract]
        Result<bool> IsObjectOfType(ObjectPath path, string typeName);

        /// <summary>
        /// SetPropertyValueLarge and GetPropertyValueLarge move a property value through a file
        /// named by fileName, not through a value parameter. overwriteExistingFile applies only on
        /// the read side.
        /// </summary>
        [OperationContract]
        Result SetPropertyValueLarge(PropertyPath propertyPath, string fileName);

        [OperationContract]
        Result GetPropertyValueLarge(PropertyPath propertyPath, string fileName, bool overwriteExistingFile);
    }

    /// <summary>
    /// Offers the same document operations over three carriers: a file path, a string and a byte
    /// array, for creating, reading and replacing content.
    /// </summary>
    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IDocument
    {
        /// <summary>
        /// nameOfFile is optional only in the file-based create and set operations; the string and
        /// byte variants require it.
        /// </summary>
        [OperationContract]
        Result CreateFromFile(ObjectPath path, string fileName, string nameOfFile = null, string description = null,
            string note1 = null, string note2 = null);

        [OperationContract]
        Result CreateFromString(ObjectPath path, string nameOfFile, string content, string description = null,
            string note1 = null, string note2 = null);

        [OperationContract]
        Result CreateFromBytes(ObjectPath path, string nameOfFile, byte[] content, string description = null,
            string note1 = null, string note2 = null);

        [OperationContract]
        Result<string> GetContentInfo(ObjectPath path);

        /// <summary>
        /// WCF operation names must be unique within a contract, so this overload is exposed as
        /// GetContentInfo_. Its out flag travels back in the reply next to the Result.
        /// </summary>
        [OperationContract(Name = "GetContentInfo_")]
        Result<string> GetContentInfo(ObjectPath path, out bool mustUseFileApi);

        [OperationContract]
        Result GetContentToFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        [OperationContract]
        Result<string> GetContentToString(ObjectPath path);

        [OperationContract]
        Result<byte[]> GetContentToBytes(ObjectPath path);

        [OperationContract]
        Result SetContentFromFile(ObjectPath path, string fileName, string nameOfFile = null);

        [OperationContract]
        Result SetContentFromString(ObjectPath path, string content, string nameOfFile);

        [OperationContract]
        Result SetContentFromBytes(ObjectPath path, byte[] content, string nameOfFile);

        [OperationContract]
        Result<string> GetFileExtensionWhitelist();
    }

    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface INavigate
    {
        [OperationContract]
        Result<ServerType> GetServerType();

        [OperationContract]
        Result<ObjectPath> RootObjectPath();

        [OperationContract]
        Result<IList<ObjectInfo>> GetChildren(ObjectPath path);

        [OperationContract]
        Result CreateFolder(ObjectPath folderPath, bool createAllSubfoldersIfNecessary = false);

        [OperationContract]
        Result<bool> DoesObjectExist(ObjectPath objectPath);

        [OperationContract]
        Result<bool> DoesPropertyExist(PropertyPath propertyPath);
    }

    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IObjectDiscovery
    {
        [OperationContract]
        Result<List<PropertyInfo>> GetPropertyInfo(ObjectPath objectPath);

        /// <summary>
        /// Renamed to GetPropertyInfo_ under the same unique-name rule. One overload returns a list
        /// for an object, while this one returns info for a single property path.
        /// </summary>
        [OperationContract(Name = "GetPropertyInfo_")]
        Result<PropertyInfo> GetPropertyInfo(PropertyPath propertyPath);

        [OperationContract]
        Result<ObjectInfo> GetObjectInfo(ObjectPath objectPath);
    }

    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IObjectManagement
    {
        /// <summary>
        /// RenameObject and CopyObject return an ObjectPath in their Result, giving the caller a
        /// path to use for later calls on the renamed or copied object.
        /// </summary>
        [OperationContract]
        Result<ObjectPath> RenameObject(ObjectPath objectPath, string newName);

        [OperationContract]
        Result<ObjectPath> CopyObject(ObjectPath objectPath, ObjectPath targetPath);

        [OperationContract]
        Result DeleteObject(ObjectPath objectPath);

        /// <summary>
        /// CanObjectBeShared, IsObjectShared and ModifyObjectShareStatus form a query-then-change
        /// set for an object's shared state.
        /// </summary>
        [OperationContract]
        Result<bool> CanObjectBeShared(ObjectPath objectPath);

        [OperationContract]
        Result<bool> IsObjectShared(ObjectPath objectPath);

        [OperationContract]
        Result ModifyObjectShareStatus(ObjectPath objectPath, bool isShared);
    }

    /// <summary>
    /// Program content moves through files named by fileName. The create operations take the same
    /// description and note fields as object creation elsewhere.
    /// </summary>
    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IProgram
    {
        [OperationContract]
        Result CreateFunctionBlockProgram(ObjectPath path, string fileName, string description = null,
            string note1 = null, string note2 = null);

        [OperationContract]
        Result GetFunctionBlockProgramFile(ObjectPath path, string fileName, bool overwriteExistingFile);

        [OperationContract]
        Result SetFunctionBlockProgramFile(ObjectPath path, string fileName);

        [OperationContract]
        Result LaunchFunctionBlockEditor(ObjectPath path);

        [OperationContract]
        Result CreateProgrammableXenta(ObjectPath path, string fileName, string description = null,
            string note1 = null, string note2 = null);
    }
}
