/*
 * Keeps a tree of named nodes. Each node holds its children in a dictionary keyed by child name
 * and its own string attributes in a second dictionary. Child names are unique within a parent:
 * AddChild ignores a second child whose name is taken, and RenameChild re-keys the dictionary so
 * Name and key stay equal. Enumeration, GetChildAt and the int indexer all walk the children's
 * Values in dictionary order, so positional access is a linear scan. Parent is a plain field set
 * apart from the parent's children, so a node can point at a parent that does not list it.
 */
namespace ComponentTree {
    using System;
    using System.Collections;
    using System.Collections.Generic;

    class TreeNode : IEnumerable<TreeNode>, IEnumerable
    {
        /// <summary>
        /// RemoveChild, ClearChildren and ClearAll do not reset this link on the nodes they drop.
        /// </summary>
        public TreeNode Parent;

        /// <summary>
        /// Keyed by each child's Name at the time it was added; RenameChild is the only method here
        /// that changes a key.
        /// </summary>
        Dictionary<string, TreeNode> children;

        public string Name;

        public string Level;

        /// <summary>
        /// Values are strings, though GetAttribute returns them typed as object.
        /// </summary>
        public Dictionary<string, string> attributes;
        public object Tag;

        /// <summary>
        /// Sets Parent but does not register the node with that parent; the four-argument overload
        /// or AddChild does that.
        /// </summary>
        public TreeNode(TreeNode in_parent, string in_level, string in_name)
        {
            this.Parent = in_parent;
            this.children = new Dictionary<string, TreeNode>();
            this.Name = in_name;
            this.Level = in_level;
            this.attributes = new Dictionary<string, string>();
            return;
        }

        public TreeNode(TreeNode in_parent, string in_level, string in_name, bool in_add2Parent)
        {
            this.Parent = in_parent;
            this.children = new Dictionary<string, TreeNode>();
            this.Name = in_name;
            this.Level = in_level;
            this.attributes = new Dictionary<string, string>();
            // A null parent gives a root. A duplicate name leaves this node with a Parent that
            // does not contain it, because AddChild skips taken names.
            if (in_add2Parent && in_parent != null)
            {
                in_parent.AddChild(this);
            }
            return;
        }

        public TreeNode GetChildAt(int index)
        {
            var position = 0;
            // An index at or above the child count returns null at once, so with three children
            // index 3 never enumerates. A negative index passes this check but is never matched in
            // the loop, so it also yields null.
            if (this.children.Count <= index)
            {
                return null;
            }
            foreach (var child in this)
            {
                if (index == position)
                {
                    return child;
                }
                position += 1;
            }
            return null;
        }

        public TreeNode GetChild(string name)
        {
            TreeNode child = null;
            if (this.children.TryGetValue(name, out child))
            {
                return child;
            }
            return null;
        }

        public TreeNode FindChildByAttribute(string attributeName, string attributeValue)
        {
            foreach (var child in this.children.Values)
            {
                // Matches by string equality of the stored value and skips children that lack the
                // attribute; the first match in dictionary order wins.
                var value = child.GetAttribute(attributeName);
                if (value != null && value.ToString() == attributeValue)
                {
                    return child;
                }
            }
            return null;
        }

        public void AddChild(TreeNode child)
        {
            // A second child with the same name is dropped silently and the caller gets no signal.
            if (!this.children.ContainsKey(child.Name))
            {
                this.children.Add(child.Name, child);
            }
            return;
        }

        public void AddAttribute(string name, string value)
        {
            // Dictionary.Add throws ArgumentException when the name is already present, so this
            // method cannot overwrite an attribute.
            this.attributes.Add(name, value);
            return;
        }

        public object GetAttribute(string name)
        {
            string value = null;
            if (this.attributes.TryGetValue(name, out value))
            {
                return value;
            }
            return null;
        }

        public void RemoveChild(string name)
        {
            this.children.Remove(name);
            return;
        }

        public void ClearChildren()
        {
            this.children.Clear();
            return;
        }

        public void ClearAll()
        {
            this.children.Clear();
            this.attributes.Clear();
            return;
        }

        public int GetDepth()
        {
            // Recurses up the Parent chain: a root is 0, its child 1, a grandchild 2.
            return this.Parent == null ? 0 : this.Parent.GetDepth() + 1;
        }

        public TreeNode this[int index]
        {
            get
            {
                // Starts at -1 so the first MoveNext brings it to 0. The position > index return
                // fires only for a negative index, so index -1 returns null at the first child.
                // Any exception during the walk is caught and also yields null.
                var position = -1;
                var enumerator = this.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        position = position + 1;
                        if (position > index)
                        {
                            return null;
                        }
                        if (position == index)
                        {
                            return enumerator.Current as TreeNode;
                        }
                    }
                }
                catch
                {
                }
                return null;
            }
        }

        public int ChildCount()
        {
            return this.children.Count;
        }

        public virtual string GetName()
        {
            return this.Name;
        }

        public bool RenameChild(string oldName, string newName)
        {
            // Fails with no change when newName is already in use, which includes newName equal to
            // oldName, or when oldName is absent.
            if (this.children.ContainsKey(newName) || !this.children.ContainsKey(oldName))
            {
                return false;
            }
            var child = this.children[oldName];
            this.children.Remove(oldName);
            child.Name = newName;
            this.children.Add(newName, child);
            return true;
        }

        public bool Rename(string newName)
        {
            // A node with a parent is renamed through that parent so the dictionary key follows
            // the new name; this looks the node up by its current Name.
            if (this.Parent != null)
            {
                return this.Parent.RenameChild(this.Name, newName);
            }
            this.Name = newName;
            return true;
        }

        public IEnumerator<TreeNode> GetEnumerator()
        {
            return this.children.Values.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return this.children.Values.GetEnumerator();
        }
    }
}
