// Stand-in for the frame model of the mechanical CAD host's frame-analysis add-in: a plain in-memory frame
// (materials, sections, nodes, members, supports, load cases with nodal and member loads) that a model reader
// fills through the Add methods.
using System;
using System.Collections.Generic;

namespace Inventor
{
    public class FrameMaterial
    {
        /// <param name="youngModulus">E, in the model's force/length² units</param>
        /// <param name="shearModulus">G</param>
        /// <param name="density">weight per volume</param>
        public FrameMaterial(string name, double youngModulus, double shearModulus, double density)
        {
            Name = name;
            YoungModulus = youngModulus;
            ShearModulus = shearModulus;
            Density = density;
        }

        public string Name { get; private set; }

        public double YoungModulus { get; private set; }

        public double ShearModulus { get; private set; }

        public double Density { get; private set; }
    }

    /// <summary>A cross-section with its properties about the member's local axes.</summary>
    public class FrameSection
    {
        public FrameSection(string name, double area, double inertiaY, double inertiaZ, double torsion)
        {
            Name = name;
            Area = area;
            InertiaY = inertiaY;
            InertiaZ = inertiaZ;
            Torsion = torsion;
        }

        public string Name { get; private set; }

        public double Area { get; private set; }

        public double InertiaY { get; private set; }

        public double InertiaZ { get; private set; }

        public double Torsion { get; private set; }
    }

    public class FrameNode
    {
        public FrameNode(int number, double x, double y, double z)
        {
            Number = number;
            X = x;
            Y = y;
            Z = z;
        }

        public int Number { get; private set; }

        public double X { get; private set; }

        public double Y { get; private set; }

        public double Z { get; private set; }
    }

    public class FrameMember
    {
        /// <param name="rotation">rotation of the section about the member axis, in degrees</param>
        public FrameMember(int number, int startNode, int endNode, string section, string material, double rotation)
        {
            Number = number;
            StartNode = startNode;
            EndNode = endNode;
            Section = section;
            Material = material;
            Rotation = rotation;
        }

        public int Number { get; private set; }

        public int StartNode { get; private set; }

        public int EndNode { get; private set; }

        public string Section { get; private set; }

        public string Material { get; private set; }

        public double Rotation { get; private set; }
    }

    /// <summary>Fixed degrees of freedom of a node (translations UX, UY, UZ, rotations RX, RY, RZ).</summary>
    public class FrameSupport
    {
        public FrameSupport(int node, bool ux, bool uy, bool uz, bool rx, bool ry, bool rz)
        {
            Node = node;
            Fixed = new bool[] { ux, uy, uz, rx, ry, rz };
        }

        public int Node { get; private set; }

        /// <summary>UX, UY, UZ, RX, RY, RZ: true where fixed.</summary>
        public bool[] Fixed { get; private set; }
    }

    /// <summary>Forces FX, FY, FZ and moments MX, MY, MZ on a node, in global axes.</summary>
    public class FrameNodalLoad
    {
        public FrameNodalLoad(int node, double fx, double fy, double fz, double mx, double my, double mz)
        {
            Node = node;
            Values = new double[] { fx, fy, fz, mx, my, mz };
        }

        public int Node { get; private set; }

        public double[] Values { get; private set; }
    }

    /// <summary>A uniform load per length qx, qy, qz along a member, in global axes.</summary>
    public class FrameMemberLoad
    {
        public FrameMemberLoad(int member, double qx, double qy, double qz)
        {
            Member = member;
            Values = new double[] { qx, qy, qz };
        }

        public int Member { get; private set; }

        public double[] Values { get; private set; }
    }

    public class FrameLoadCase
    {
        private readonly List<FrameNodalLoad> m_NodalLoads = new List<FrameNodalLoad>();
        private readonly List<FrameMemberLoad> m_MemberLoads = new List<FrameMemberLoad>();

        public FrameLoadCase(string name)
        {
            Name = name;
        }

