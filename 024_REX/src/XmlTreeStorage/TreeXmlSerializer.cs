using System.IO;
using System.Xml;

using ComponentTree;

namespace XmlTreeStorage
{
	internal class TreeXmlSerializer
	{
		public TreeXmlSerializer()
		{
		}

		static TreeXmlSerializer()
		{
		}

		/// <summary>
		/// Load the data tree from a specific file
		/// </summary>
		/// <param name="data_file_name"></param>
		/// <returns>The paramater tree of the connection</returns>
		public static TreeNode Load(string data_file_name)
		{
			XmlDocument workDoc = new XmlDocument();
			// No resolver, so DTDs and external entities in the loaded file are not fetched.
			workDoc.XmlResolver = null;
			// create an empty tree with dummy root
			TreeNode RootNode = new TreeNode(null, "", "");

			if (File.Exists(data_file_name))
			{
				workDoc.Load(data_file_name);
				ReadNode(workDoc, RootNode);

				// An XML file with zero or several top-level elements yields null; a missing file
				// returns the empty dummy root, not null.
				if (RootNode != null)
				{
					// if the first level node has one child -> cut the dummy root out
					if (RootNode.ChildCount() == 1)
					{
						// Detaching the parent makes the single real element the root of the
						// returned tree.
						RootNode.GetChildAt(0).Parent = null;
						RootNode = RootNode.GetChildAt(0);
					}
					else
						RootNode = null;
				}
			}

			return RootNode;
		}

		#region private members

		/// <summary>
		/// Recursive method. Runs recursively through the nodelist of the recieved 
		/// parent xml node, fills the parent parameter object with the values of the 
		/// xml nodes
		/// </summary>
		/// <param name="xmlParentNode">The parent</param>
		/// <param name="parentGroup">Parameters tree parent node</param>
		private static void ReadNode(XmlNode xmlParentNode, TreeNode parentGroup)
		{
			#region init self
			TreeNode thisNode = parentGroup;

			// Only elements create tree nodes; text, comments and other nodes pass their children
			// to the current parent.
			if (xmlParentNode.NodeType == XmlNodeType.Element)
			{
				string objType = xmlParentNode.Name;
				// Find the object name
				XmlNode nameNode = xmlParentNode.Attributes.GetNamedItem("name");
				string objName = "";
				if (nameNode != null)
					objName = nameNode.Value.ToString();

				TreeNode group = new TreeNode(parentGroup, objType, objName);
				// write the xml into the parameter object
				// this is the mapping between the xml and the parameter object
				foreach (XmlAttribute aNode in xmlParentNode.Attributes)
				{
					// The "name" attribute becomes the node name, all other attributes are stored
					// as-is.
					if (aNode.Name != "name")
						group.AddAttribute(aNode.Name, aNode.Value);
				}

				if (parentGroup == null)
					parentGroup = group;
				else
					parentGroup.AddChild(group);

				thisNode = group;
			}

			// as long as we have xml children node run recursively
			foreach (XmlNode node in xmlParentNode.ChildNodes)
			{
				ReadNode(node, thisNode);
			}
			#endregion
		}
		#endregion

		#region Save data
		public static void Save(string data_file_name, TreeNode dataNode)
		{
			XmlDocument tempDoc = new XmlDocument();

			XmlDeclaration xmldecl;
			xmldecl = tempDoc.CreateXmlDeclaration("1.0", "utf-8", 
				null);
			// The declaration goes first; DocumentElement is still null here, so it is inserted as
			// the only child.
			tempDoc.InsertBefore(xmldecl, tempDoc.DocumentElement);

			WriteNode(tempDoc, tempDoc, dataNode);

			tempDoc.Save(data_file_name);
		}

		/// <summary>
		/// This routine saves the given datatree into xml file
		/// </summary>
		/// <param name="parentXmlDoc">XML structure</param>
		/// <param name="nodeParent">XML Attachment point</param>
		/// <param name="thisNode">The data object</param>
		private static void WriteNode(XmlDocument parentXmlDoc, XmlNode nodeParent, TreeNode thisNode)
		{
			XmlElement created_node;

			// creating the no for the parameters
			// each node save its own parameters
			created_node = parentXmlDoc.CreateElement(thisNode.Level);

			// set the name only if it exists in the param tree
			if (thisNode.Name != "")
				created_node.SetAttribute("name", thisNode.Name);

			foreach(string key in thisNode.attributes.Keys)
			{
				created_node.SetAttribute(key, thisNode.attributes[key]);
			}

			nodeParent.AppendChild(created_node);

			// going recursively
			foreach (TreeNode group in thisNode)
			{
				WriteNode(parentXmlDoc, created_node, group);
			}

		}
		#endregion
	}
}
