using System.Xml;

namespace Serialization.ParamTree
{
    class ParamTreeSerializer
    {
        /// <summary>
        /// Recursively copies XML elements into ParamNodes. Non-element nodes add no node, but
        /// their children are still walked under the current parent. The "name" attribute becomes
        /// the node name and every other attribute is stored as a value.
        /// </summary>
        static void BuildTree(XmlNode node, f.ParamNode parent )
        {
            f.ParamNode curParent = parent;
            if (node.NodeType == XmlNodeType.Element )
            {
                string nodeName = node.Name;
                XmlNode nodeNameAttr = node.Attributes.GetNamedItem("name");
                string name = "";
                if (nodeNameAttr != null)
                    name = nodeNameAttr.Value;

                f.ParamNode newNode = new f.ParamNode(
                    parent, nodeName, name);

                foreach (XmlAttribute attr in node.Attributes)
                    if (attr.Name != "name")
                        newNode.ll5VQC0Hd(attr.Name, attr.Value);

                if (parent == null)
                    parent = newNode;
                else
                    parent.qi5iTRrEq( newNode );

                curParent = newNode;
            }
            
            foreach (XmlNode child in node.ChildNodes)
                BuildTree(child, curParent);
        }

        public static f.ParamNode LoadTree(string filename)
        {
            XmlDocument doc = new XmlDocument();
            // Resolver is cleared so external entities and DTDs are not fetched while loading.
            doc.XmlResolver = null;
            // A synthetic root collects the document element. A missing file returns this empty
            // root, not null.
            f.ParamNode root = new f.ParamNode(null, "", "");
            if (System.IO.File.Exists(filename))
            {
                doc.Load(filename);
                BuildTree(doc, root);
                if (root != null)
                    if (root.HgT3Wj9WU() == 1)
                    {
                        root.Mb29EaTdZ( 0 ).LjDCPJKRC = null;
                        root = root.Mb29EaTdZ( 0 );
                    }
                    else return null;
            }
            return root;
        }

        public static void SaveTree(string filename, f.ParamNode root)
        {
            XmlDocument xmlDoc = new XmlDocument();
            XmlDeclaration xmldecl;
            xmldecl = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", null);
            // Declaration goes first so that the saved file starts with an XML 1.0 UTF-8 header.
            xmlDoc.InsertBefore(xmldecl, xmlDoc.DocumentElement);
            WriteNode(xmlDoc , xmlDoc, root);
            xmlDoc.Save(filename);
        }

        static void WriteNode(XmlDocument xmlDoc, XmlNode parent, f.ParamNode curNode )
        {
            XmlElement curXmlNode = xmlDoc.CreateElement(curNode.kbBPtqHgm );
            // The name attribute is written only when non-empty, mirroring how loading defaults a
            // missing one to "".
            if (curNode.Cf2tMvqrE != "") 
                curXmlNode.SetAttribute("name", curNode.Cf2tMvqrE);

            foreach (string k in curNode.qOLRygmOP.Keys)
                curXmlNode.SetAttribute(k, curNode.qOLRygmOP[k]);

            parent.AppendChild(curXmlNode);
            foreach (f.ParamNode child in curNode)
                WriteNode(xmlDoc, curXmlNode, child);

        }

    }
}
