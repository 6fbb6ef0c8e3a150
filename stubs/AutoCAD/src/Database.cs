// Stand-in for the CAD host's drawing database API (Autodesk.AutoCAD.DatabaseServices): the Database that
// keeps every object by ObjectId, its transactions, entities and groups. Plain in-memory work.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Colors;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>
    /// An in-memory drawing. A model reader creates one, adds its objects with AddDBObject (which gives
    /// each its ObjectId) and hands it to a Document.
    /// </summary>
    public class Database : IDisposable
    {
        private static readonly object s_Lock = new object();
        private static long s_NextId = 1;
        private static readonly Dictionary<ObjectId, Database> s_Owners = new Dictionary<ObjectId, Database>();

        private readonly Dictionary<ObjectId, DBObject> m_Objects = new Dictionary<ObjectId, DBObject>();
        private readonly TransactionManager m_TransactionManager;

        public Database()
        {
            m_TransactionManager = new TransactionManager(this);
            RegAppTableId = AddDBObject(new RegAppTable());
            GroupDictionaryId = AddDBObject(new DBDictionary());
        }

        public TransactionManager TransactionManager
        {
            get { return m_TransactionManager; }
        }

        public ObjectId RegAppTableId { get; private set; }

        /// <summary>Dictionary of the drawing's groups (name to Group id).</summary>
        public ObjectId GroupDictionaryId { get; private set; }

        /// <summary>Adds the object, gives it a new ObjectId and returns it; an object already here keeps its id.</summary>
        public ObjectId AddDBObject(DBObject obj)
        {
            if (obj == null)
                throw new ArgumentNullException("obj");
            if (!obj.ObjectId.IsNull)
            {
                if (obj.Database != this)
                    throw new InvalidOperationException("The object belongs to another database.");
                return obj.ObjectId;
            }
            ObjectId id;
            lock (s_Lock)
            {
                id = new ObjectId(new IntPtr(s_NextId++));
                s_Owners[id] = this;
            }
            obj.ObjectId = id;
            obj.Database = this;
            m_Objects[id] = obj;
            return id;
        }

        /// <summary>Names the object in the group dictionary; a Group is added to the database first.</summary>
        public ObjectId AddGroup(string name, Group group)
        {
            DBDictionary groups = (DBDictionary)m_Objects[GroupDictionaryId];
            return groups.SetAt(name, group);
        }

        /// <summary>Removes the object; its id no longer opens.</summary>
        public void Erase(ObjectId id)
        {
            DBObject obj;
            if (m_Objects.TryGetValue(id, out obj))
            {
                m_Objects.Remove(id);
                lock (s_Lock)
                {
                    s_Owners.Remove(id);
                }
                obj.IsErased = true;
            }
        }

        /// <summary>Every object of the database, in no set order.</summary>
        public IEnumerable<DBObject> Objects
        {
            get { return m_Objects.Values; }
        }

        internal DBObject Find(ObjectId id)
        {
            DBObject obj;
            m_Objects.TryGetValue(id, out obj);
            return obj;
        }

        internal static Database Owning(ObjectId id)
        {
            lock (s_Lock)
            {
                Database db;
                s_Owners.TryGetValue(id, out db);
                return db;
            }
        }

        public void Dispose()
        {
        }
    }

    public class TransactionManager
    {
        private readonly Database m_Database;

        internal TransactionManager(Database database)
        {
            m_Database = database;
        }

        public Transaction StartTransaction()
        {
            return new Transaction(m_Database);
        }
    }

    /// <summary>
    /// Opens objects of a Database. Objects added through AddNewlyCreatedDBObject are erased again when
    /// the transaction ends without Commit.
    /// </summary>
    public class Transaction : IDisposable
    {
        private readonly Database m_Database;
        private readonly List<ObjectId> m_Created = new List<ObjectId>();
        private bool m_Committed;
        private bool m_Ended;

        internal Transaction(Database database)
        {
            m_Database = database;
        }

        public DBObject GetObject(ObjectId id, OpenMode mode)
        {
            if (m_Ended)
                throw new InvalidOperationException("The transaction has ended.");
            DBObject obj = m_Database.Find(id);
            if (obj == null)
            {
                Database other = Database.Owning(id);
                if (other != null)
                    obj = other.Find(id);
            }
            if (obj == null)
                throw new Autodesk.AutoCAD.Runtime.Exception("No object has the id " + id + ".");
            obj.IsWriteEnabled = mode == OpenMode.ForWrite;
            return obj;
        }

        public void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            if (!add)
                return;
            if (obj.ObjectId.IsNull)
                m_Database.AddDBObject(obj);
            m_Created.Add(obj.ObjectId);
        }

        public void Commit()
        {
            m_Committed = true;
            m_Ended = true;
        }

        public void Abort()
        {
            if (!m_Committed)
            {
                foreach (ObjectId id in m_Created)
                    m_Database.Erase(id);
            }
            m_Created.Clear();
            m_Ended = true;
        }

        public void Dispose()
        {
            if (!m_Committed)
                Abort();
        }
    }

    /// <summary>A drawable object.</summary>
    public class Entity : DBObject
    {
        public Color Color { get; set; }
    }

    /// <summary>A 3D solid; only its drawing attributes are kept.</summary>
    public class Solid3d : Entity
    {
    }

    /// <summary>An insert of a block.</summary>
    public class BlockReference : Entity
    {
    }

    /// <summary>A named set of entities.</summary>
    public class Group : DBObject
    {
        private readonly List<ObjectId> m_Ids = new List<ObjectId>();

        public void Append(ObjectId id)
        {
            m_Ids.Add(id);
        }

        public ObjectId[] GetAllEntityIds()
        {
            return m_Ids.ToArray();
        }
    }
}
