using System;
using System.Runtime.Serialization;

namespace REX.Bridges.Common.Utilities
{    
    /// <summary>
    /// A serializable struct that holds the given instance of the generic parameter.
    /// </summary>
    /// <typeparam name="T">The type of the instance parameter.</typeparam>
    [SerializableAttribute]
    public struct BSerializable<T> : ISerializable
    {
        /// <summary>
        /// Instance of T type.
        /// </summary>
        public readonly T Data;
        /// <summary>
        /// Initializes a new instance of the BSerializable class.
        /// </summary>
        /// <param name="instance">An instance of T type.</param>
        public BSerializable(T instance)
        {
            Data = instance;
        }
        /// <summary>
        /// Initializes the instance from serialization's info.
        /// </summary>
        /// <param name="info">Serialized info.</param>
        /// <param name="context">Serialized context.</param>
        private BSerializable(SerializationInfo info, StreamingContext context)
        {
            // The key "Data" must match the one written in GetObjectData, or deserialization
            // fails.
            Data = (T)info.GetValue("Data", typeof(T));
        }
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("Data", Data);
        }
        public override string ToString()
        {
            // Data is concatenated as text, so a null Data prints just the type name and colon.
            return this.GetType().Name + ": " + Data;
        }
    }
}
