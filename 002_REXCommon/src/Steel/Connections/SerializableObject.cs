/*
 * Reflection-based binary serialization for connection objects. A subclass returns, for a given
 * version, the ordered names of the fields to store. Save and load walk that list in the same
 * order, so the stream layout is the list order. Each name is offered first to an override hook.
 * Otherwise the named field is written or read by its type, and only double, int32, string,
 * boolean and char are handled. Helpers write and read count-prefixed int and double lists.
 * REXSerializableContent keeps named content slots with one default key.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace REX.Common.Steel.Connections
{
    public abstract class REXSerializableObject
    {

        protected REXSerializableObject()
        {
        }

        /// <summary>
        /// Writes nothing unless GetMembersStringList is overridden. It always returns true, even
        /// when names or types are skipped.
        /// </summary>
        public virtual bool OnSave(ref BinaryWriter Data, long Version)
        {
            List<string> list = GetMembersStringList(Version);
            foreach (string s in list)
            {
                // A true result means the hook wrote the member itself, so the reflection path is
                // skipped for it.
                if (!SaveSpecialMember(s, ref Data, Version))
                {
                    // GetField(string) finds only public fields; a name with no match writes
                    // nothing.
                    FieldInfo fi = GetType().GetField(s);
                    if (fi != null)
                    {
                        object o = fi.GetValue(this);
                        // Matches on the lower-cased short type name, for example System.Int32
                        // becomes "int32". Fields of other types, such as long or float, are
                        // skipped silently, and OnLoad skips them too, which keeps the two in
                        // step.
                        switch (fi.FieldType.Name.ToLower())
                        {
                            case "double":
                                {
                                    Data.Write(Convert.ToDouble(o));
                                    break;
                                }
                            case "int32":
                                {
                                    Data.Write(Convert.ToInt32(o));
                                    break;
                                }
                            case "string":
                                {
                                    // Convert.ToString turns a null field into an empty string, so
                                    // a null string field loads back as "".
                                    Data.Write(Convert.ToString(o));
                                    break;
                                }
                            case "boolean":
                                {
                                    Data.Write(Convert.ToBoolean(o));
                                    break;
                                }
                            case "char":
                                {
                                    Data.Write(Convert.ToChar(o));
                                    break;
                                }
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Must be called with the same Version the data was saved with so that it reads the same
        /// list in the same order. Reading past the end of the stream throws EndOfStreamException.
        /// </summary>
        public virtual bool OnLoad(ref BinaryReader Data, long Version)
        {
            List<string> list = GetMembersStringList(Version);
            foreach (string s in list)
            {
                // A true result means the hook has read the member itself; it must consume exactly
                // what SaveSpecialMember wrote for that name.
                if (!LoadSpecialMember(s, ref Data, Version))
                {
                    FieldInfo fi = GetType().GetField(s);
                    if (fi != null)
                    {
                        switch (fi.FieldType.Name.ToLower())
                        {
                            case "double":
                                {
                                    fi.SetValue(this, Data.ReadDouble());
                                    break;
                                }
                            case "int32":
                                {
                                    fi.SetValue(this, Data.ReadInt32());
                                    break;
                                }
                            case "string":
                                {
                                    fi.SetValue(this, Data.ReadString());
                                    break;
                                }
                            case "boolean":
                                {
                                    fi.SetValue(this, Data.ReadBoolean());
                                    break;
                                }
                            case "char":
                                {
                                    fi.SetValue(this, Data.ReadChar());
                                    break;
                                }
                        }
                    }
                }
            }
            return true;
        }

        protected virtual bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
        {
            return false;
        }

        protected virtual bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
        {
            return false;
        }

        /// <summary>
        /// Subclasses return the field names in stream order; the version argument lets the list
        /// differ between formats.
        /// </summary>
        protected virtual List<string> GetMembersStringList(long Version)
        {
            return new List<string>();
        }

        /// <summary>
        /// Writes the count as an Int32 followed by each value. For example, [1.5, 2.0] takes 4 + 8
        /// + 8 = 20 bytes.
        /// </summary>
        public static void SaveDblList(List<double> l, ref BinaryWriter Data)
        {
            Data.Write(l.Count);
            foreach (double d in l)
            {
                double dd = d;
                Data.Write(dd);
            }
        }

        /// <summary>
        /// Reads the Int32 count and then that many doubles. A count of zero or less gives an empty
        /// list.
        /// </summary>
        public static List<double> LoadDblList(ref BinaryReader Data)
        {
            List<double> res = new List<double>();
            int size = Data.ReadInt32();
            for (int i = 0; i < size; i++)
            {
                res.Add(Data.ReadDouble());
            }
            return res;
        }

        /// <summary>
        /// Same layout as SaveDblList, with 4-byte items: [7, 9] takes 4 + 4 + 4 = 12 bytes.
        /// </summary>
        public static void SaveIntList(List<int> l, ref BinaryWriter Data)
        {
            Data.Write(l.Count);
            foreach (int d in l)
            {
                Data.Write(d);
            }
        }

        /// <summary>
        /// Reads the count and then that many Int32 values; a count of zero or less gives an empty
        /// list.
        /// </summary>
        public static List<int> LoadIntList(ref BinaryReader Data)
        {
            List<int> res = new List<int>();
            int size = Data.ReadInt32();
            for (int i = 0; i < size; i++)
            {
                res.Add(Data.ReadInt32());
            }
            return res;
        }

    }

    /// <summary>
    /// Adds named content slots to a serializable object. Content reads and writes the slot under
    /// the first key.
    /// </summary>
    public abstract class REXSerializableContent : REXSerializableObject{

        // Dictionary to save content object in a simple way
        private Dictionary<string, object> _Content;

        // Property to access "default" content from content dictionary
        public object Content
        {
            get
            {
                // Every constructor adds firstKey. ContentList hands out the dictionary itself,
                // though, so a caller that removes that key makes this getter throw
                // KeyNotFoundException.
                return _Content[firstKey];
            }
            set
            {
                _Content[firstKey] = value;
            }
        }

        // Property to access content dictionary
        public Dictionary<string, object> ContentList
        {
            get
            {
                return _Content;
            }
        }

        /// <summary>
        /// The initializer runs before each constructor body, so the key is "default" unless the
        /// list or the pattern replaces it.
        /// </summary>
        private string firstKey = "default";

        // Define default dictionary with one empty entry to start with
        public REXSerializableContent()
        {
            _Content = new Dictionary<string, object>();
            _Content.Add(firstKey, null);
        }

        // Prepare dictionary with indexes from transfer class list
        public REXSerializableContent(params string[] list)
        {
            _Content = new Dictionary<string, object>();

            // Add empty "default" index, if list has not been supplied
            if (list.Length == 0)
            {
                _Content.Add(firstKey, null);
                return;
            }
            // The first name becomes the key behind Content.
            firstKey = list[0];

            // Fill dictionary
            for (int i = 0; i < list.Length; i++)
            {
                // Duplicate names are skipped. For example, ("a", "b", "a") gives keys a and b,
                // and Content uses "a".
                if (!_Content.ContainsKey(list[i]))
                    _Content.Add(list[i], null);
            }
        }

        /// <summary>
        /// Copies the keys and the default key. The values are the same object references as in the
        /// pattern, so the contents themselves are shared rather than duplicated.
        /// </summary>
        public REXSerializableContent(REXSerializableContent pattern)
        {
            _Content = new Dictionary<string, object>();
            firstKey = pattern.firstKey;

            foreach (string key in pattern._Content.Keys)
            {
                _Content.Add(key, pattern._Content[key]);
            }
        }
    }

}
