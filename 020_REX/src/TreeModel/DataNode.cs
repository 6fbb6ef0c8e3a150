/*
 * Holds a named tree of nodes, each with a string attribute map, an optional tag and children
 * keyed by their names. Lookup by name goes through the dictionary. Lookup by position walks the
 * dictionary's value enumeration, which is also what enumerating a node yields. Renames go through
 * the parent so the dictionary key stays equal to the child's Name.
 */
namespace TreeModel
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Reflection;
	
	[DefaultMember("Item")]
	internal class DataNode : IEnumerable<DataNode>, IEnumerable
	{
		public DataNode Parent;

		private Dictionary<string, DataNode> children;

		public string Name;

		public string Level;

		public Dictionary<string, string> Attributes;

		public object Tag;

		/// <summary>
		/// Sets Parent but does not register the node with it; use the other constructor or
		/// AddChild for that.
		/// </summary>
		public DataNode(DataNode in_parent, string in_level, string in_name)
		{
			this.Parent = in_parent;
			this.children = new Dictionary<string, DataNode>();
			this.Name = in_name;
			this.Level = in_level;
			this.Attributes = new Dictionary<string, string>();
		}

		public DataNode(DataNode in_parent, string in_level, string in_name, bool in_add2Parent)
		{
			this.Parent = in_parent;
			this.children = new Dictionary<string, DataNode>();
			this.Name = in_name;
			this.Level = in_level;
			this.Attributes = new Dictionary<string, string>();
			// A null parent marks a root, so nothing is registered.
			if (!in_add2Parent || in_parent == null)
			{
				return;
			}
			in_parent.AddChild(this);
		}

		/// <summary>
		/// Positions follow the dictionary's enumeration order. An index at or past the count
		/// returns null, and a negative index never matches, so it also returns null.
		/// </summary>
		public DataNode ChildAt(int index)
		{
			int num = 0;
			if (this.children.Count <= index)
			{
				return null;
			}
			foreach (DataNode value in this)
			{
				if (index != num)
				{
					num++;
				}
				else
				{
					return value;
				}
			}
			return null;
		}

		public DataNode GetChild(string name)
		{
			DataNode item;
			if (this.children.TryGetValue(name, out item))
			{
				return item;
			}
			return null;
		}

		public DataNode FindChildByAttribute(string key, string value)
		{
			foreach (DataNode child in this.children.Values)
			{
				object obj = child.GetAttribute(key);
				if (obj == null || obj.ToString() != value)
				{
					continue;
				}
				return child;
			}
			return null;
		}

		/// <summary>
		/// A child whose name is already taken is ignored and the first one is kept. child.Parent
		/// is not changed here.
		/// </summary>
		public void AddChild(DataNode child)
		{
			if (this.children.ContainsKey(child.Name))
			{
				return;
			}
			this.children.Add(child.Name, child);
		}

		public void AddAttribute(string key, string value)
		{
			// Dictionary.Add throws ArgumentException on a duplicate key.
			this.Attributes.Add(key, value);
		}

		public object GetAttribute(string key)
		{
			string item;
			if (this.Attributes.TryGetValue(key, out item))
			{
				return item;
			}
			return null;
		}

		public void RemoveChild(string name)
		{
			this.children.Remove(name);
		}

		public void ClearChildren()
		{
			this.children.Clear();
		}

		public void ClearAll()
		{
			this.children.Clear();
			this.Attributes.Clear();
		}

		/// <summary>
		/// Counts parent links up to the root by recursion: a root is 0 and its child is 1.
		/// </summary>
		public int GetDepth()
		{
			int num;
			if (this.Parent == null)
			{
				return 0;
			}
			else
			{
				DataNode parent = this.Parent;
				num = parent.GetDepth() + 1;
				return num;
			}
		}

		/// <summary>
		/// Gives the same node as ChildAt for a valid index. Any exception during enumeration is
		/// swallowed and null is returned.
		/// </summary>
		public DataNode GetEnumeratedChild(int index)
		{
			int num = -1;
			try
			{
				IEnumerator enumerator = this.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						num++;
						if (num <= index)
						{
							if (num == index)
							{
								return enumerator.Current as DataNode;
							}
						}
						else
						{
							return null;
						}
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					if (disposable != null)
					{
						disposable.Dispose();
					}
				}
			}
			catch
			{
			}
			return null;
		}

		public int GetChildCount()
		{
			return this.children.Count;
		}

		public virtual string GetName()
		{
			return this.Name;
		}

		public bool RenameChild(string oldName, string newName)
		{
			// Fails without changes when oldName is absent or newName is taken, so sibling names
			// stay unique.
			if (!this.children.ContainsKey(oldName) || this.children.ContainsKey(newName))
			{
				return false;
			}
			DataNode item = this.children[oldName];
			this.children.Remove(oldName);
			item.Name = newName;
			this.children.Add(newName, item);
			return true;
		}

		public bool Rename(string newName)
		{
			// A node with a parent is renamed only through that parent, so its key and Name change
			// together.
			if (this.Parent != null)
			{
				return this.Parent.RenameChild(this.Name, newName);
			}
			else
			{
				this.Name = newName;
				return true;
			}
		}

		public IEnumerator<DataNode> GetEnumerator()
		{
			return this.children.Values.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.children.Values.GetEnumerator();
		}
	}
}
