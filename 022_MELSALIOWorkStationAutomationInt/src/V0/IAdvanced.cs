namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;

    using V0.Alarms;
    using V0.Entities;
    using V0.Units;

    /// <summary>
    /// Operations provided by an IAutomationServer2 for working with objects, properties, and configurated unit
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IAdvanced
    {
        /// <summary>
        /// Creates a new object of the specified type in the specified container
        /// </summary>
        [OperationContract]
        Result CreateObject(ObjectPath path, string typeName, string foreignAddress = null, string description = null, string note1 = null, string note2 = null, bool isAggregated = false, bool isHidden = false);

        /// <summary>
        /// Sets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <param name="value">Value</param>
        /// <returns>Success of this operation</returns>
        [OperationContract]
        [ServiceKnownType(typeof(PropertyReference))]
        [ServiceKnownType(typeof(ObjectReference))]
        [ServiceKnownType(typeof(VariablesPropertyReference))]
        [ServiceKnownType(typeof(List<PropertyReference>))]
        [ServiceKnownType(typeof(List<ObjectReference>))]
        Result SetPropertyValue(PropertyPath propertyPath, object value);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<long?> GetPropertyValueLong(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<string> GetPropertyValueString(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<double?> GetPropertyValueDouble(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<bool?> GetPropertyValueBoolean(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<DateTime?> GetPropertyValueDateTime(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<VariablesPropertyReference> GetPropertyValueVariableReference(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<PropertyReference> GetPropertyValuePropertyReference(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<ObjectReference> GetPropertyValueObjectReference(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<List<PropertyReference>> GetPropertyValuePropertyReferenceList(PropertyPath propertyPath);

        /// <summary>
        /// Gets value of a property
        /// </summary>
        /// <param name="propertyPath">Property path</param>
        /// <returns>Value</returns>
        [OperationContract]
        Result<List<ObjectReference>> GetPropertyValueObjectReferenceList(PropertyPath propertyPath);

        /// <summary>
        /// Checks if a unit configuration should be available for this property
        /// </summary>
        [OperationContract]
        Result<bool> IsUnitConfigurable(PropertyPath propertyPath);

        /// <summary>
        /// Sets configured unit for a property
        /// </summary>
        [OperationContract]
        Result ConfigureUnit(PropertyPath propertyPath, PrefixedUnit unit);

        /// <summary>
        /// Gets configured unit for a property
        /// </summary>
        [OperationContract]
        Result<PrefixedUnit> GetUnit(PropertyPath propertyPath);

        /// <summary>
        /// Resolves an object reference
        /// </summary>
        /// <param name="objectPath">Path to the object</param>
        /// <param name="objectReference">Either a relative reference (e.g. "SomeObject") or an absolute reference (e.g. "AS1.MYLIB.SomeObject")</param>
        /// <returns>Path of the referenced object</returns>
        [OperationContract]
        Result<ObjectPath> ResolveObjectReference(ObjectPath objectPath, string objectReference);

        /// <summary>
        /// Resolves a property reference
        /// </summary>
        /// <param name="objectPath">Path to the object</param>
        /// <param name="propertyReference">Reference to the property, consisting of an object reference and a property name (e.g. "SomeObject.Property")</param>
        /// <returns>Path of the referenced property</returns>
        [OperationContract]
        Result<PropertyPath> ResolvePropertyReference(ObjectPath objectPath, string propertyReference);

        /// <summary>
        /// Renames the specified object
        /// </summary>
        [OperationContract]
        Result RenameObject(ObjectPath objectPath, string newName);
    }
}
