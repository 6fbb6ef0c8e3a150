namespace REX.Common
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Formatters.Binary;

    /// <summary>
    /// Helper class for serialization.
    /// </summary>
    public class REXSerialization
    {
        /// <summary>
        /// String serialization limit (conversion to/from base64).
        /// </summary>
        public const int SaveToStringLimit = 2147483646;

        /// <summary>
        /// Prepare binary reader from array of strings (Deserialization).
        /// </summary>
        /// <param name="FromString">Input data</param>
        /// <returns></returns>
        public static BinaryReader CreateBinaryReader(ref string[] FromString)
        {
            int size = 0;
            int i;
            for (i = 0; i < FromString.Length; i++)
            {
                size = size + FromString[i].Length;
            }

            List<char> base64Data = new List<char>();
            int cnt;
            List<char> data;
            for (cnt = 0; cnt < FromString.Length; cnt++)
            {
                data = new List<char>(FromString[cnt]);
                base64Data.AddRange(data);
            }

            MemoryStream dataSerialization = null;
            try
            {
                dataSerialization = new MemoryStream(Convert.FromBase64CharArray(base64Data.ToArray(), 0, base64Data.Count));
            }
            catch
            {
                return null;
            }

            if (dataSerialization == null)
            {
                return null;
            }

            // Set serializer
            BinaryReader binReader = new BinaryReader(dataSerialization);
            binReader.BaseStream.Seek(0, SeekOrigin.Begin);

            // Return
            return binReader;
        }

        /// <summary>
        /// Prepare binary writer (Serialization).
        /// </summary>
        /// <returns></returns>
        public static BinaryWriter CreateBinaryWriter()
        {
            MemoryStream dataSerialization = new MemoryStream();
            BinaryWriter binWriter = new BinaryWriter(dataSerialization);
            return binWriter;
        }

        /// <summary>
        /// Serialization method for serializing ISerializable objects into BinaryWriter
        /// </summary>
        /// <param name="Data">Output data container for serialized objects</param>
        /// <param name="obj">Input object that should be serialized</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Serialization is done with BinaryFormatter.
        /// </remarks>
        public static bool Serialize(BinaryWriter Data, ISerializable obj)
        {
            try
            {
                // Serialize
                IFormatter serializer = new BinaryFormatter();

                Stream isoStore = new MemoryStream();
                serializer.Serialize(isoStore, obj);
                Data.Write(isoStore.Length);
                if (isoStore.Length > 0)
                {
                    MemoryStream st = isoStore as MemoryStream;
                    Data.Write(st.GetBuffer(), 0, (int)isoStore.Length);
                }

                // Return
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Deserialization method for deserializing ISerializable objects from BinaryReader.
        /// </summary>
        /// <param name="Data">Input data container with serialized objects</param>
        /// <returns>Deserialized object or NULL</returns>
        /// <remarks>
        /// Deserialization is done with BinaryFormatter.
        /// </remarks>
        public static object Deserialize(BinaryReader Data)
        {
            try
            {
                long size = Data.ReadInt64();
                if (size > 0)
                {
                    byte[] dataObj = Data.ReadBytes((int)size);

                    // Deserialize
                    IFormatter serializer = new BinaryFormatter();
                    serializer.Binder = new REXSerializationBinder();

                    Stream isoStore = new MemoryStream(dataObj, 0, (int)size);

                    // Return
                    return serializer.Deserialize(isoStore);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Save dictionary of int, string to array of strings.
        /// </summary>
        public static bool SaveToString(ref string[] ToString, ref Dictionary<int, string> ListData)
        {
            // Prepare binary writer
            BinaryWriter dataSerialization = CreateBinaryWriter();

            // Write dictionary
            if (ListData != null)
            {
                dataSerialization.Write(ListData.Count);
                foreach (int key in ListData.Keys)
                {
                    dataSerialization.Write(key);
                    dataSerialization.Write(ListData[key]);
                }
            }
            else
            {
                dataSerialization.Write(0);
            }

            // Serialize to string
            bool ret = SaveToString(ref ToString, dataSerialization);
            dataSerialization.Close();
            return ret;
        }

        /// <summary>
        /// Load dictionary of int, string from array of strings.
        /// </summary>
        public static bool LoadFromString(ref string[] FromString, ref Dictionary<int, string> ListData)
        {
            if (ListData == null)
            {
                ListData = new Dictionary<int, string>();
            }

            BinaryReader dataSerialization = CreateBinaryReader(ref FromString);
            if (dataSerialization == null)
            {
                return true;
            }

            int size = dataSerialization.ReadInt32();
            for (int i = 0; i < size; i++)
                ListData.Add(dataSerialization.ReadInt32(), dataSerialization.ReadString());

            dataSerialization.Close();

            return true;
        }

        /// <summary>
        /// Save list of int to array of strings.
        /// </summary>
        public static bool SaveToString(ref string[] ToString, ref List<int> ListData)
        {
            // Prepare binary writer
            BinaryWriter dataSerialization = CreateBinaryWriter();

            // Write list
            int i;
            if (ListData != null)
            {
                dataSerialization.Write(ListData.Count);

                for (i = 0; i < ListData.Count; i++)
                {
                    dataSerialization.Write(ListData[i]);
                }
            }
            else
            {
                dataSerialization.Write(0);
            }

            // Serialize to string
            bool ret = SaveToString(ref ToString, dataSerialization);
            dataSerialization.Close();
            return ret;
        }

        /// <summary>
        /// Load list of int from array of strings.
        /// </summary>
        public static bool LoadFromString(ref string[] FromString, ref List<int> ListData)
        {
            if (ListData == null)
            {
                ListData = new List<int>();
            }

            BinaryReader dataSerialization = CreateBinaryReader(ref FromString);
            if (dataSerialization == null)
            {
                return true;
            }

            int size = dataSerialization.ReadInt32();
            for (int i = 0; i < size; i++)
                ListData.Add(dataSerialization.ReadInt32());

            dataSerialization.Close();

            return true;
        }

        /// <summary>
        /// Save MemoryStream as base64.
        /// </summary>
        public static bool SaveToString(ref string[] ToString, BinaryWriter Data)
        {
            // Return OK
            bool ret = true;

            //retrieve the memory stream
            MemoryStream dataSerialization;
            dataSerialization = Data.BaseStream as MemoryStream;
            if (dataSerialization == null)
            {
                return false;
            }

            // Encode
            List<string> List = new List<string>();
            if (ret == true)
            {
                byte[] data = dataSerialization.ToArray();
                long length = (long)((4.0 / 3.0) * data.Length);
                if (length % 4 > 0)
                {
                    length += 4 - (length % 4);
                }

                char[] base64data = null;
                try
                {
                    base64data = new char[length];
                    Convert.ToBase64CharArray(data, 0, data.Length, base64data, 0);
                }
                catch
                {
                    return false;
                }

                if (base64data == null)
                {
                    return false;
                }

                // Set results

                // Size limitation for strings
                if (base64data.Length > SaveToStringLimit)
                {
                    int cnt = 0;
                    while ((cnt + SaveToStringLimit) < base64data.Length)
                    {
                        List.Add(new string(base64data, cnt, SaveToStringLimit));
                        cnt = cnt + SaveToStringLimit;
                    }
                    if (cnt < base64data.Length)
                    {
                        List.Add(new string(base64data, cnt, base64data.Length - cnt));
                    }
                }
                else
                {
                    List.Add(new string(base64data));
                }
            }

            // Convert
            ToString = List.ToArray();

            // Return result
            return ret;
        }

        /// <summary>
        /// Load MemoryStream as base64.
        /// </summary>
        public static bool LoadFromString(ref string[] FromString, ref BinaryReader Data)
        {
            // Return OK
            bool ret = true;

            // Setup
            int size = 0;
            int i;
            for (i = 0; i < FromString.Length; i++)
            {
                size = size + FromString[i].Length;
            }

            // Load data
            List<char> base64Data = new List<char>();
            int cnt;
            List<char> data;
            for (cnt = 0; cnt < FromString.Length; cnt++)
            {
                data = new List<char>(FromString[cnt]);
                base64Data.AddRange(data);
            }

            // Decode to binary DATA
            MemoryStream dataSerialization = null;
            try
            {
                dataSerialization = new MemoryStream(Convert.FromBase64CharArray(base64Data.ToArray(), 0, base64Data.Count));
            }
            catch
            {
                return false;
            }

            if (dataSerialization == null)
            {
                return false;
            }

            // Set serializer
            Data = new BinaryReader(dataSerialization);

            // Return
            return ret;
        }
    }

    /// <summary>
    /// Helper class for serialization.
    /// </summary>
    public class REXSerializationHelper
    {
        /// <summary>
        /// Method defined in derived classes returning objects that should be serialized
        /// </summary>
        /// <param name="Data">Output data container for serialized objects</param>
        /// <param name="Operation">Operation - save data (Application Save, Command Save or User Save)</param>
        /// <param name="DataModeSet">Data mode</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Serialization is done with BinaryFormatter.
        /// </remarks>
        public virtual bool OnSave(ref BinaryWriter Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            return true;
        }

        /// <summary>
        /// Method defined in derived classes returning objects that should be deserialized 
        /// </summary>
        /// <param name="Data">Input data container with serialized objects</param>
        /// <param name="Operation">Operation - load data (Application Load, Command Load or User Load)</param>
        /// <param name="DataModeSet">Data mode</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Deserialization is done with BinaryFormatter.
        /// </remarks>
        public virtual bool OnLoad(ref BinaryReader Data, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            return true;
        }
        
        /// <summary>
        /// Serialization method for binary serialization of ISerializable objects returned by OnSave() method into converted into array of strings (encoded base64)
        /// </summary>
        /// <param name="ToString">Output parameter that should consist of serialized strings</param>
        /// <param name="Operation">Operation - save</param>
        /// <returns>If everything goes OK True else False</returns>
        public bool SaveToStringEx(ref string[] ToString, REXSystem.DataOperationType Operation)
        {
            // That is equivalent to SaveToStringEx(ref ToString, REXSystem.DataOperationType.Operation, ExtensionData.DataMode.ModeObject);
            return this.SaveToStringEx(ref ToString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Serialization method for binary serialization of ISerializable objects returned by OnSave() method into converted into array of strings (encoded base64)
        /// </summary>
        /// <param name="ToString">Output parameter that should consist of serialized strings</param>
        /// <param name="Operation">Operation - save</param>
        /// <param name="DataModeSet">Data mode</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Serialization is done with BinaryFormatter.
        /// </remarks>
        public bool SaveToStringEx(ref string[] ToString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // Prepare binary writer
            BinaryWriter dataSerialization = REXSerialization.CreateBinaryWriter();

            // Serialize data
            bool ret = this.OnSave(ref dataSerialization, Operation, DataModeSet);

            // Serialize to string
            REXSerialization.SaveToString(ref ToString, dataSerialization);
            dataSerialization.Close();
            return ret;
        }

        /// <summary>
        /// Method for binary deserialization of ISerializable objects contained in array of strings (decoded base64)
        /// </summary>
        /// <param name="FromString">Input array of serialized strings</param>
        /// <param name="Operation">Operation - load</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Deserialization is done with BinaryFormatter.
        /// </remarks>
        public bool LoadFromStringEx(ref string[] FromString, REXSystem.DataOperationType Operation)
        {
            // That is equivalent to LoadFromStringEx(ref FromString, REXSystem.DataOperationType.Operation, ExtensionData.DataMode.ModeObject);
            return this.LoadFromStringEx(ref FromString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Method for binary deserialization of ISerializable objects contained in array of strings (decoded base64)
        /// </summary>
        /// <param name="FromString">Input array of serialized strings</param>
        /// <param name="Operation">Operation - load data</param>
        /// <param name="DataModeSet">Data mode</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Deserialization is done with BinaryFormatter.
        /// </remarks>
        public bool LoadFromStringEx(ref string[] FromString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // Prepare binary reader
            BinaryReader dataSerialization = REXSerialization.CreateBinaryReader(ref FromString);
            if (dataSerialization == null)
            {
                return false;
            }

            bool ret = this.OnLoad(ref dataSerialization, Operation, DataModeSet);
            dataSerialization.Close();
            return ret;
        }

        /// <summary>
        /// Serialization method for binary serialization of ISerializable objects returned by OnSave() method into converted into array of strings (encoded base64)
        /// </summary>
        /// <param name="ToString">Output parameter that should consist of serialized strings</param>
        /// <param name="Operation">Operation - save</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Serialization is done with BinaryFormatter.
        /// </remarks>
        public bool SaveToString(ref string[] ToString, REXSystem.DataOperationType Operation)
        {
            // That is equivalent to SaveToString(ref ToString, REXSystem.DataOperationType.Operation, ExtensionData.DataMode.ModeObject);
            return this.SaveToString(ref ToString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Serialization method for binary serialization of ISerializable objects returned by OnSave() method into converted into array of strings (encoded base64)
        /// </summary>
        /// <param name="ToString">Output parameter that should consist of serialized strings</param>
        /// <param name="Operation">Operation - save data</param>
        /// <param name="DataModeSet">Data mode</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Serialization is done with BinaryFormatter.
        /// </remarks>
        public bool SaveToString(ref string[] ToString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // Prepare output stream
            MemoryStream dataSerialization = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(dataSerialization);

            // Serialize data	
            bool ret = this.OnSave(ref writer, Operation, DataModeSet);

            // Encode
            List<string> List = new List<string>();
            if (ret == true)
            {
                Base64Encoder encoder = new Base64Encoder(dataSerialization.ToArray());
                char[] base64data = encoder.GetEncoded();

                // Set results

                // Size limitation for strings
                if (base64data.Length > 2147483646)
                {
                    int cnt = 0;
                    while ((cnt + 2147483646) < base64data.Length)
                    {
                        List.Add(new string(base64data, cnt, 2147483646));
                        cnt = cnt + 2147483646;
                    }
                    if (cnt < base64data.Length)
                    {
                        List.Add(new string(base64data, cnt, base64data.Length - cnt));
                    }
                }
                else
                {
                    List.Add(new string(base64data));
                }
            }

            // Convert
            ToString = List.ToArray();
            writer.Close();

            // Return result
            return ret;
        }

        /// <summary>
        /// Method for binary deserialization of ISerializable objects contained in array of strings (decoded base64)
        /// </summary>
        /// <param name="FromString">Input array of serialized strings</param>
        /// <param name="Operation">Operation - load</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Deserialization is done with BinaryFormatter.
        /// </remarks>
        public bool LoadFromString(ref string[] FromString, REXSystem.DataOperationType Operation)
        {
            // That is equivalent to LoadFromString(ref FromString, REXSystem.DataOperationType.Operation, ExtensionData.DataMode.ModeObject);
            return this.LoadFromString(ref FromString, Operation, REXExtensionData.DataMode.ModeObject);
        }

        /// <summary>
        /// Method for binary deserialization of ISerializable objects contained in array of strings (decoded base64)
        /// </summary>
        /// <param name="FromString">Input array of serialized strings</param>
        /// <param name="Operation">Operation - load data</param>
        /// <param name="DataModeSet">Data mode</param>
        /// <returns>If everything goes OK True else False</returns>
        /// <remarks>
        /// Deserialization is done with BinaryFormatter.
        /// </remarks>
        public bool LoadFromString(ref string[] FromString, REXSystem.DataOperationType Operation, REXExtensionData.DataMode DataModeSet)
        {
            // Setup Source
            int size = 0;
            int i;
            for (i = 0; i < FromString.Length; i++)
            {
                size = size + FromString[i].Length;
            }

            List<char> base64Data = new List<char>();
            int cnt;
            List<char> data;
            for (cnt = 0; cnt < FromString.Length; cnt++)
            {
                data = new List<char>(FromString[cnt]);
                base64Data.AddRange(data);
            }

            // Decode to binary DATA
            Base64Decoder decoder = new Base64Decoder(base64Data.ToArray());

            MemoryStream dataSerialization = new MemoryStream(decoder.GetDecoded());
            BinaryReader reader = new BinaryReader(dataSerialization);

            // Load data
            bool ret = this.OnLoad(ref reader, Operation, DataModeSet);
            reader.Close();
            return ret;
        }
    }
}
