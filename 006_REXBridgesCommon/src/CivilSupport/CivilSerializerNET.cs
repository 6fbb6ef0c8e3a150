/*
 * Stores a serialized bridge file on an AutoCAD object and reads it back, along with a short XData
 * description. SaveBridge reads the file, splits it with CivilSerializerHelper.ChunkStream and
 * writes the chunks into an Xrecord under BridgeKey in the object's extension dictionary.
 * GetBridgeData joins those chunks into a new temporary file and returns its path.
 * SaveBridgeDescription registers BridgeKey as an application name, then attaches name, GUID and
 * source tag as XData for GetBridgeDescription to read. All database work runs in the caller's
 * transaction, so nothing is committed here.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.IO;
using Autodesk.AutoCAD.Runtime;
using System.Runtime.Serialization;

namespace REX.Bridges.Common.CivilSupport
{
    /// <summary>
    /// Helper class used to save/read a serialized blob of data onto the AutoCAD DBObject
    /// </summary>
    public class CivilSerializerNET
    {
        public CivilSerializerNET()
        {
        }

        /// <summary>
        /// Returns true only after the Xrecord is written. An empty file produces no chunks and
        /// returns false, and any exception is caught and turned into false.
        /// </summary>
        public bool SaveBridge(string serializedDataPath, DBObject hostObject, Transaction trans)
        {
            bool bSuccess = false;            
            ObjectId objID = ObjectId.Null;

            try
            {
                using (FileStream fs = File.OpenRead(serializedDataPath))
                {
                    byte[][] bytes = CivilSerializerHelper.ChunkStream(fs);

                    if (bytes.Length > 0)
                    {
                        List<TypedValue> tvs = new List<TypedValue>();
                        // The leading Text entry marks the record, and the chunks follow in the
                        // file's byte order. GetBridgeData copies only BinaryChunk entries, so the
                        // marker never reaches the rebuilt file.
                        tvs.Add(new TypedValue((int)DxfCode.Text, CivilSerializerHelper.BridgeKey));
                        for (int index = 0; index < bytes.Length; index++)
                        {
                            tvs.Add(new TypedValue((int)DxfCode.BinaryChunk, bytes[index]));
                        }

                        ResultBuffer buf = new ResultBuffer(tvs.ToArray());
                        SetBridgeAtEX(hostObject, buf, CivilSerializerHelper.BridgeKey, trans);
                        bSuccess = true;
                    }
                }
            }
            catch (System.Exception)
            {
                bSuccess = false;
            }

            return bSuccess;
        }

        /// <summary>
        /// Extension Dictionaries are the preferred way to store any objects needed for persistance.
        /// </summary>
        ObjectId SetBridgeAtEX(DBObject hostObject, ResultBuffer buf, string key, Transaction trans)
        {
            // The extension dictionary is created on the first save.
            if (hostObject.ExtensionDictionary == ObjectId.Null)
                hostObject.CreateExtensionDictionary();

            using (DBDictionary dict = trans.GetObject(hostObject.ExtensionDictionary, OpenMode.ForWrite) as DBDictionary)
            {
                // A record already under the key is overwritten in place, so saving twice replaces
                // the data rather than adding a second record.
                if (dict.Contains(key))
                {
                    Xrecord xrec = (Xrecord)trans.GetObject(dict.GetAt(key), OpenMode.ForWrite);
                    xrec.Data = buf;
                    return xrec.ObjectId;
                }

                Xrecord newXRec = new Xrecord();
                newXRec.Data = buf;
                dict.SetAt(key, newXRec);

                // The new Xrecord must be registered with the transaction to be committed with it.
                trans.AddNewlyCreatedDBObject(newXRec, true);

                return newXRec.ObjectId;
            }
        }

        /// <summary>
        /// Returns an empty string when the record has no data or its first entry is neither
        /// BinaryChunk nor Text. Otherwise returns the path of a temp file holding all binary
        /// chunks joined in order.
        /// </summary>
        public string GetBridgeData(DBObject hostObject, Transaction trans)
        {
            string fileName = String.Empty;

            using (DBDictionary dict = trans.GetObject(hostObject.ExtensionDictionary, OpenMode.ForRead) as DBDictionary)
            {
                Xrecord rec = (Xrecord)trans.GetObject(dict.GetAt(CivilSerializerHelper.BridgeKey), OpenMode.ForWrite);

                if (rec != null)
                {
                    int index = 0;
                    using (ResultBuffer buff = rec.Data)
                    {
                        if (buff != null)
                        {
                            using (MemoryStream ms = new MemoryStream())
                            {
                                var data = buff.AsArray();
                                if (data != null)
                                {
                                    var val = data[0];
                                    // Accepts a record that starts with the Text marker written by
                                    // SaveBridge as well as one that starts directly with a chunk.
                                    if ((int)val.TypeCode == (int)DxfCode.BinaryChunk || (int)val.TypeCode == (int)DxfCode.Text)
                                    {
                                        for (int i = 0; i < data.Length; i++)
                                        {
                                            if ((int)data[i].TypeCode == (int)DxfCode.BinaryChunk)
                                            {
                                                byte[] chunk = (byte[])data[i].Value;
                                                index = chunk.Length;
                                                ms.Write(chunk, 0, index);
                                            }
                                        }

                                        // SaveStreamToFile rewinds the memory stream to its start
                                        // before copying and closes it afterwards.
                                        fileName = CivilSerializerHelper.SaveStreamToFile(ms);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return fileName;
        }

        public bool SaveBridgeDescription(DBObject hostObject, string bridgeName, string bridgeGuid, Transaction trans)
        {    
            bool bSuccess = false;
            try
            {                
                //This has to be done before assigning the XData
                AddApplicationName(hostObject.Database, CivilSerializerHelper.BridgeKey, trans);

                // Holds four values in a fixed order: application name, bridge name, GUID and
                // source tag. GetBridgeDescription relies on this order and on DescriptionLength
                // being 4.
                ResultBuffer buf = new ResultBuffer(
                        new TypedValue((int)DxfCode.ExtendedDataRegAppName, CivilSerializerHelper.BridgeKey),
                        new TypedValue((int)DxfCode.ExtendedDataAsciiString, bridgeName),
                        new TypedValue((int)DxfCode.ExtendedDataAsciiString, bridgeGuid),
                        new TypedValue((int)DxfCode.ExtendedDataAsciiString, CivilSerializerHelper.BridgeSourceCivil)
                        );

                hostObject.XData = buf;
                buf.Dispose();
                bSuccess = true;
            }
            catch (System.Exception)
            {
                bSuccess = false;
            }
            return bSuccess;
        }   
        
        /// <summary>
        /// Succeeds only when the XData holds exactly DescriptionLength values and the first is
        /// BridgeKey. The source tag in the fourth slot is read but not returned, and every value
        /// is taken through ToString.
        /// </summary>
        bool GetBridgeDescription(DBObject hostObject, Transaction trans, out string bridgeName, out string bridgeGuid)
        {
            bool bSuccess = false;
            bridgeName = string.Empty;
            bridgeGuid = string.Empty;

            try
            {
                ResultBuffer buffer = hostObject.XData;
                if (buffer != null)
                {
                    List<string> lstBridgeInfo = new List<string>();
                    foreach (TypedValue typedValue in buffer)
                    {
                        lstBridgeInfo.Add(typedValue.Value.ToString());
                    }
                    
                    if (lstBridgeInfo.Count == CivilSerializerHelper.DescriptionLength)
                    {
                        if (lstBridgeInfo[0] == CivilSerializerHelper.BridgeKey)
                        {
                            bridgeName = lstBridgeInfo[1];
                            bridgeGuid = lstBridgeInfo[2];
                            bSuccess = true;
                        }
                    }
                }
            }
            catch (System.Exception)
            {
                bSuccess = false;
            }
            return bSuccess;
        }

        #region Helpers

        /// <summary>
        /// The table is opened for read and upgraded to write only when the name is missing, so
        /// repeated calls add nothing.
        /// </summary>
        void AddApplicationName(Database db, string regAppName, Transaction trans)
        {
            RegAppTable appNamesTable = (RegAppTable)trans.GetObject(db.RegAppTableId, OpenMode.ForRead);
            if (!appNamesTable.Has(regAppName))
            {
                appNamesTable.UpgradeOpen();
                RegAppTableRecord appNames = new RegAppTableRecord();
                appNames.Name = regAppName;
                appNamesTable.Add(appNames);
                trans.AddNewlyCreatedDBObject(appNames, true);                
            }
        }

        /// <summary>
        /// Resolves a serialized type through the simple name of its assembly, the part before the
        /// first comma. Version, culture and key are ignored, and only assemblies already loaded in
        /// the current AppDomain are searched.
        /// </summary>
        internal class ModifiedSerializationBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                string thisAssemblyName = assemblyName.Split(',')[0];
                var loadedAssemblies = AppDomain.CurrentDomain.GetAssemblies();
                for (int i = 0; i < loadedAssemblies.Length; i++)
                {
                    if (thisAssemblyName == loadedAssemblies[i].FullName.Split(',')[0])
                    {
                        // The first assembly whose simple name matches is used, and GetType yields
                        // null if that assembly lacks the type. Null is also returned when no
                        // loaded assembly matches.
                        return loadedAssemblies[i].GetType(typeName);
                    }
                }
                return null;
            } 
        }
        #endregion
    }
}
