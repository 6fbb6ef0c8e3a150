/*
 * Converts binary data to and from arrays of Base64 strings, and writes length-prefixed
 * BinaryFormatter payloads into a BinaryWriter. Save paths build content into a BinaryWriter over
 * a MemoryStream from CreateBinaryWriter. SaveToString(ref string[], BinaryWriter) then
 * Base64-encodes the stream and splits the text into chunks no longer than SaveToStringLimit. Load
 * paths join the chunks back, decode them and wrap the bytes in a BinaryReader. The list and
 * dictionary overloads use a fixed layout: an Int32 count followed by the entries.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace REX.Shared.Common
{
    /// <summary>
    /// Low-level helper class for Helper utilities to perform serialization and deserialization
    /// </summary>
    public class REXSerialization
    {
        #region CONSTANTS
        
        /// <summary>
        /// Max length of string in C# = 2G-1
        /// 2147483647
        /// </summary>
        public const int SaveToStringLimit = 2147483646;
        #endregion
        
        #region CTORS
        
        /// <summary>
        /// STATIC CTOR
        /// </summary>
        static REXSerialization()
        {
        }

        #endregion
        
        static public BinaryReader CreateBinaryReader(ref string[] FromString)
        {
            int Length = 0;
            // Chunks are concatenated in array order, so they must arrive in the order
            // SaveToString produced them.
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
            MemoryStream stream = null;
            try
            {
                // Text that is not valid Base64 makes this method return null instead of throwing.
                stream = new MemoryStream(Convert.FromBase64CharArray(Data.ToArray(), 0, Data.Count));
            }
            catch
            {
                return null;
            }

            if (stream == null)
            {
                return null;
            }

            BinaryReader reader = new BinaryReader(stream);
            reader.BaseStream.Seek(0, SeekOrigin.Begin);
            return reader;
        }

        static public BinaryWriter CreateBinaryWriter()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream);
            return writer;
        }

        static public bool Serialize(BinaryWriter Data, ISerializable obj)
        {
            try
            {
                IFormatter f = new BinaryFormatter();
                Stream s = new MemoryStream();
                f.Serialize(s, obj);
                // Writes the payload length as an Int64 before the bytes, which Deserialize reads
                // back with ReadInt64. GetBuffer can be longer than the data, so only Length bytes
                // are copied.
                Data.Write(s.Length);
                if (s.Length > 0)
                {
                    Data.Write(((MemoryStream)s).GetBuffer(), 0, (int)s.Length);
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        static public object Deserialize(BinaryReader Data)
        {
            try
            {
                long count = Data.ReadInt64();
                // A zero length returns null, as for an empty payload; any read or deserialization
                // error also returns null.
                if (count > 0)
                {
                    byte[] ss = Data.ReadBytes((int)count);

                    IFormatter f = new BinaryFormatter();
                    // Type resolution during deserialization goes through REXSerializationBinder.
                    f.Binder = new REX.Common.REXSerializationBinder();
                    Stream s = new MemoryStream(ss, 0, (int)count);
                    return f.Deserialize(s);
                }
                return null;
            }
            catch
            {
                return null;
            }
        }

        static public bool SaveToString(ref string[] ToString, ref Dictionary<int, string> ListData)
        {
            BinaryWriter writer = CreateBinaryWriter();

            if (ListData != null)
            {
                // Layout: an Int32 count, then for each entry an Int32 key and a length-prefixed
                // string. A null dictionary writes only a count of 0.
                writer.Write(ListData.Count);
                foreach (int Key in ListData.Keys)
                {
                    writer.Write(Key);
                    writer.Write(ListData[Key]);
                }
            }
            else {
                writer.Write(0);
            }

            // Returns the encoding result; the writer is closed afterwards in every case.
            bool ret = SaveToString(ref ToString, writer);
            writer.Close();

            return ret;
        }

        static public bool LoadFromString(ref string[] FromString, ref Dictionary<int, string> ListData)
        {
            if (ListData == null)
            {
                ListData = new Dictionary<int, string>();
            }

            BinaryReader reader = CreateBinaryReader(ref FromString);
            if (reader == null)
            {
                // Undecodable input still returns true, leaving ListData as it was (new and empty
                // if it was null).
                return true;
            }

            int count = reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                // Entries are added to any existing contents. A key already present makes Add
                // throw, and that exception is not caught here.
                ListData.Add(reader.ReadInt32(), reader.ReadString());
            }
            reader.Close();

            return true;
        }


        static public bool SaveToString(ref string[] ToString, ref List<int> ListData)
        {
            BinaryWriter writer = CreateBinaryWriter();
            if (ListData != null)
            {
                writer.Write(ListData.Count);
                for (int i = 0; i < ListData.Count; i++)
                {
                    writer.Write(ListData[i]);
                }
            }
            else {
                writer.Write(0);
            }

            bool ret = SaveToString(ref ToString, writer);
            writer.Close();

            return ret;
        }

        static public bool LoadFromString(ref string[] FromString, ref List<int> ListData)
        {
            if (ListData == null)
            {
                ListData = new List<int>();
            }

            BinaryReader reader = CreateBinaryReader(ref FromString);
            if (reader == null)
            {
                return true;
            }

            // Reads the same count-then-values layout that SaveToString wrote for a List<int>.
            int count = reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                ListData.Add(reader.ReadInt32());
            }
            reader.Close();

            return true;
        }


        static public bool SaveToString(ref string[] ToString, BinaryWriter Data)
        {
            bool ret = true;
            // Only a writer over a MemoryStream can be encoded; any other stream returns false and
            // leaves ToString unchanged.
            MemoryStream stream = Data.BaseStream as MemoryStream;
            if (stream == null)
            {
                return false;
            }
            List<string> SaveStrings = new List<string>();
            if (ret)
            {
                byte[] binary = stream.ToArray();
                // Estimates the Base64 length as 4/3 of the byte count, rounded up to a multiple
                // of 4. For 10 bytes, 13.33 truncates to 13 and is padded to 16, the exact Base64
                // length.
                long encodedsize = (long)(1.3333333333333333 * binary.Length);
                if (encodedsize % 4 != 0)
                {
                    encodedsize += (4 - (encodedsize % 4));
                }
                char[] encoded = null;
                try
                {
                    encoded = new char[encodedsize];
                    Convert.ToBase64CharArray(binary, 0, binary.Length, encoded, 0);
                }
                catch
                {
                    return false;
                }
                if (encoded == null)
                {
                    return false;
                }
                // Each chunk holds at most SaveToStringLimit chars. For a text of limit + 10
                // chars, the loop adds one full chunk and the tail adds a 10-char second chunk. An
                // empty stream yields one empty string.
                if (encoded.Length > SaveToStringLimit)
                {
                    int i = 0;
                    while (i + SaveToStringLimit < encoded.Length)
                    {
                        SaveStrings.Add(new string(encoded, i, SaveToStringLimit));
                        i += SaveToStringLimit;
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
            return ret;
        }

        static public bool LoadFromString(ref string[] FromString, ref BinaryReader Data)
        {
            bool ret = true;
            int Length = 0;
            for (int i = 0; i < FromString.Length; i++)
            {
                Length += FromString[i].Length;
            }
            List<char> Data_l = new List<char>();
            for (int i = 0; i < FromString.Length; i++)
            {
                List<char> PartData = new List<char>(FromString[i]);
                Data_l.AddRange(PartData);
            }
            MemoryStream stream = null;
            try
            {
                stream = new MemoryStream(Convert.FromBase64CharArray(Data_l.ToArray(), 0, Data_l.Count));
            }
            catch
            {
                return false;
            }

            if (stream == null)
            {
                return false;
            }

            // Unlike CreateBinaryReader, failure is reported as false and Data is left unchanged;
            // the new stream starts at position 0.
            Data = new BinaryReader(stream);
            return ret;
        }
    }
}
