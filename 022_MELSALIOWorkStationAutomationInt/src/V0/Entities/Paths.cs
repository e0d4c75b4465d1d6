using System;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    /// <summary>
    /// The path of an object in the WorkStation's object tree.
    /// </summary>
    [Serializable]
    public struct ObjectPath
    {
        public ObjectPath(string path)
        {
            Path = path;
        }

        public string Path { get; }

        public override string ToString()
        {
            return Path;
        }
    }

    /// <summary>
    /// A property of an object: the object's path and the property's name.
    /// </summary>
    [Serializable]
    public struct PropertyPath
    {
        public PropertyPath(ObjectPath objectPath, string propertyName)
        {
            ObjectPath = objectPath;
            PropertyName = propertyName;
        }

        public ObjectPath ObjectPath { get; }

        public string PropertyName { get; }

        public override string ToString()
        {
            return ObjectPath + "/" + PropertyName;
        }
    }

    /// <summary>
    /// A reference to a property, as a property's value holds it.
    /// </summary>
    [Serializable]
    public struct PropertyReference
    {
        public PropertyReference(string value)
        {
            Value = value;
        }

        public string Value { get; }
    }

    /// <summary>
    /// A reference to an object, as a property's value holds it.
    /// </summary>
    [Serializable]
    public struct ObjectReference
    {
        public ObjectReference(string value)
        {
            Value = value;
        }

        public string Value { get; }
    }

    /// <summary>
    /// A property reference of a variable with its transfer settings.
    /// </summary>
    [Serializable]
    public struct VariablesPropertyReference
    {
        public VariablesPropertyReference(string value, int transferRateSeconds, int retransmitMinutes, double deltaFilter)
        {
            Value = value;
            TransferRateSeconds = transferRateSeconds;
            RetransmitMinutes = retransmitMinutes;
            DeltaFilter = deltaFilter;
        }

        public string Value { get; }

        public int TransferRateSeconds { get; }

        public int RetransmitMinutes { get; }

        public double DeltaFilter { get; }
    }

    /// <summary>
    /// What object discovery tells of an object.
    /// </summary>
    [Serializable]
    public struct ObjectInfo
    {
        public ObjectInfo(ObjectPath path, string typeName, ObjectType objectType, ObjectKinds kinds)
        {
            Path = path;
            TypeName = typeName;
            ObjectType = objectType;
            Kinds = kinds;
        }

        public ObjectPath Path { get; }

        public string TypeName { get; }

        public ObjectType ObjectType { get; }

        public ObjectKinds Kinds { get; }
    }

    /// <summary>
    /// What object discovery tells of a property.
    /// </summary>
    [Serializable]
    public struct PropertyInfo
    {
        public PropertyInfo(PropertyPath path, PropertyKinds propertyKinds, ValueKinds valueKinds)
        {
            Path = path;
            PropertyKinds = propertyKinds;
            ValueKinds = valueKinds;
        }

        public PropertyPath Path { get; }

        public PropertyKinds PropertyKinds { get; }

        public ValueKinds ValueKinds { get; }
    }
}
