using System;
using System.Collections.Generic;
using System.IO;

namespace REX.Reinforcement.ReinfAreas.CalculationPoints
{
    /// <summary>
    /// Base class for reinforcement areas.
    /// </summary>
    public abstract class ReinfArea
    {
        #region Methods

        /// <summary>
        /// Clear all main structures.
        /// </summary>
        public virtual void Clear()
        {
            
        }

        /// <summary>
        /// Save structures into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        public virtual void Save(ref BinaryWriter Data)
        {

        }

        /// <summary>
        /// Load structures from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <param name="version">Version of stored file.</param>
        public virtual void Load(ref BinaryReader Data, double version)
        {

        }

        #endregion
    }

    /// <summary>
    /// Area in beam.
    /// </summary>
    public class ReinfAreaBeam : ReinfArea
    {
        #region Properties

        /// <summary>
        /// Position of an area.
        /// </summary>
        public double Position { get; set; }

        /// <summary>
        /// Reinforcement along top.
        /// </summary>
        public double ReinfAlongTop { get; set; }

        /// <summary>
        /// Reinforcement along bottom.
        /// </summary>
        public double ReinfAlongBottom { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor. Clear() is called.
        /// </summary>
        public ReinfAreaBeam() { Clear(); }

        /// <summary>
        /// Constructor. Clear() is called.
        /// The Position is set.
        /// </summary>
        /// <param name="position">Position of an area.</param>
        public ReinfAreaBeam(double position) { Clear(); Position = position; }

        /// <summary>
        /// Constructor.
        /// The Position, ReinfAlongTop and ReinfAlongBottom are set.
        /// </summary>
        /// <param name="position">Position of an area.</param>
        /// <param name="reinfAlongTop">Reinforcement along top.</param>
        /// <param name="reinfAlongBottom">Reinforcement along bottom.</param>
        public ReinfAreaBeam(double position, double reinfAlongTop, double reinfAlongBottom)
        {
            // Unlike the other constructors this one skips Clear(). That is harmless because all
            // three properties are assigned right here.
            Position = position;
            ReinfAlongTop = reinfAlongTop;
            ReinfAlongBottom = reinfAlongBottom;
        }

        #endregion

        #region Methods 

        /// <summary>
        /// Clear the main parameters to default values.
        /// </summary>
        public override void Clear()
        {
            Position = 0;
            ReinfAlongTop = 0;
            ReinfAlongBottom = 0;
        }

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        public override void Save(ref BinaryWriter Data)
        {
            // Layout is three doubles in this order, 24 bytes per beam area. Load must read in the
            // same order, and any new field has to go at the end of both methods.
            Data.Write(Position);
            Data.Write(ReinfAlongTop);
            Data.Write(ReinfAlongBottom);
        }

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <param name="version">Version of stored file.</param>
        public override void Load(ref BinaryReader Data, double version)
        {
            // Reads in the same order Save wrote. The version argument is not used yet, so every
            // stored version is read with this one layout.
            Position = Data.ReadDouble();
            ReinfAlongTop = Data.ReadDouble();
            ReinfAlongBottom = Data.ReadDouble();
        }

        #endregion
    }

    /// <summary>
    /// Area in column.
    /// </summary>
    public class ReinfAreaColumn : ReinfArea
    {
        #region Properties

        /// <summary>
        /// Position of an area.
        /// </summary>
        public double Position { get; set; }

        /// <summary>
        /// Reinforcement along B.
        /// </summary>
        public double ReinfAlongB { get; set; }

