// Stand-in for the BIM host's API: Autodesk.Revit.DB.Element and its id, category, location and
// parameters, held in memory by the Document that owns the element.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public partial class Element
    {
        private List<Parameter> m_parameters = new List<Parameter>();

        public Element() { UniqueId = Guid.NewGuid().ToString(); }

        /// <summary>The document that holds the element (set by Document.AddElement).</summary>
        public Document Document { get; internal set; }

        /// <summary>The element id (given by Document.AddElement).</summary>
        public ElementId Id { get; internal set; }

        public string UniqueId { get; set; }

        public virtual string Name { get; set; }

        public Category Category { get; set; }

        public Location Location { get; set; }

        public Level Level { get; set; }

        /// <summary>The element's type (a FamilySymbol, WallType, FloorType ...), or null.</summary>
        public ElementType ObjectType { get; set; }

        public ElementId GetTypeId() { return ObjectType == null ? ElementId.InvalidElementId : ObjectType.Id; }

        public ParameterSet Parameters
        {
            get
            {
                if (Document != null)
                    foreach (Definition d in Document.ParameterBindings.DefinitionsBoundTo(this)) get_Parameter(d);
                ParameterSet set = new ParameterSet();
                foreach (Parameter p in m_parameters) set.Insert(p);
                return set;
            }
        }

        /// <summary>
        /// The parameter that a binding of the document gives the element (a shared or project parameter
        /// bound to its category), made on first use with no value; null where no binding gives it.
        /// </summary>
        private Autodesk.Revit.DB.Parameter BoundParameter(Func<Definition, bool> match)
        {
            if (Document == null) return null;
            foreach (Definition d in Document.ParameterBindings.DefinitionsBoundTo(this))
            {
                if (!match(d)) continue;
                Autodesk.Revit.DB.Parameter p = new Autodesk.Revit.DB.Parameter(this, d, Autodesk.Revit.DB.Parameter.StorageOf(d.ParameterType));
                m_parameters.Add(p);
                return p;
            }
            return null;
        }

        /// <summary>Adds a parameter, or sets its value where the element has it already.</summary>
        public Parameter AddParameter(BuiltInParameter builtIn, object value)
        {
            Parameter p = get_Parameter(builtIn);
            if (p == null)
            {
                p = new Autodesk.Revit.DB.Parameter(this, new InternalDefinition(builtIn.ToString(), builtIn), Autodesk.Revit.DB.Parameter.StorageOf(value));
                m_parameters.Add(p);
            }
            p.SetValue(value);
            return p;
        }

        /// <summary>Adds a parameter by name, or sets its value where the element has it already.</summary>
        public Parameter AddParameter(string name, object value)
        {
            Parameter p = get_Parameter(name);
            if (p == null)
            {
                p = new Autodesk.Revit.DB.Parameter(this, new InternalDefinition(name, BuiltInParameter.INVALID), Autodesk.Revit.DB.Parameter.StorageOf(value));
                m_parameters.Add(p);
            }
            p.SetValue(value);
            return p;
        }

        /// <summary>Adds a parameter under a definition (shared or project parameter bound to the element).</summary>
        public Parameter AddParameter(Definition definition, StorageType storage)
        {
            Parameter p = get_Parameter(definition);
            if (p == null)
            {
                p = new Autodesk.Revit.DB.Parameter(this, definition, storage);
                m_parameters.Add(p);
            }
            return p;
        }

        internal void CopyParametersFrom(Element source)
        {
            m_parameters = new List<Autodesk.Revit.DB.Parameter>();
            foreach (Autodesk.Revit.DB.Parameter p in source.m_parameters) m_parameters.Add(p.CopyFor(this));
        }

        public Parameter get_Parameter(BuiltInParameter builtIn)
        {
            foreach (Parameter p in m_parameters)
            {
                InternalDefinition d = p.Definition as InternalDefinition;
                if (d != null && d.BuiltInParameter == builtIn && builtIn != BuiltInParameter.INVALID) return p;
            }
            return null;
        }

        public Parameter get_Parameter(string name)
        {
            foreach (Parameter p in m_parameters)
                if (p.Definition.Name == name) return p;
            return BoundParameter(d => d.Name == name);
        }

        public Parameter get_Parameter(Definition definition)
        {
            if (definition == null) return null;
            foreach (Parameter p in m_parameters)
                if (ReferenceEquals(p.Definition, definition) || ReferenceEquals(p.Shared, definition)) return p;
            foreach (Parameter p in m_parameters)
                if (p.Definition.Name == definition.Name) return p;
            return BoundParameter(d => ReferenceEquals(d, definition));
        }

        public Parameter get_Parameter(Guid guid)
        {
            foreach (Parameter p in m_parameters)
            {
                if (p.Shared != null && p.Shared.GUID == guid) return p;
            }
            return BoundParameter(d => d is ExternalDefinition && ((ExternalDefinition)d).GUID == guid);
        }

        /// <summary>The element's geometry, built from its location and section parameters (see ElementGeometry).</summary>
        public GeometryElement get_Geometry(Options options) { return ElementGeometry.GeometryOf(this); }

        public GeometryElement Geometry(Options options) { return get_Geometry(options); }

        /// <summary>For callers that use the indexed-property form.</summary>
        public Autodesk.Revit.DB.Parameter Parameter(BuiltInParameter builtIn) { return get_Parameter(builtIn); }

        public Autodesk.Revit.DB.Parameter Parameter(string name) { return get_Parameter(name); }

        public Autodesk.Revit.DB.Parameter Parameter(Definition definition) { return get_Parameter(definition); }

        public Autodesk.Revit.DB.Parameter Parameter(Guid guid) { return get_Parameter(guid); }

        /// <summary>The analytical model the model gives the element; where it gives none, one is computed (see ElementGeometry).</summary>
        public Autodesk.Revit.DB.Structure.AnalyticalModel AnalyticalModel { get; set; }

        public Autodesk.Revit.DB.Structure.AnalyticalModel GetAnalyticalModel() { return AnalyticalModel ?? ElementGeometry.AnalyticalModelOf(this); }

        public void Dispose() { }

        public override string ToString() { return GetType().Name + " " + Id + " " + Name; }
    }

    /// <summary>The type of an element: FamilySymbol, WallType, FloorType ...</summary>
    public class ElementType : Element
    {
        /// <summary>A copy of the type under a new name, added to the same document.</summary>
        public ElementType Duplicate(string name)
        {
            ElementType copy = (ElementType)MemberwiseClone();
            copy.Document = null;
            copy.Id = null;
            copy.UniqueId = Guid.NewGuid().ToString();
            copy.CopyParametersFrom(this);
            copy.CopyStateFrom(this);
            copy.Name = name;
            FamilySymbol symbol = copy as FamilySymbol;
            if (symbol != null && symbol.Family != null) symbol.Family.Symbols.Insert(symbol);
            return Document == null ? copy : Document.AddElement(copy);
        }

        /// <summary>Gives a duplicate its own copy of the state the type holds besides its parameters.</summary>
        internal virtual void CopyStateFrom(ElementType source) { }
    }

    public class Category
    {
        public Category(BuiltInCategory builtIn, string name)
        {
            Id = new ElementId((int)builtIn);
            Name = name;
            AllowsBoundParameters = true;
        }

        public ElementId Id { get; private set; }
        public string Name { get; set; }
        public Material Material { get; set; }
        public Category Parent { get; set; }
        public bool AllowsBoundParameters { get; set; }

        public bool get_AllowsVisibilityControl(View view) { return true; }
    }

    public abstract class Location
    {
        public abstract bool Move(XYZ translation);

        public abstract bool Rotate(Line axis, double angle);
    }

    public class LocationPoint : Location
    {
        public LocationPoint(XYZ point) { Point = point; }

        public XYZ Point { get; set; }

        /// <summary>The angle about the Z axis, in radians.</summary>
        public double Rotation { get; set; }

        public override bool Move(XYZ translation)
        {
            Point = Point + translation;
            return true;
        }

        public override bool Rotate(Line axis, double angle)
        {
            Transform t = Transform.get_Rotation(axis.get_EndPoint(0), axis.get_EndPoint(1) - axis.get_EndPoint(0), angle);
            Point = t.OfPoint(Point);
            if (Math.Abs(Math.Abs(axis.Direction.Z) - 1) < 1e-9) Rotation += axis.Direction.Z * angle;
            return true;
        }
    }

    public class LocationCurve : Location
    {
        public LocationCurve(Curve curve) { Curve = curve; }

        public Curve Curve { get; set; }

        public bool IsReadOnly { get; set; }

        public override bool Move(XYZ translation)
        {
            Curve = Curve.CreateTransformed(Transform.get_Translation(translation));
            return true;
        }

        public override bool Rotate(Line axis, double angle)
        {
            Curve = Curve.CreateTransformed(Transform.get_Rotation(axis.get_EndPoint(0), axis.get_EndPoint(1) - axis.get_EndPoint(0), angle));
            return true;
        }
    }

    /// <summary>A set of elements (the selection, the elements of a command).</summary>
    public class ElementSet : IEnumerable
    {
        private readonly List<Element> m_items = new List<Element>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }

        public bool Insert(Element element)
        {
            if (element == null || m_items.Contains(element)) return false;
            m_items.Add(element);
            return true;
        }

        public bool Add(Element element) { return Insert(element); }
        public bool Erase(Element element) { return m_items.Remove(element); }
        public bool Contains(Element element) { return m_items.Contains(element); }
        public void Clear() { m_items.Clear(); }
        public void Dispose() { }

        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
        public ElementSetIterator ForwardIterator() { return new ElementSetIterator(m_items); }
    }

    /// <summary>An ordered list of elements.</summary>
    public class ElementArray : IEnumerable
    {
        private readonly List<Element> m_items = new List<Element>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public void Append(Element element) { m_items.Add(element); }
        public Element get_Item(int index) { return m_items[index]; }
        public Element Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class ElementSetIterator : IEnumerator
    {

        private readonly IList m_items;
        private int m_index = -1;

        internal ElementSetIterator(IList items) { m_items = items; }

        public object Current { get { return m_items[m_index]; } }
        public bool MoveNext() { return ++m_index < m_items.Count; }
        public void Reset() { m_index = -1; }
    }
}
