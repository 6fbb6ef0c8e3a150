/*
 * Loads an XML file into a DataNode tree and saves such a tree back as XML. Each element becomes a
 * DataNode whose level is the element name and whose name is its "name" attribute; all other
 * attributes are copied as node attributes. Save applies the same mapping in reverse, so a saved
 * tree loads back with the same levels, names and attributes.
 */
namespace XmlTreeIO
{
    using TreeModel;
    using System.IO;
    using System.Xml;

    internal class XmlTreeSerializer
    {
        private static void ReadNode(XmlNode xmlNode, DataNode parentNode)
        {
            DataNode custoNode = parentNode;
            // Non-element nodes, such as the document, declaration, text and comments, create no
            // DataNode; their children still attach to the current parent, and text content is
            // dropped.
            if (xmlNode.NodeType == XmlNodeType.Element)
            {
                string nodeName = xmlNode.Name;
                XmlNode node = xmlNode.Attributes.GetNamedItem("name");
                string name = "";
                if (node != null)
                {
                    name = node.Value.ToString();
                }
                DataNode newNode = new DataNode(parentNode, nodeName, name);
                foreach (XmlAttribute attr in xmlNode.Attributes)
                {
                    if (attr.Name != "name")
                    {
                        newNode.AddAttribute(attr.Name, attr.Value);
                    }
                }
                if (parentNode == null)
                {
                    parentNode = newNode;
                }
                else
                {
                    parentNode.AddChild(newNode);
                }
                custoNode = newNode;
            }
            foreach (XmlNode node2 in xmlNode.ChildNodes)
            {
                ReadNode(node2, custoNode);
            }
        }

        public static DataNode Load(string fileName)
        {
            XmlDocument document = new XmlDocument();
            // With no resolver, loading does not fetch external DTDs or entities.
            document.XmlResolver = null;
            DataNode root = new DataNode(null, "", "");
            if (!File.Exists(fileName))
            {
                // A missing file gives an empty placeholder root, not null.
                return root;
            }
            document.Load(fileName);
            ReadNode(document, root);
            if (root != null)
            {
                // The document element becomes the single child of the placeholder and is detached
                // and returned as the root; any other child count yields null.
                if (root.GetChildCount() == 1)
                {
                    root.GetEnumeratedChild(0).Parent = null;
                    root = root.GetEnumeratedChild(0);
                }
                else
                {
                    root = null;
                }
            }
            return root;
        }

        public static void Save(string fileName, DataNode rootNode)
        {
            XmlDocument docNode = new XmlDocument();
            XmlNode node = docNode.CreateXmlDeclaration("1.0", "utf-8", null);
            docNode.InsertBefore(node, docNode.DocumentElement);
            WriteNode(docNode, docNode, rootNode);
            docNode.Save(fileName);
        }

        private static void WriteNode(XmlDocument document, XmlNode parentXmlNode, DataNode dataNode)
        {
            XmlElement node = document.CreateElement(dataNode.Level);
            // An empty name writes no attribute, which matches Load reading a missing name as an
            // empty string.
            if (dataNode.Name != "")
            {
                node.SetAttribute("name", dataNode.Name);
            }
            foreach (string key in dataNode.Attributes.Keys)
            {
                node.SetAttribute(key, dataNode.Attributes[key]);
            }
            parentXmlNode.AppendChild(node);
            // Each DataNode the node enumerates is written as a nested element, in enumeration
            // order.
            foreach (DataNode custoNode in dataNode)
            {
                WriteNode(document, node, custoNode);
            }
        }
    }
}