        /// <summary>
        /// Reinforcement along H.
        /// </summary>
        public double ReinfAlongH { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor. Clear() is called.
        /// </summary>
        public ReinfAreaColumn() { Clear(); }

        /// <summary>
        /// Constructor. Clear() is called.
        /// The Position is set.
        /// </summary>
        /// <param name="position">Position of an area.</param>
        public ReinfAreaColumn(double position) { Clear(); Position = position; }

        /// <summary>
        /// Constructor.
        /// The Position, ReinfAlongB and ReinfAlongH are set.
        /// </summary>
        /// <param name="position">Position of an area.</param>
        /// <param name="reinfAlongB">Reinforcement along B.</param>
        /// <param name="reinfAlongH">Reinforcement along H.</param>
        public ReinfAreaColumn(double position, double reinfAlongB, double reinfAlongH)
        {
            Position = position;
            ReinfAlongB = reinfAlongB;
            ReinfAlongH = reinfAlongH;
        }

        #endregion

        #region Methods 

        /// <summary>
        /// Clear the main parameters to default values.
        /// </summary>
        public override void Clear()
        {
            Position = 0;
            ReinfAlongB = 0;
            ReinfAlongH = 0;
        }

        /// <summary>
        /// Save structure into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        public override void Save(ref BinaryWriter Data)
        {
            // Same 24-byte layout as the beam area: Position, then along B, then along H. Swapping
            // the last two would silently exchange the B and H values of stored data.
            Data.Write(Position);
            Data.Write(ReinfAlongB);
            Data.Write(ReinfAlongH);
        }

        /// <summary>
        /// Load structure from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <param name="version">Version of stored file.</param>
        public override void Load(ref BinaryReader Data, double version)
        {
            // Must mirror Save field by field. The reader has no markers, so a mismatch shifts
            // every later record in the stream.
            Position = Data.ReadDouble();
            ReinfAlongB = Data.ReadDouble();
            ReinfAlongH = Data.ReadDouble();
        }

        #endregion
    }
    
    /// <summary>
    /// Results of one mesh node.
    /// </summary>
    public class MeshResult : ReinfArea
    {
        #region Fields

        /// <summary>
        /// Keyed by result kind, so a node holds at most one value per eResultName.
        /// </summary>
        private Dictionary<eResultName, double> m_Results;

        #endregion

        #region Properties

        /// <summary>
        /// Id of the node.
        /// </summary>
        public int NodeId { get; set; }

        /// <summary>
        /// In this structure are stored Areas.
        /// </summary>
        public Dictionary<eResultName, double> Results { get { return m_Results; } }

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor. Clear() is called.
        /// </summary>
        public MeshResult() { Clear(); }

        /// <summary>
        /// Constructor. Clear() is called.
        /// The NodeId is set.
        /// </summary>
        /// <param name="nodeId">Id of the node.</param>
        public MeshResult(int nodeId) { Clear(); NodeId = nodeId; }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="nodeId">Id of the node.</param>
        /// <param name="results">Results saved in Dictionary form.</param>
        public MeshResult(int nodeId, Dictionary<eResultName, double> results)
        {
            // Keeps the caller's dictionary instance rather than a copy, so later changes by the
            // caller show up here. If null is passed, AddResult and RemoveResult do nothing.
            NodeId = nodeId;
            m_Results = results;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Clear the main parameters to default values.
        /// </summary>
        public override void Clear()
        {
            // Replaces the dictionary rather than emptying it, so a dictionary handed in through
            // the constructor is left untouched.
            NodeId = 0;
            m_Results = new Dictionary<eResultName, double>();
        }

        /// <summary>
        /// Save structures into Binary.
        /// </summary>
        /// <param name="data">Binary writer.</param>
        public override void Save(ref BinaryWriter data)
        {
            // Layout is the node id (int), the entry count (int), then per entry the key as int
            // and the value as double. Example: two results take 4 + 4 + 2 × (4 + 8) = 32 bytes.
            data.Write(NodeId);
            data.Write(Results.Count);
            foreach (KeyValuePair<eResultName, double> res in Results)
            {
                // The enum is stored by its numeric value. Renumbering eResultName members would
                // reinterpret results that are already stored.
                data.Write((int)res.Key);
                data.Write(res.Value);
            }
        }

        /// <summary>
        /// Load structures from Binary.
        /// </summary>
        /// <param name="data">Binary reader.</param>
        /// <param name="version">Version of stored file.</param>
        public override void Load(ref BinaryReader data, double version)
        {
            // A fresh dictionary is created first, so results present before the load are
            // discarded rather than merged.
            NodeId = data.ReadInt32();
            m_Results = new Dictionary<eResultName, double>();
            int count = data.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                // The cast accepts any int, including values with no named eResultName member.
                eResultName name = (eResultName)data.ReadInt32();
                double value = data.ReadDouble();
                // Goes through AddResult, so a key repeated in the stream keeps its last value
                // instead of throwing.
                AddResult(name, value);
            }
        }

        /// <summary>
        /// Adds result.
        /// </summary>
        /// <param name="key">Name of result as key in dictionary.</param>
        /// <param name="value">Value of result.</param>
        public void AddResult(eResultName key, double value)
        {
            // Inserts or overwrites. A repeated key replaces the earlier value.
            if (m_Results != null)
            {
                if (m_Results.ContainsKey(key))
                    m_Results[key] = value;
                else
                    m_Results.Add(key, value);
            }
        }

