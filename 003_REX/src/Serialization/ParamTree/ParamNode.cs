using System.Collections;
using System.Collections.Generic;

namespace Serialization.ParamTree
{
    /// <summary>
    /// One node of a parameter tree read from or written to XML by ParamTreeSerializer: the
    /// element name (Level), its "name" attribute (Name), its other attributes and its children in
    /// document order.
    /// </summary>
    class ParamNode : IEnumerable<ParamNode>
    {
        public ParamNode Parent;

        public string Level;

        public string Name;

        public Dictionary<string, string> Attributes = new Dictionary<string, string>();

        List<ParamNode> children = new List<ParamNode>();

        public ParamNode(ParamNode parent, string level, string name)
        {
            Parent = parent;
            Level = level;
            Name = name;
        }

        public int Count
        {
            get { return children.Count; }
        }

        public void SetAttribute(string key, string value)
        {
            Attributes[key] = value;
        }

        public void AddChild(ParamNode child)
        {
            child.Parent = this;
            children.Add(child);
        }

        public ParamNode GetChild(int index)
        {
            return children[index];
        }

        public IEnumerator<ParamNode> GetEnumerator()
        {
            return children.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
