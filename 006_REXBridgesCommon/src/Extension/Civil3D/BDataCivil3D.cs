/*
 * Handles data persistence for a Civil 3D bridge extension by saving and loading through the
 * extension's System file routines. It only does so when the requested serialization type contains
 * the File flag. Serialize and Deserialize both record the requested type first, so
 * DataSerializationType reports the last type asked for, whether or not any file work ran.
 * ClearSerialization reports that nothing was cleared.
 */
using System;
using System.Linq;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Extension.Civil3D;


namespace REX.Bridges.Common.Extension.Civil3D
{
    public class BDataCivil3D : BExtensionObject, IBData
    {
        /// <summary>
        /// Stays Other until the first Serialize or Deserialize call.
        /// </summary>
        private BDataSerializationType m_DataSerializationType = BDataSerializationType.Other;

        public BDataCivil3D(BExtension extension)
            : base(extension)
        { }

        /// <summary>
        /// Returns true when the File flag is absent, since there is nothing to write. Otherwise it
        /// returns the save result: the SaveToFile(true) overload when Data.FilePath is null or
        /// empty, or SaveToFile with the stored path when it is not.
        /// </summary>
        public virtual bool Serialize(BDataSerializationType dataSerializationType)
        {
            bool resultSerialization = true;
            BDataSerializationType currentDataSerializationType = this.DataSerializationType;
            // Stored before any file work, so the reported type changes even when the save then
            // fails.
            this.DataSerializationTypeCore = dataSerializationType;

            if (dataSerializationType.Contains(BDataSerializationTypes.File))
            {
                if (String.IsNullOrEmpty(this.Extension.Data.FilePath))
                {
                    // The flag starts true, so the && always evaluates the save call and the
                    // result equals its return value.
                    resultSerialization = resultSerialization && this.Extension.System.SaveToFile(true);
                }
                else
                {
                    resultSerialization = resultSerialization && this.Extension.System.SaveToFile(this.Extension.Data.FilePath);
                }

            }

            return resultSerialization;

        }

        /// <summary>
        /// Unlike Serialize, this returns false when the File flag is absent, so callers see that
        /// nothing was loaded. With the flag set, it returns the LoadFromFile result, using the
        /// same path choice as Serialize.
        /// </summary>
        public virtual bool Deserialize(BDataSerializationType dataSerializationType)
        {
            bool resultDeserialization = false;
            BDataSerializationType currentDataSerializationType = this.DataSerializationType;
            this.DataSerializationTypeCore = dataSerializationType;

            if (dataSerializationType.Contains(BDataSerializationTypes.File))
            {
                if (String.IsNullOrEmpty(this.Extension.Data.FilePath))
                {
                    // The flag starts false, so the || still evaluates the load call and the
                    // result equals its return value.
                    resultDeserialization = resultDeserialization || this.Extension.System.LoadFromFile(true);
                }
                else
                {
                    resultDeserialization = resultDeserialization || this.Extension.System.LoadFromFile(this.Extension.Data.FilePath);
                }

            }

            return resultDeserialization;
        }

        public bool DeserializeOther(object host, out System.Runtime.Serialization.ISerializable other)
        {
            throw new NotImplementedException();
        }

        public bool DeserializeOther(object host)
        {
            throw new NotImplementedException();
        }

        public bool SerializeOther(object host, System.Runtime.Serialization.ISerializable other)
        {
            throw new NotImplementedException();
        }

        public bool SerializeOther(object host)
        {
            throw new NotImplementedException();
        }

        public virtual void DeleteBridge()
        {
            throw new NotImplementedException();
        }

        public virtual void DeleteRoad()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Returns false for any host, signalling that no stored data was cleared.
        /// </summary>
        public virtual bool ClearSerialization(object host)
        {
            return false;
        }

        #region PROPERTIES
        public System.Runtime.Serialization.ISerializable Other
        {
            get { throw new NotImplementedException(); }
            set { throw new NotImplementedException(); }
        }
        public virtual string RoadHostId
        {
            get { throw new NotImplementedException(); }
        }

        #region DataSerializationType
        /// <summary>
        /// Serialize and Deserialize write through this protected setter; outside code can only
        /// read, via DataSerializationType.
        /// </summary>
        protected virtual BDataSerializationType DataSerializationTypeCore
        {
            get { return this.m_DataSerializationType; }
            set
            {
                this.m_DataSerializationType = value;
            }
        }
        public virtual BDataSerializationType DataSerializationType
        { get { return this.DataSerializationTypeCore; } }
        #endregion
        #endregion
    }
}