        /// <summary>
        /// Removes result.
        /// </summary>
        /// <param name="key">Name of result as key in dictionary.</param>
        /// <returns>True if the result was remove, else false.</returns>
        public bool RemoveResult(eResultName key)
        {
            // Returns false both for an absent key and for a null dictionary.
            bool ret = false;
            if (m_Results != null)
            {
                if (m_Results.ContainsKey(key))
                    ret = m_Results.Remove(key);
            }
            return ret;
        }

        /// <summary>
        /// Clear Results.
        /// </summary>
        public void ClearResults()
        {
            // A new empty dictionary, the same effect as the results part of Clear().
            m_Results = new Dictionary<eResultName, double>();
        }

        #endregion
    }

    /// <summary>
    /// Node class. This contains number of node and its coordinates.
    /// </summary>
    public class Node
    {
        #region Properties

        /// <summary>
        /// Number of node.
        /// </summary>
        public int NodeId { get; set; }

        /// <summary>
        /// X coordinate.
        /// </summary>
        public double X { get; set; }

        /// <summary>
        /// Y coordinate.
        /// </summary>
        public double Y { get; set; }

        /// <summary>
        /// Z coordinate.
        /// </summary>
        public double Z { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor. Clear() is called.
        /// </summary>
        public Node() { Clear(); }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id">Number of node.</param>
        /// <param name="x">X coordinate.</param>
        /// <param name="y">Y coordinate.</param>
        /// <param name="z">Z coordinate.</param>
        public Node(int id, double x, double y, double z) {
            // Node carries its own id. FESystem.AddNode uses this id as the dictionary key.
            NodeId = id; 
            X = x;
            Y = y;
            Z = z;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Clear the main parameters to default values.
        /// </summary>
        public void Clear()
        {
            NodeId = 0;
            X = 0;
            Y = 0;
            Z = 0;
        }

        /// <summary>
        /// Save structures into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        public void Save(ref BinaryWriter Data)
        {
            // Layout is an int id followed by X, Y and Z doubles, 28 bytes per node. Load must
            // follow the same order.
            Data.Write(NodeId);
            Data.Write(X);
            Data.Write(Y);
            Data.Write(Z);
        }

        /// <summary>
        /// Load structures from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        public void Load(ref BinaryReader Data)
        {
            // Overwrites every field, so the object needs no clearing before this call.
            NodeId = Data.ReadInt32();
            X = Data.ReadDouble();
            Y = Data.ReadDouble();
            Z = Data.ReadDouble();
        }

        #endregion
    }

    /// <summary>
    /// FiniteElement class. 
    /// A FE has Count number of main Nodes, assigned by this FiniteElement.
    /// </summary>
    public class FiniteElement
    {
        #region Properties

        /// <summary>
        /// Number of finite element.
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Node numbers.
        /// </summary>
        public List<int> NodeIds { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor. Clear() is called.
        /// </summary>
        public FiniteElement() { Clear(); }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id">Number of finite element.</param>
        /// <param name="nodeIds">Node numbers.</param>
        public FiniteElement(int id, List<int> nodeIds) { 
            // The list reference is stored as given, so the element and the caller share one list.
            Id = id; 
            NodeIds = nodeIds;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Clear the main parameters to default values.
        /// </summary>
        public void Clear()
        {
            Id = 0;
            NodeIds = new List<int>();
        }

        /// <summary>
        /// Save structures into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        public void Save(ref BinaryWriter Data)
        {
            // Layout is the id (int), the node count (int), then each node id as an int. Example:
            // a four-node element takes 4 + 4 + 4 × 4 = 24 bytes.
            Data.Write(Id);
            Data.Write(NodeIds.Count);
            for (int i = 0; i < NodeIds.Count; i++)
                Data.Write(NodeIds[i]);
        }

        /// <summary>
        /// Load structures from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        public void Load(ref BinaryReader Data)
        {
            // Clear() gives a new empty list. Without it the ids read below would be appended to
            // the existing ones.
            Clear();
            Id = Data.ReadInt32();
            int count = Data.ReadInt32();
            for (int i = 0; i < count; i++)
                NodeIds.Add(Data.ReadInt32());
        }

        #endregion
    }

    /// <summary>
    /// Class for FiniteElements calculation system.
    /// </summary>
    public class FESystem
    {
        #region Fields

        /// <summary>
        /// All three maps are keyed by id: elements by element id, nodes and mesh results by node
        /// id.
        /// </summary>
        private Dictionary<int, FiniteElement> m_FiniteElems;
        private Dictionary<int, Node> m_Nodes;
        private Dictionary<int, MeshResult> m_MeshResults;

        #endregion

        #region Properties

        /// <summary>
        /// In this structure are stored finite elements.
        /// </summary>
        public Dictionary<int, FiniteElement> FiniteElems { get { return m_FiniteElems; } }

        /// <summary>
        /// Structure for nodes.
        /// This Dictionary contains Id as key and Node as data.
        /// </summary>
        public Dictionary<int, Node> Nodes { get { return m_Nodes; } }

        /// <summary>
        /// Structure for mesh results.
        /// This Dictionary contains Id as key and Mesh Result as data.
        /// </summary>
        public Dictionary<int, MeshResult> MeshResults { get { return m_MeshResults; } }

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor. Creates empty structures.
        /// </summary>
        public FESystem()
        {
            m_FiniteElems = new Dictionary<int, FiniteElement>();
            m_Nodes = new Dictionary<int, Node>();
            m_MeshResults = new Dictionary<int, MeshResult>();
        }
        
        #endregion
        
        #region Methods

        /// <summary>
        /// Save structures into Binary.
        /// </summary>
        /// <param name="Data">Binary writer.</param>
        internal bool Save(ref BinaryWriter Data)
        {
            // Sections are always written in this order: elements, nodes, mesh results. Each
            // section is a count followed by (key, record) pairs. Load reads them in the same
            // order, so reordering one side corrupts every later section.
            Data.Write(FiniteElems.Count);
            foreach (KeyValuePair<int, FiniteElement> id in FiniteElems)
            {
                // The dictionary key is written separately from the record's own id. On load the
                // key comes from here, not from the record.
                Data.Write(id.Key);
                id.Value.Save(ref Data);
            }
            Data.Write(Nodes.Count);
            foreach (KeyValuePair<int, Node> id in Nodes)
            {
                Data.Write(id.Key);
                id.Value.Save(ref Data);
            }
            Data.Write(MeshResults.Count);
            foreach (KeyValuePair<int, MeshResult> id in MeshResults)
            {
                Data.Write(id.Key);
                id.Value.Save(ref Data);
            }
            return true;
        }

        /// <summary>
        /// Load structures from Binary.
        /// </summary>
        /// <param name="Data">Binary reader.</param>
        /// <param name="Version">Current extension version.</param>
        internal bool Load(ref BinaryReader Data, double Version)
        {
            // Each collection is replaced by a new one, so earlier content never mixes with loaded
            // data.
            m_FiniteElems = new Dictionary<int, FiniteElement>();
            int countF = Data.ReadInt32();
            for (int i = 0; i < countF; i++)
            {
                int key = Data.ReadInt32();
                FiniteElement finiteElem = new FiniteElement();
                finiteElem.Load(ref Data);
                // Add throws if the stream holds the same key twice.
                m_FiniteElems.Add(key, finiteElem);
            }
            m_Nodes = new Dictionary<int, Node>();
            int countN = Data.ReadInt32();
            for (int i = 0; i < countN; i++)
            {
                int key = Data.ReadInt32();
                Node node = new Node();
                node.Load(ref Data);
                m_Nodes.Add(key, node);
            }
            m_MeshResults = new Dictionary<int, MeshResult>();
            int countMR = Data.ReadInt32();
            for (int i = 0; i < countMR; i++)
            {
                int key = Data.ReadInt32();
                MeshResult blockRes = new MeshResult();
                // The version is forwarded to each mesh result, but the ids and nodes above take
                // no version.
                blockRes.Load(ref Data, Version);
                m_MeshResults.Add(key, blockRes);
            }
            return true;
        }

        /// <summary>
        /// Adds finite element.
        /// </summary>
        /// <param name="value">Finite element structure.</param>
        public void AddFiniteElem(FiniteElement value)
        {
            // Keyed by value.Id. An element with an id already present replaces the old one. A
            // null value is ignored.
            if (m_FiniteElems != null)
            {
                if (value != null)
                {
                    if (m_FiniteElems.ContainsKey(value.Id))
                        m_FiniteElems[value.Id] = value;
                    else
                        m_FiniteElems.Add(value.Id, value);
                }
            }
        }

        /// <summary>
        /// Adds node as structure type.
        /// </summary>
        /// <param name="value">Node structure.</param>
        public void AddNode(Node value)
        {
            if (m_Nodes != null)
            {
                if (value != null)
                {
                    // Keyed by value.NodeId. An existing node with that id is replaced.
                    if (m_Nodes.ContainsKey(value.NodeId))
                        m_Nodes[value.NodeId] = value;
                    else
                        m_Nodes.Add(value.NodeId, value);
                }
            }
        }

        /// <summary>
        /// Adds node.
        /// </summary>
        /// <param name="nodeId">Node's number.</param>
        /// <param name="x">Node's x coordinate.</param>
        /// <param name="y">Node's y coordinate.</param>
        /// <param name="z">Node's z coordinate.</param>
        public void AddNode(int nodeId, double x, double y, double z)
        {
            if (m_Nodes != null)
            {
                Node node = new Node(nodeId, x, y, z);
                AddNode(node);
            }
        }

        /// <summary>
        /// Adds mesh result.
        /// </summary>
        /// <param name="value">Mesh results as dictionary structure.</param>
        public void AddMeshResult(MeshResult value)
        {
            // A result is only accepted for a node that is already in Nodes. Nodes must therefore
            // be added before their results; otherwise the result is dropped without any signal.
            if (m_MeshResults != null && m_Nodes != null)
            {
                if (value != null && m_Nodes.ContainsKey(value.NodeId))
                {
                    // A whole MeshResult with an existing node id replaces the stored one and all
                    // of its values.
                    if (m_MeshResults.ContainsKey(value.NodeId))
                        m_MeshResults[value.NodeId] = value;
                    else
                        m_MeshResults.Add(value.NodeId, value);
                }
            }
        }

        /// <summary>
        /// Adds mesh result as nodeId and one name value.
        /// </summary>
        /// <param name="nodeId">Node number.</param>
        /// <param name="name">Result name.</param>
        /// <param name="value">Result value.</param>
        public void AddMeshResult(int nodeId, eResultName name, double value)
        {
            if (m_MeshResults != null && m_Nodes != null)
            {
                // Adds one value at a time. An unknown node id is ignored, and an existing result
                // for the node gets this value merged in or overwritten.
                if (m_Nodes.ContainsKey(nodeId))
                {
                    if (m_MeshResults.ContainsKey(nodeId))
                        m_MeshResults[nodeId].AddResult(name, value);
                    else
                    {
                        // A new result record for the node. It is stored through AddMeshResult,
                        // which checks the node again.
                        MeshResult res = new MeshResult(nodeId);
                        res.AddResult(name, value);
                        AddMeshResult(res);
                    }
                }
            }
        }

        /// <summary>
        /// Remove finite element.
        /// </summary>
        /// <param name="key">Key for remove</param>
        /// <returns>True if is remove, else false.</returns>
        public bool RemoveFiniteElem(int key)
        {
            // False when the key is absent or the map is null.
            bool ret = false;
            if (m_FiniteElems != null)
            {
                if (m_FiniteElems.ContainsKey(key))
                    ret = m_FiniteElems.Remove(key);
            }
            return ret;
        }

        /// <summary>
        /// Remove node.
        /// </summary>
        /// <param name="key">Key for remove</param>
        /// <returns>True if is remove, else false.</returns>
        public bool RemoveNode(int key)
        {
            bool ret = false;
            if (m_Nodes != null)
            {
                if (m_Nodes.ContainsKey(key))
                    ret = m_Nodes.Remove(key);
            }
            return ret;
        }

        /// <summary>
        /// Remove mesh result.
        /// </summary>
        /// <param name="key">Key for remove</param>
        /// <returns>True if is remove, else false.</returns>
        public bool RemoveMeshResult(int key)
        {
            bool ret = false;
            if (m_MeshResults != null)
            {
                if (m_MeshResults.ContainsKey(key))
                    ret = m_MeshResults.Remove(key);
            }
            return ret;
        }

        /// <summary>
        /// Clear Finite Elements.
        /// </summary>
        public void ClearFiniteElems()
        {
            // Replaces the element map only. Nodes and mesh results keep their content.
            m_FiniteElems = new Dictionary<int, FiniteElement>();
        }

        /// <summary>
        /// Clear Nodes.
        /// </summary>
        public void ClearNodes()
        {
            // Replaces the node map only. Mesh results already stored stay, even for nodes that
            // are now gone.
            m_Nodes = new Dictionary<int, Node>();
        }

        /// <summary>
        /// Clear Mesh results.
        /// </summary>
        public void ClearMeshResults()
        {
            // Replaces the mesh-result map only.
            m_MeshResults = new Dictionary<int, MeshResult>();
        }

        #endregion
    }
}
