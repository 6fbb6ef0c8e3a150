// Stand-in for the BIM host's API: the document settings, categories, and the shared-parameter file with
// its groups, definitions and the bindings of parameters to categories.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public class Settings
    {
        private readonly Document m_document;

        internal Settings(Document document)
        {
            m_document = document;
            Categories = new Categories();
            Materials = new Materials(document);
        }

        public Categories Categories { get; private set; }
        public Materials Materials { get; private set; }
    }

    public class Categories : IEnumerable
    {
        private readonly Dictionary<BuiltInCategory, Category> m_items = new Dictionary<BuiltInCategory, Category>();

        public Category get_Item(BuiltInCategory category)
        {
            Category c;
            if (!m_items.TryGetValue(category, out c))
            {
                // A category is made on first request and named after its enum member; in Revit
                // the categories already exist and carry display names.
                c = new Category(category, category.ToString());
                m_items[category] = c;
            }
            return c;
        }

        [System.Runtime.CompilerServices.IndexerName("Items")]
        public Category this[BuiltInCategory category] { get { return get_Item(category); } }

        /// <summary>Every category the host knows.</summary>
        public IEnumerator GetEnumerator()
        {
            foreach (BuiltInCategory category in Enum.GetValues(typeof(BuiltInCategory)))
                if (category != BuiltInCategory.INVALID) get_Item(category);
            return new List<Category>(m_items.Values).GetEnumerator();
        }
    }

    public class CategorySet : IEnumerable
    {
        private readonly List<Category> m_items = new List<Category>();

        public int Size { get { return m_items.Count; } }
        public bool Insert(Category category) { if (m_items.Contains(category)) return false; m_items.Add(category); return true; }
        public bool Contains(Category category) { return m_items.Contains(category); }
        public void Clear() { m_items.Clear(); }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public abstract class Binding
    {
    }

    public abstract class ElementBinding : Binding
    {
        protected ElementBinding(CategorySet categories) { Categories = categories; }
        public CategorySet Categories { get; set; }
    }

    public class InstanceBinding : ElementBinding
    {
        public InstanceBinding(CategorySet categories) : base(categories) { }
    }

    public class BindingMap : IEnumerable
    {
        private readonly Dictionary<Definition, Binding> m_items = new Dictionary<Definition, Binding>();

        public bool Insert(Definition key, Binding binding)
        {
            if (m_items.ContainsKey(key)) return false;
            m_items[key] = binding;
            return true;
        }

        public bool Contains(Definition key) { return m_items.ContainsKey(key); }
        public bool Remove(Definition key) { return m_items.Remove(key); }

        /// <summary>The definitions bound to the category of an element: instance bindings for instances, type bindings for types.</summary>
        internal IEnumerable<Definition> DefinitionsBoundTo(Element element)
        {
            if (element.Category == null) yield break;
            foreach (KeyValuePair<Definition, Binding> kv in m_items)
            {
                ElementBinding b = kv.Value as ElementBinding;
                if (b == null || b.Categories == null || (element is ElementType) == (b is InstanceBinding)) continue;
                foreach (Category c in b.Categories)
                    if (c.Id.IntegerValue == element.Category.Id.IntegerValue) { yield return kv.Key; break; }
            }
        }
        public int Size { get { return m_items.Count; } }
        public Binding get_Item(Definition key) { Binding b; return m_items.TryGetValue(key, out b) ? b : null; }

        /// <summary>Walks the bindings; the iterator's Key is the definition.</summary>
        public DefinitionBindingMapIterator ForwardIterator() { return new DefinitionBindingMapIterator(m_items); }

        public IEnumerator GetEnumerator() { return m_items.Values.GetEnumerator(); }
    }

    public class DefinitionBindingMapIterator : IEnumerator
    {
        private readonly List<KeyValuePair<Definition, Binding>> m_items;
        private int m_index = -1;

        internal DefinitionBindingMapIterator(IDictionary<Definition, Binding> items) { m_items = new List<KeyValuePair<Definition, Binding>>(items); }

        public Definition Key { get { return m_items[m_index].Key; } }
        public object Current { get { return m_items[m_index].Value; } }
        public bool MoveNext() { return ++m_index < m_items.Count; }
        public void Reset() { m_index = -1; }
    }

    public class DefinitionFile
    {
        internal DefinitionFile(string filename)
        {
            Filename = filename;
            Groups = new DefinitionGroups();
        }

        public string Filename { get; private set; }
        public DefinitionGroups Groups { get; private set; }

        /// <summary>
        /// The groups and definitions the file on disk holds: tab-separated lines "GROUP id name" and
        /// "PARAM guid name datatype datacategory groupid visible" (other lines are headers or comments).
        /// </summary>
        internal void Read()
        {
            Dictionary<string, DefinitionGroup> groups = new Dictionary<string, DefinitionGroup>();
            foreach (string line in System.IO.File.ReadAllLines(Filename))
            {
                string[] f = line.Split('\t');
                if (f[0] == "GROUP" && f.Length > 2)
                    groups[f[1]] = Groups.Create(f[2]);
                else if (f[0] == "PARAM" && f.Length > 5 && groups.ContainsKey(f[5]))
                    groups[f[5]].Definitions.Add(new ExternalDefinition(f[2], TypeOf(f[3]), new Guid(f[1])));
            }
        }

        private static ParameterType TypeOf(string dataType)
        {
            switch (dataType)
            {
                case "TEXT": return ParameterType.Text;
                case "INTEGER": return ParameterType.Integer;
                case "NUMBER": return ParameterType.Number;
                case "LENGTH": return ParameterType.Length;
                case "ANGLE": return ParameterType.Angle;
                case "MATERIAL": return ParameterType.Material;
            }
            // Only six data types are recognised here, and any other, such as YESNO or AREA, gives
            // Invalid, where Revit maps it to its own parameter type.
            return ParameterType.Invalid;
        }
    }

    public class DefinitionGroups : IEnumerable
    {
        private readonly List<DefinitionGroup> m_items = new List<DefinitionGroup>();

        public DefinitionGroup get_Item(string name)
        {
            foreach (DefinitionGroup g in m_items) if (g.Name == name) return g;
            return null;
        }

        public DefinitionGroup Create(string name)
        {
            DefinitionGroup g = new DefinitionGroup(name);
            m_items.Add(g);
            return g;
        }

        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class DefinitionGroup
    {
        internal DefinitionGroup(string name)
        {
            Name = name;
            Definitions = new Definitions();
        }

        public string Name { get; private set; }
        public Definitions Definitions { get; private set; }
    }

    public class Definitions : IEnumerable
    {
        private readonly List<Definition> m_items = new List<Definition>();
        internal Definitions() { }

        public Definition get_Item(string name)
        {
            foreach (Definition d in m_items) if (d.Name == name) return d;
            return null;
        }

        public int Size { get { return m_items.Count; } }

        public Definition Create(string name, ParameterType type)
        {
            // The new definition lives only in memory with a fresh GUID; Revit also writes it to
            // the shared-parameter file on disk.
            ExternalDefinition d = new ExternalDefinition(name, type, Guid.NewGuid());
            m_items.Add(d);
            return d;
        }

        internal void Add(ExternalDefinition definition) { m_items.Add(definition); }

        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }
}
