using System;
using System.IO;
using System.Collections.Generic;

namespace REX.Common
{
    /// <summary>
    /// Class for help serialization of host element.
    /// </summary> 
    public class REXSerializationHelper
    {
        #region Methods

        /// <summary>
        /// Save the Data to binary writer.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        /// <param name="Operation">Operation (original, merge, copy...)</param>
        /// <param name="DataModeSet">Data mode.</param>
        /// <returns>True if the save process was successful, otherwise false.</returns>
        public virtual bool OnSave(ref BinaryWriter Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            return true;
        }

        /// <summary>
        /// Load the Data from binary reader.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <param name="Operation">Operation (original, merge, copy...)</param>
        /// <param name="DataModeSet">Data mode.</param>
        /// <returns>True if the load process was successful, otherwise false.</returns>
        public virtual bool OnLoad(ref BinaryReader Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            return true;
        }

        /// <summary>
        /// Save data to string without base 64 encoding. This is faster then other saving function.
        /// </summary>
        /// <param name="ToString">Structure for save output.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <returns>True if the save process was successful, otherwise false.</returns>
        public bool SaveToStringEx(ref string[] ToString, REXSystem.DataOperationType Operation)
        {
            return SaveToStringEx(ref ToString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Save data to string without base 64 encoding. This is faster then other saving function.
        /// </summary>
        /// <param name="ToString">Structure for save output.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <param name="DataModeSet">Data mode.</param>
        /// <returns>True if the save process was successful, otherwise false.</returns>
        public bool SaveToStringEx(ref string[] ToString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // The writer comes from REXSerialization, so the text form produced here is that
            // helper's own encoding, not Base64.
            BinaryWriter Data = REXSerialization.CreateBinaryWriter();
            bool retVal = OnSave(ref Data, Operation, DataModeSet);
            REXSerialization.SaveToString(ref ToString, Data);
            Data.Close();

            return retVal;
        }

        /// <summary>
        /// Load data from string without base 64 encoding. This is faster then other loading function.
        /// </summary>
        /// <param name="FromString">String we want to compose to one string.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <returns>True if the load process was successful, otherwise false.</returns>
        public bool LoadFromStringEx(ref string[] FromString, REXSystem.DataOperationType Operation)
        {
            return LoadFromStringEx(ref FromString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Load data from string without base 64 encoding. This is faster then other loading function.
        /// </summary>
        /// <param name="FromString">String we want to compose to one string.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <param name="DataModeSet">Data mode.</param>
        /// <returns>True if the load process was successful, otherwise false.</returns>
        public bool LoadFromStringEx(ref string[] FromString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            BinaryReader Data = REXSerialization.CreateBinaryReader(ref FromString);
            // A null reader means the string array could not be turned into a stream. OnLoad is
            // never reached in that case.
            if (Data == null)
                return false;

            bool retVal = OnLoad(ref Data, Operation, DataModeSet);
            Data.Close();

            return retVal;
        }

        /// <summary>
        /// Save data to string with base 64 encoding.
        /// </summary>
        /// <param name="ToString">Structure for save output.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <returns>True if the save process was successful, otherwise false.</returns>
        public bool SaveToString(ref string[] ToString, REXSystem.DataOperationType Operation)
        {
            return SaveToString(ref ToString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Save data to string with base 64 encoding.
        /// </summary>
        /// <param name="ToString">Structure for save output.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <param name="DataModeSet">Data mode.</param>
        /// <returns>True if the save process was successful, otherwise false.</returns>
        public bool SaveToString(ref string[] ToString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // The stream must stay open until ToArray below, which is why the writer is closed
            // only at the end.
            MemoryStream memoryStream = new MemoryStream();
            BinaryWriter Data = new BinaryWriter(memoryStream);
            bool retVal = OnSave(ref Data, Operation, DataModeSet);

            List<string> StringList = new List<string>();
            // On a failed save ToString becomes an empty array, not the partial bytes.
            if (retVal)
            {
                Base64Encoder encoder = new Base64Encoder(memoryStream.ToArray());
                char[] retChar = encoder.GetEncoded();
                // One string cannot exceed int.MaxValue - 1 chars here, so longer output is split
                // into chunks of that size. Example: a length of 2 × (int.MaxValue - 1) + 5 gives
                // three strings, the last one 5 chars long.
                if (retChar.Length > (int.MaxValue - 1))
                {
                    int j = 0;
                    for (; (j + (int.MaxValue - 1)) < retChar.Length; j += (int.MaxValue - 1))
                        StringList.Add(new string(retChar, j, (int.MaxValue - 1)));

                    // The remainder chunk, shorter than the chunk size.
                    if (j < retChar.Length)
                        StringList.Add(new string(retChar, j, retChar.Length - j));
                }
                else
                    StringList.Add(new string(retChar));
            }
            // LoadFromString joins these strings again in array order, so callers must keep the
            // order.
            ToString = StringList.ToArray();
            Data.Close();
            return retVal;
        }

        /// <summary>
        /// Load data from string with base 64 encoding.
        /// </summary>
        /// <param name="FromString">String we want to compose to one string.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <returns>True if the load process was successful, otherwise false.</returns>
        public bool LoadFromString(ref string[] FromString, REXSystem.DataOperationType Operation)
        {
            return LoadFromString(ref FromString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Load data from string with base 64 encoding.
        /// </summary>
        /// <param name="FromString">String we want to compose to one string.</param>
        /// <param name="Operation">Operation of element (REXElementOperation::OriginalElement, REXElementOperation::MergeElement, REXElementOperation::CopyElement).</param>
        /// <param name="DataModeSet">Data mode.</param>
        /// <returns>True if the load process was successful, otherwise false.</returns>
        public bool LoadFromString(ref string[] FromString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // convert strings to one char array.
            int length = 0;
            for (int i = 0; i < FromString.Length; i++)
                length += FromString[i].Length;

            List<char> StringList = new List<char>();
            // Chunks are concatenated in array order, the inverse of the splitting in
            // SaveToString.
            for (int i = 0; i < FromString.Length; i++)
            {
                List<char> Temporary = new List<char>(FromString[i]);
                StringList.AddRange(Temporary);
            }

            // Load from string array
            Base64Decoder decoder = new Base64Decoder(StringList.ToArray());
            // The whole decoded payload is held in memory before OnLoad reads it.
            MemoryStream memoryStream = new MemoryStream(decoder.GetDecoded());
            BinaryReader Data = new BinaryReader(memoryStream);
            bool retVal = OnLoad(ref Data, Operation, DataModeSet);
            Data.Close();

            return retVal;
        }
        
        #endregion Methods
    }
}
