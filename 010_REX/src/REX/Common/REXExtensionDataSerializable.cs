using System;
using System.Runtime.Serialization;

namespace REX.Common
{
    /// <summary>
    /// The part of an extension's data or results that is saved with a formatter
    /// (REXExtensionData.OnSave(Stream, IFormatter)). Derived classes write their members in
    /// GetObjectData and read them in their deserialization constructor.
    /// </summary>
    [Serializable]
    public class REXExtensionDataSerializable : ISerializable
    {
        public REXExtensionDataSerializable()
        {
        }

        protected REXExtensionDataSerializable(SerializationInfo info, StreamingContext context)
        {
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }
    }
}
