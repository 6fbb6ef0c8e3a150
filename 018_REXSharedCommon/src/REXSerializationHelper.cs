/*
 * Base class whose OnSave and OnLoad hooks are overridden by subclasses to write and read their
 * own state; the public methods wrap those hooks in Base64 string conversion. SaveToStringEx and
 * LoadFromStringEx go through REXSerialization, while SaveToString and LoadFromString go through
 * Base64Encoder and Base64Decoder. Overloads without a DataMode pass ModeObject. The base hooks
 * write and read nothing and report success, so a subclass that overrides neither saves an empty
 * payload.
 */
using System.Collections.Generic;
using REX.Shared.Common;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace REX.Shared.Common
{
    /// <summary>
    /// Helper class for save/load to strings
    /// May be inherited and implemented further
    /// </summary>
    public class REXSerializationHelper
    {
        #region L-STATIC
        static REXSerializationHelper()
        {
        }
        #endregion
        
        /// <summary>
        /// Invoked on save to provide persistence in Documents.
        /// </summary>
        public virtual bool OnSave(ref BinaryWriter Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            return true; //no op
        }

        /// <summary>
        /// Invoked on load for state restoration
        /// </summary>
        public virtual bool OnLoad(ref BinaryReader Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            return true; //no op
        }



        #region SERIALIZE
        /// <summary>
        /// Save to string syntax
        /// </summary>
        public bool SaveToStringEx(ref string[] ToString, REXSystem.DataOperationType Operation)
        {
            return SaveToStringEx(ref ToString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        public bool SaveToStringEx(ref string[] ToString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            BinaryWriter writer = REXSerialization.CreateBinaryWriter();
            // Whatever OnSave wrote is encoded into ToString even when OnSave returns false, and
            // OnSave's result is what gets returned. Because writer is passed by ref, an override
            // may swap it, and the swapped writer is the one encoded here.
            bool ret = OnSave(ref writer, Operation, DataModeSet);
            REXSerialization.SaveToString(ref ToString, writer);
            writer.Close();
            return ret;
        }

        /// <summary>
        /// Load from string syntax
        /// </summary>
        public bool LoadFromStringEx(ref string[] FromString, REXSystem.DataOperationType Operation)
        {
            return LoadFromStringEx(ref FromString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        public bool LoadFromStringEx(ref string[] FromString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            BinaryReader reader = REXSerialization.CreateBinaryReader(ref FromString);
            // Text that fails to decode returns false without calling OnLoad.
            if (reader == null)
            {
                return false;
            }

            // The reader is closed as soon as OnLoad returns, so overrides must not keep it for
            // later use.
            bool ret = OnLoad(ref reader, Operation, DataModeSet);
            reader.Close();
            return ret;
        }


        /// <summary>
        /// Save to string syntax
        /// </summary>
        public bool SaveToString(ref string[] ToString, REXSystem.DataOperationType Operation)
        {
            return SaveToString(ref ToString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        public bool SaveToString(ref string[] ToString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream);
            // If an override swaps the writer, stream still refers to the original MemoryStream,
            // so the bytes encoded below are those written before the swap.
            bool ret = OnSave(ref writer, Operation, DataModeSet);


            List<string> SaveStrings = new List<string>();
            // Unlike SaveToStringEx, a failed OnSave skips encoding, so ToString becomes an empty
            // array.
            if (ret)
            {
                Base64Encoder enc = new Base64Encoder(stream.ToArray());
                char[] encoded = enc.GetEncoded();
                // Splits the encoded text into chunks of at most SaveToStringLimit chars, the same
                // way REXSerialization.SaveToString does.
                if (encoded.Length > REXSerialization.SaveToStringLimit)
                {
                    int i = 0;
                    while (i + REXSerialization.SaveToStringLimit < encoded.Length)
                    {
                        SaveStrings.Add(new string(encoded, i, REXSerialization.SaveToStringLimit));
                        i += REXSerialization.SaveToStringLimit;
                    }
                    if (i < encoded.Length)
                    {
                        SaveStrings.Add(new string(encoded, i, encoded.Length - i));
                    }
                }
                else {
                    SaveStrings.Add(new string(encoded));
                }
            }

            ToString = SaveStrings.ToArray();
            writer.Close();
            return ret;
        }

        /// <summary>
        /// Load from string syntax
        /// </summary>
        public bool LoadFromString(ref string[] FromString, REXSystem.DataOperationType Operation)
        {
            return LoadFromString(ref FromString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        public bool LoadFromString(ref string[] FromString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            int Length = 0;
            for (int i = 0; i < FromString.Length; i++)
            {
                Length += FromString[i].Length;
            }
            List<char> Data = new List<char>();
            for (int i = 0; i < FromString.Length; i++)
            {
                List<char> PartData = new List<char>(FromString[i]);
                Data.AddRange(PartData);
            }

            // Chunks are joined in array order and decoded in one pass; OnLoad then reads from the
            // start of the decoded bytes.
            Base64Decoder dec = new Base64Decoder(Data.ToArray());
            MemoryStream stream = new MemoryStream(dec.GetDecoded());

            BinaryReader reader = new BinaryReader(stream);
            bool ret = OnLoad(ref reader, Operation, DataModeSet);
            reader.Close();
            return ret;
        }
        #endregion
    }
}