        public string Name { get; private set; }

        public IList<FrameNodalLoad> NodalLoads
        {
            get { return m_NodalLoads; }
        }

        public IList<FrameMemberLoad> MemberLoads
        {
            get { return m_MemberLoads; }
        }
    }

    /// <summary>The frame of a document. Add checks that what it refers to is already there.</summary>
    public class FrameModel
    {
        private readonly List<FrameMaterial> m_Materials = new List<FrameMaterial>();
        private readonly List<FrameSection> m_Sections = new List<FrameSection>();
        private readonly List<FrameNode> m_Nodes = new List<FrameNode>();
        private readonly List<FrameMember> m_Members = new List<FrameMember>();
        private readonly List<FrameSupport> m_Supports = new List<FrameSupport>();
        private readonly List<FrameLoadCase> m_LoadCases = new List<FrameLoadCase>();

        public IList<FrameMaterial> Materials { get { return m_Materials.AsReadOnly(); } }

        public IList<FrameSection> Sections { get { return m_Sections.AsReadOnly(); } }

        public IList<FrameNode> Nodes { get { return m_Nodes.AsReadOnly(); } }

        public IList<FrameMember> Members { get { return m_Members.AsReadOnly(); } }

        public IList<FrameSupport> Supports { get { return m_Supports.AsReadOnly(); } }

        public IList<FrameLoadCase> LoadCases { get { return m_LoadCases.AsReadOnly(); } }

        public void Add(FrameMaterial material)
        {
            if (m_Materials.Exists(m => m.Name == material.Name))
                throw new ArgumentException("Material " + material.Name + " is already defined.");
            m_Materials.Add(material);
        }

        public void Add(FrameSection section)
        {
            if (m_Sections.Exists(s => s.Name == section.Name))
                throw new ArgumentException("Section " + section.Name + " is already defined.");
            m_Sections.Add(section);
        }

        public void Add(FrameNode node)
        {
            if (FindNode(node.Number) != null)
                throw new ArgumentException("Node " + node.Number + " is already defined.");
            m_Nodes.Add(node);
        }

        public void Add(FrameMember member)
        {
            if (m_Members.Exists(m => m.Number == member.Number))
                throw new ArgumentException("Member " + member.Number + " is already defined.");
            if (FindNode(member.StartNode) == null || FindNode(member.EndNode) == null)
                throw new ArgumentException("Member " + member.Number + " refers to a missing node.");
            if (member.StartNode == member.EndNode)
                throw new ArgumentException("Member " + member.Number + " has the same start and end node.");
            if (!m_Sections.Exists(s => s.Name == member.Section))
                throw new ArgumentException("Member " + member.Number + " refers to the missing section " + member.Section + ".");
            if (!m_Materials.Exists(m => m.Name == member.Material))
                throw new ArgumentException("Member " + member.Number + " refers to the missing material " + member.Material + ".");
            m_Members.Add(member);
        }

        public void Add(FrameSupport support)
        {
            if (FindNode(support.Node) == null)
                throw new ArgumentException("A support refers to the missing node " + support.Node + ".");
            m_Supports.RemoveAll(s => s.Node == support.Node);
            m_Supports.Add(support);
        }

        public void Add(FrameLoadCase loadCase)
        {
            foreach (FrameNodalLoad load in loadCase.NodalLoads)
            {
                if (FindNode(load.Node) == null)
                    throw new ArgumentException("Load case " + loadCase.Name + " loads the missing node " + load.Node + ".");
            }
            foreach (FrameMemberLoad load in loadCase.MemberLoads)
            {
                if (!m_Members.Exists(m => m.Number == load.Member))
                    throw new ArgumentException("Load case " + loadCase.Name + " loads the missing member " + load.Member + ".");
            }
            m_LoadCases.Add(loadCase);
        }

        private FrameNode FindNode(int number)
        {
            return m_Nodes.Find(n => n.Number == number);
        }
    }
}
