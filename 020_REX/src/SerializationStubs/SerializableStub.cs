/*
 * A serializable type that writes no data and restores none: both its serialization constructor
 * and GetObjectData are empty, so instances carry no state.
 */
namespace SerializationStubs
{
    using System;
    using System.Runtime.Serialization;

    [Serializable]
    internal class SerializableStub : ISerializable
    {
        public SerializableStub()
        {
        }

        internal SerializableStub(SerializationInfo info, StreamingContext ctx)
        {
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }
    }
}
