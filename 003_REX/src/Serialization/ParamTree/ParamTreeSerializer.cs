/*
 * Loads an XML file into a ParamNode tree and writes a tree back to XML. Each XML element becomes
 * a node whose level is the element name and whose name comes from its "name" attribute; its other
 * attributes are copied. Text and other non-element nodes produce no node, though their children
 * are still walked, so element text is not kept. Loading builds under a temporary root and returns
 * its single child, and saving writes the given node as the document element, so element names and
 * attributes round-trip.
 */
using System.Xml;

namespace Serialization.ParamTree
{
    class ParamTreeSerializer
    {
        static void BuildTree(XmlNode node, ParamNode parent )
        {
            ParamNode curParent = parent;
            if (node.NodeType == XmlNodeType.Element )
            {
                string nodeName = node.Name;
                XmlNode nodeNameAttr = node.Attributes.GetNamedItem("name");
                string name = "";
                if (nodeNameAttr != null)
                    name = nodeNameAttr.Value;

                ParamNode newNode = new ParamNode(
                    parent, nodeName, name);

                // The "name" attribute is held as the node's Name, so it is left out of the
                // attribute set.
                foreach (XmlAttribute attr in node.Attributes)
                    if (attr.Name != "name")
                        newNode.SetAttribute(attr.Name, attr.Value);

                if (parent == null)
                    parent = newNode;
                else
                    parent.AddChild( newNode );

                curParent = newNode;
            }
            
            // Non-element nodes, including the XmlDocument itself, pass the current parent down,
            // so the document element attaches to the temporary root made by LoadTree.
            foreach (XmlNode child in node.ChildNodes)
                BuildTree(child, curParent);
        }

        /// <summary>
        /// A missing file yields the empty temporary root rather than null, and a loaded file whose
        /// top level gives other than one node yields null.
        /// </summary>
        public static ParamNode LoadTree(string filename)
        {
            XmlDocument doc = new XmlDocument();
            // A null resolver stops Load from fetching external resources such as DTDs.
            doc.XmlResolver = null;
            ParamNode root = new ParamNode(null, "", "");
            if (System.IO.File.Exists(filename))
            {
                doc.Load(filename);
                BuildTree(doc, root);
                if (root != null)
                    if (root.Count == 1)
                    {
                        // Detaches the single child so that the returned node has no parent and
                        // serves as the tree's root.
                        root.GetChild( 0 ).Parent = null;
                        root = root.GetChild( 0 );
                    }
                    else return null;
            }
            return root;
        }

        public static void SaveTree(string filename, ParamNode root)
        {
            XmlDocument xmlDoc = new XmlDocument();
            XmlDeclaration xmldecl;
            xmldecl = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", null);
            // DocumentElement is still null here, so the declaration is appended as the first
            // child, ahead of the element that WriteNode adds next.
            xmlDoc.InsertBefore(xmldecl, xmlDoc.DocumentElement);
            WriteNode(xmlDoc , xmlDoc, root);
            xmlDoc.Save(filename);
        }

        /// <summary>
        /// Uses the node's Level as the element name and writes its children depth-first in
        /// enumeration order. An empty Name writes no name attribute, which matches loading, where
        /// a missing attribute becomes "".
        /// </summary>
        static void WriteNode(XmlDocument xmlDoc, XmlNode parent, ParamNode curNode )
        {
            XmlElement curXmlNode = xmlDoc.CreateElement(curNode.Level );
            if (curNode.Name != "") 
                curXmlNode.SetAttribute("name", curNode.Name);

            foreach (string k in curNode.Attributes.Keys)
                curXmlNode.SetAttribute(k, curNode.Attributes[k]);

            parent.AppendChild(curXmlNode);
            foreach (ParamNode child in curNode)
                WriteNode(xmlDoc, curXmlNode, child);

        }

    }
}
