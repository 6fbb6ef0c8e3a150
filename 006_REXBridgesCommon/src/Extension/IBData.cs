/*
 * Defines how road, bridge and other data are stored against host objects. Serialize and
 * Deserialize take a BDataSerializationType that picks what is written or read. The Other pair
 * handles any ISerializable object. Each operation returns a success flag.
 */
using System;
using System.Runtime.Serialization;

namespace REX.Bridges.Common.Extension
{
    public interface IBData
    {
        void DeleteRoad();
        void DeleteBridge();
        ISerializable Other { get; set; }
        bool DeserializeOther(object host, out ISerializable other);
        bool DeserializeOther(object host);
        bool SerializeOther(object host, ISerializable other);
        bool SerializeOther(object host);
        string RoadHostId { get; }
        BDataSerializationType DataSerializationType { get; }
        bool ClearSerialization(Object host);
        bool Deserialize(BDataSerializationType dataSerializationType);
        bool Serialize(BDataSerializationType dataSerializationType);
    }
}
