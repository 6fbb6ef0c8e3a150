// Stand-in for the BIM host's API: Autodesk.Revit.DB.Parameter, its Definition and the shared-parameter
// file, definitions and bindings; a parameter holds one value in memory.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;

namespace Autodesk.Revit.DB
{
    public enum StorageType { None, Integer, Double, String, ElementId }

    public class Parameter
    {
        private object m_value;

        /// <summary>
        /// Revit gives Parameter no public constructor, but here code can build one for any
        /// element, definition and storage type.
        /// </summary>
        public Parameter(Element element, Definition definition, StorageType storage)
        {
            Element = element;
            Definition = definition;
            StorageType = storage;
            // a shared parameter on an element has the element's own (internal) definition; it keeps the shared one's GUID
            ExternalDefinition shared = definition as ExternalDefinition;
            if (shared != null)
            {
                Shared = shared;
                Definition = new InternalDefinition(shared.Name, BuiltInParameter.INVALID) { ParameterType = shared.ParameterType, ParameterGroup = shared.ParameterGroup };
            }
        }

        /// <summary>The shared-parameter file's definition of a shared parameter, else null.</summary>
        internal ExternalDefinition Shared { get; private set; }

        public Element Element { get; private set; }
        public Definition Definition { get; private set; }
        public StorageType StorageType { get; private set; }
        public bool IsReadOnly { get; set; }
        public bool HasValue { get { return m_value != null; } }

        internal Parameter CopyFor(Element element)
        {
            Parameter p = new Parameter(element, (Definition)Shared ?? Definition, StorageType);
            p.m_value = m_value;
            p.IsReadOnly = IsReadOnly;
            return p;
        }

        internal static StorageType StorageOf(ParameterType type)
        {
            switch (type)
            {
                case ParameterType.Text: return StorageType.String;
                case ParameterType.Integer: return StorageType.Integer;
                case ParameterType.Material: return StorageType.ElementId;
                default: return StorageType.Double;
            }
        }

        internal static StorageType StorageOf(object value)
        {
            if (value is ElementId || value is Element) return StorageType.ElementId;
            if (value is int || value is bool || value is Enum) return StorageType.Integer;
            if (value is double || value is float) return StorageType.Double;
            if (value is string) return StorageType.String;
            return StorageType.None;
        }

        internal void SetValue(object value)
        {
            if (value is Element) value = ((Element)value).Id;
            else if (value is bool) value = (bool)value ? 1 : 0;
            else if (value is Enum) value = Convert.ToInt32(value);
            else if (value is float) value = (double)(float)value;
            m_value = value;
        }

        public double AsDouble() { return m_value is double ? (double)m_value : m_value is int ? (int)m_value : 0.0; }
        public int AsInteger() { return m_value is int ? (int)m_value : 0; }
        public string AsString() { return m_value as string; }
        public ElementId AsElementId() { return m_value as ElementId ?? ElementId.InvalidElementId; }

        public string AsValueString()
        {
            if (m_value == null) return null;
            // A double is written as its bare number in the current culture, with no unit
            // conversion; Revit formats it in the document's display units.
            if (m_value is double) return ((double)m_value).ToString(CultureInfo.CurrentCulture);
            if (m_value is ElementId && Element != null && Element.Document != null)
            {
                Element e = Element.Document.get_Element((ElementId)m_value);
                return e == null ? null : e.Name;
            }
            return m_value.ToString();
        }

        private bool Store(object value, StorageType storage)
        {
            if (IsReadOnly || StorageType != storage) return false;
            SetValue(value);
            MoveBeamEnd();
            return true;
        }

        /// <summary>A beam's end offset above its level, set: that end of its line goes to the level plus the offset, as the host moves it.</summary>
        private void MoveBeamEnd()
        {
            InternalDefinition d = Definition as InternalDefinition;
            LocationCurve location = Element == null ? null : Element.Location as LocationCurve;
            if (d == null || location == null || Element.Level == null || (d.BuiltInParameter != BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION && d.BuiltInParameter != BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION))
                return;
            XYZ[] ends = { location.Curve.get_EndPoint(0), location.Curve.get_EndPoint(1) };
            int end = d.BuiltInParameter == BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION ? 0 : 1;
            ends[end] = new XYZ(ends[end].X, ends[end].Y, Element.Level.Elevation + AsDouble());
            location.Curve = new Line(ends[0], ends[1], true);
        }

        public bool Set(double value) { return Store(value, StorageType.Double); }
        public bool Set(int value) { return Store(value, StorageType.Integer); }
        public bool Set(string value) { return Store(value, StorageType.String); }
        public bool Set(ElementId value) { return Store(value, StorageType.ElementId); }

        public bool SetValueString(string text)
        {
            if (IsReadOnly) return false;
            switch (StorageType)
            {
                // Text is read as a bare number in the current culture; Revit reads it in the
                // document's display units.
                case StorageType.Double:
                    double d;
                    if (!double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out d)) return false;
                    m_value = d;
                    return true;
                case StorageType.Integer:
                    int i;
                    if (!int.TryParse(text, out i)) return false;
                    m_value = i;
                    return true;
                case StorageType.String:
                    m_value = text;
                    return true;
            }
            return false;
        }
    }

    public class ParameterSet : IEnumerable
    {
        private readonly List<Parameter> m_items = new List<Parameter>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public bool Insert(Parameter p) { if (m_items.Contains(p)) return false; m_items.Add(p); return true; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
        public ParameterSetIterator ForwardIterator() { return new ParameterSetIterator(m_items); }

        public ParameterSetIterator ReverseIterator()
        {
            List<Parameter> reversed = new List<Parameter>(m_items);
            reversed.Reverse();
            return new ParameterSetIterator(reversed);
        }
    }

    public class ParameterSetIterator : ElementSetIterator
    {
        internal ParameterSetIterator(IList items) : base(items) { }
    }

    public abstract class Definition
    {
        protected Definition(string name) { Name = name; }

        public string Name { get; private set; }
        public ParameterType ParameterType { get; set; }
        public BuiltInParameterGroup ParameterGroup { get; set; }
        public bool IsReadOnly { get; set; }
    }

    public class InternalDefinition : Definition
    {
        public InternalDefinition(string name, BuiltInParameter builtIn) : base(name) { BuiltInParameter = builtIn; }
        public BuiltInParameter BuiltInParameter { get; private set; }
    }

    /// <summary>A definition of the shared-parameter file.</summary>
    public class ExternalDefinition : Definition
    {
        public ExternalDefinition(string name, ParameterType type, Guid guid) : base(name)
        {
            ParameterType = type;
            GUID = guid;
        }

        public Guid GUID { get; private set; }
    }
}
