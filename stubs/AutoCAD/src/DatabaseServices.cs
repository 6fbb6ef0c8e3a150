// Stand-in for the CAD host's drawing database API (Autodesk.AutoCAD.DatabaseServices), as far as
// 006_REXBridgesCommon calls it: a plain in-memory drawing database. Objects are kept by ObjectId in
// their Database; extension dictionaries hold Xrecords whose data is a ResultBuffer of TypedValues.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode
    {
        ForRead = 0,
        ForWrite = 1,
        ForNotify = 2
    }

    /// <summary>Type codes of the values kept in a ResultBuffer.</summary>
    public enum DxfCode
    {
        Text = 1,
        BinaryChunk = 2,
        ExtendedDataAsciiString = 3,
        ExtendedDataRegAppName = 4
    }

    /// <summary>Handle of an object in a Database; ObjectId.Null refers to nothing.</summary>
    public struct ObjectId : IEquatable<ObjectId>
    {
        private readonly IntPtr m_Value;

        public ObjectId(IntPtr value)
        {
            m_Value = value;
        }

        public static ObjectId Null
        {
            get { return new ObjectId(IntPtr.Zero); }
        }

        public bool IsNull
        {
            get { return m_Value == IntPtr.Zero; }
        }

        public bool Equals(ObjectId other)
        {
            return m_Value == other.m_Value;
        }

        public override bool Equals(object obj)
        {
            return obj is ObjectId && Equals((ObjectId)obj);
        }

        public override int GetHashCode()
        {
            return m_Value.GetHashCode();
        }

        public override string ToString()
        {
            return "(" + m_Value.ToInt64() + ")";
        }

        public static bool operator ==(ObjectId a, ObjectId b)
        {
            return a.m_Value == b.m_Value;
        }

        public static bool operator !=(ObjectId a, ObjectId b)
        {
            return a.m_Value != b.m_Value;
        }
    }

    /// <summary>One value of a ResultBuffer with its type code.</summary>
    public struct TypedValue
    {
        private readonly short m_TypeCode;
        private readonly object m_Value;

        public TypedValue(int typeCode, object value)
        {
            m_TypeCode = (short)typeCode;
            m_Value = value;
        }

        public short TypeCode
        {
            get { return m_TypeCode; }
        }

        public object Value
        {
            get { return m_Value; }
        }
    }

    /// <summary>An ordered list of TypedValues.</summary>
    public class ResultBuffer : IEnumerable, IDisposable
    {
        private readonly List<TypedValue> m_Values = new List<TypedValue>();

        public ResultBuffer()
        {
        }

        public ResultBuffer(params TypedValue[] values)
        {
            if (values != null)
                m_Values.AddRange(values);
        }

        public TypedValue[] AsArray()
        {
            return m_Values.ToArray();
        }

        public IEnumerator GetEnumerator()
        {
            return m_Values.GetEnumerator();
        }

        public void Dispose()
        {
        }
    }

    /// <summary>Base of every object kept in a Database.</summary>
    public class DBObject : IDisposable
    {
        private ObjectId m_ExtensionDictionary = ObjectId.Null;

        public ObjectId ObjectId { get; internal set; }

        /// <summary>The database the object was added to, or null.</summary>
        public Database Database { get; internal set; }

        public bool IsWriteEnabled { get; internal set; }

        public bool IsErased { get; internal set; }

        public ObjectId ExtensionDictionary
        {
            get { return m_ExtensionDictionary; }
        }

        /// <summary>Extended data attached to the object.</summary>
        public ResultBuffer XData { get; set; }

        /// <summary>Creates the extension dictionary once; the object must be in a Database.</summary>
        public void CreateExtensionDictionary()
        {
            if (!m_ExtensionDictionary.IsNull)
                return;
            if (Database == null)
                throw new InvalidOperationException("The object is not in a database.");
            DBDictionary dict = new DBDictionary();
            m_ExtensionDictionary = Database.AddDBObject(dict);
        }

        public void UpgradeOpen()
        {
            IsWriteEnabled = true;
        }

        public virtual void Dispose()
        {
        }
    }

    /// <summary>A dictionary of named objects of one Database.</summary>
    public class DBDictionary : DBObject, IEnumerable
    {
        private readonly Dictionary<string, ObjectId> m_Entries = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> m_Order = new List<string>();

        public bool Contains(string key)
        {
            return m_Entries.ContainsKey(key);
        }

        public ObjectId GetAt(string key)
        {
            ObjectId id;
            if (!m_Entries.TryGetValue(key, out id))
                throw new KeyNotFoundException(key);
            return id;
        }

        /// <summary>Adds the object to the dictionary's database (if it is not yet in one) and names it.</summary>
        public ObjectId SetAt(string key, DBObject value)
        {
            if (Database == null)
                throw new InvalidOperationException("The dictionary is not in a database.");
            if (value.ObjectId.IsNull)
                Database.AddDBObject(value);
            if (!m_Entries.ContainsKey(key))
                m_Order.Add(key);
            m_Entries[key] = value.ObjectId;
            return value.ObjectId;
        }

        /// <summary>Enumerates DictionaryEntry items (name, ObjectId) in the order they were set.</summary>
        public IEnumerator GetEnumerator()
        {
            List<DictionaryEntry> entries = new List<DictionaryEntry>();
            foreach (string key in m_Order)
                entries.Add(new DictionaryEntry(key, m_Entries[key]));
            return entries.GetEnumerator();
        }
    }

    /// <summary>A record of data in a dictionary.</summary>
    public class Xrecord : DBObject
    {
        public ResultBuffer Data { get; set; }
    }

    /// <summary>The table of registered application names.</summary>
    public class RegAppTable : DBObject
    {
        private readonly Dictionary<string, ObjectId> m_Records = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);

        public bool Has(string name)
        {
            return m_Records.ContainsKey(name);
        }

        public ObjectId Add(RegAppTableRecord record)
        {
            if (!IsWriteEnabled)
                throw new InvalidOperationException("The table is not open for write.");
            if (Database == null)
                throw new InvalidOperationException("The table is not in a database.");
            if (record.ObjectId.IsNull)
                Database.AddDBObject(record);
            m_Records[record.Name] = record.ObjectId;
            return record.ObjectId;
        }
    }

    public class RegAppTableRecord : DBObject
    {
        public string Name { get; set; }
    }

    /// <summary>List of integers.</summary>
    public class IntegerCollection : List<int>
    {
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>List of ObjectIds.</summary>
    public class ObjectIdCollection : System.Collections.Generic.List<ObjectId>
    {
    }
}
