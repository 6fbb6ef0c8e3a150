/*
 * Routes the generic string save/load helpers to one reinforcement-area object. The base class
 * builds the binary stream and calls these overrides, which pass it to the interface's OnSave or
 * OnLoad and ignore the operation and data mode. A null interface makes both directions report
 * failure.
 */
using System.IO;
using REX.Common;
using REX.Common.Data;

namespace REX.Reinforcement.ReinfAreas
{
    internal class REXReinfAreaSerialization : REXSerializationHelper
    {
        #region Properties

        private IREXReinfAreaSerialization SerializationInterface;

        #endregion Properties
        
        #region Constructors
        
        public REXReinfAreaSerialization(IREXReinfAreaSerialization serializationInterface)
        {
            SerializationInterface = serializationInterface;
        }

        #endregion Constructors
        
        #region Methods

        public override bool OnLoad(ref BinaryReader Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            if (SerializationInterface == null)
                return false;
            // With a REXReinfAreas target, OnLoad reads the trailing version before the records.
            return SerializationInterface.OnLoad(ref Data);
        }

        public override bool OnSave(ref BinaryWriter Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // Returning false here makes SaveToString output an empty array, because it only
            // encodes successful saves.
            if (SerializationInterface == null)
                return false;
            return SerializationInterface.OnSave(ref Data);
        }

        #endregion Methods
    }
}
