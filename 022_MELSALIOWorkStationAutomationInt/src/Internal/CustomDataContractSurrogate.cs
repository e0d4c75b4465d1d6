using System;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Reflection;
using System.Runtime.Serialization;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    /// <summary>
    /// We had problems with the standard serialization of enums. The serialized servers updated from version 1.6 actually accepts 
    /// version 1.5 clients but the other way around throw errors on deserialization across network due to a change in the serialization 
    /// of enums to text instead of int.Therefore we need to implement a custom serialization of enums.
    /// </summary>
    public class CustomDataContractSurrogate : IDataContractSurrogate
    {
        protected readonly bool RunningClientSide;

        public bool MakeEnumerationsRelaxed { get; set; }

        public CustomDataContractSurrogate(bool clientSide)
        {
            RunningClientSide = clientSide;
        }

        /// <summary>
        /// Modifies the type to what it is transformed (on the wire) to.
        /// </summary>
        public Type GetDataContractType(Type type)
        {
            if (type != null && MakeEnumerationsRelaxed)
            {
                if (type.IsEnum)
                    return typeof(REE);
                var nullableType = Nullable.GetUnderlyingType(type);
                if (nullableType != null && nullableType.IsEnum)
                    return typeof(REE);
            }
            return type;
        }

        /// <summary>
        /// The enum object should be serialized as its given serialization type
        /// </summary>
        public object GetObjectToSerialize(object obj, Type targetType)
        {
            if (targetType == typeof(REE))
            {
                return obj != null ? new REE { Value = Convert.ToInt64(obj) } : new REE { Value = null };
            }
            return obj;
        }

        /// <summary>
        /// The enum should be restored from the desired serialization type to its original type
        /// </summary>
        public object GetDeserializedObject(object obj, Type targetType)
        {
            if (obj is REE relaxedEnum)
            {
                var nullableUnderlyingType = Nullable.GetUnderlyingType(targetType);
                if (nullableUnderlyingType != null && nullableUnderlyingType.IsEnum)
                {
                    return relaxedEnum.Value == null ? null : Enum.ToObject(Nullable.GetUnderlyingType(targetType), relaxedEnum.Value);
                }
                return relaxedEnum.Value != null ? Enum.ToObject(targetType, relaxedEnum.Value) : null;
            }
            return obj;
        }

        public void GetKnownCustomDataTypes(Collection<Type> customDataTypes)
        {
            // noop
        }

        public object GetCustomDataToExport(Type clrType, Type dataContractType)
        {
            return null;
        }

        public object GetCustomDataToExport(MemberInfo memberInfo, Type dataContractType)
        {
            return null;
        }

        public Type GetReferencedTypeOnImport(string typeName, string typeNamespace, object customData)
        {
            return null;
        }

        public System.CodeDom.CodeTypeDeclaration ProcessImportedType(System.CodeDom.CodeTypeDeclaration typeDeclaration, System.CodeDom.CodeCompileUnit compileUnit)
        {
            return null;
        }
    }
}
