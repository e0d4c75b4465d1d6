using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    /// <summary>
    /// A dictionary that crosses application domains and the wire.
    /// </summary>
    [Serializable]
    public class SerializableDictionary<TKey, TValue> : Dictionary<TKey, TValue>
    {
        public SerializableDictionary()
        {
        }

        protected SerializableDictionary(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
