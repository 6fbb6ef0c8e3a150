// Stand-in for the BIM host's API: families, their types (FamilySymbol) and instances (FamilyInstance),
// and the family document's FamilyManager and FamilyParameter.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Imitates the host's family classes as plain in-memory objects: a FamilyManager keeps a list
    /// of parameters and a set of types, each type holds a value per parameter, and NewType makes
    /// the new type current, after which Set and RenameCurrentType write to it. Several properties
    /// that the host exposes read-only, such as FamilySymbol.Family,
    /// FamilyInstance.FacingOrientation, FamilyInstance.IsSlantedColumn and
    /// FamilyInstance.StructuralMaterialType, have setters here.
    /// </summary>
    public class Family : Element
    {
        private readonly FamilySymbolSet m_symbols = new FamilySymbolSet();

        public FamilySymbolSet Symbols { get { return m_symbols; } }

        /// <summary>The family document the family was loaded from, or null.</summary>
        public Document FamilyDocument { get; set; }

        public bool IsInPlace { get; set; }
        public bool IsConceptualMassFamily { get; set; }
        public bool IsCurtainPanelFamily { get; set; }
        public double CurtainPanelHorizontalSpacing { get; set; }
        public double CurtainPanelVerticalSpacing { get; set; }
        public string CurtainPanelTilePattern { get; set; }
    }

    public class FamilySymbol : ElementType
    {
        private Family m_family;

        public Family Family
        {
            get { return m_family; }
            // The host gives a symbol's Family read-only. In this stub, setting it also inserts
            // the symbol into that family's Symbols set, so the set follows each assignment.
            set
            {
                m_family = value;
                if (value != null) value.Symbols.Insert(this);
            }
        }
    }

    public class FamilySymbolSet : IEnumerable
    {
        private readonly List<FamilySymbol> m_items = new List<FamilySymbol>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public bool Insert(FamilySymbol symbol) { if (m_items.Contains(symbol)) return false; m_items.Add(symbol); return true; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
        public FamilySymbolSetIterator ForwardIterator() { return new FamilySymbolSetIterator(m_items); }
    }

    public class FamilySymbolSetIterator : ElementSetIterator
    {
        internal FamilySymbolSetIterator(IList items) : base(items) { }
    }

    public class FamilyInstance : Element
    {
        /// <summary>The instance's name: the name of its type, as the host names an instance, unless a name was given to the instance.</summary>
        public override string Name
        {
            get { return base.Name ?? (Symbol == null ? null : Symbol.Name); }
            set { base.Name = value; }
        }

        public FamilySymbol Symbol
        {
            get { return ObjectType as FamilySymbol; }
            set { ObjectType = value; }
        }

        public Element Host { get; set; }

        public StructuralType StructuralType { get; set; }

        public StructuralInstanceUsage StructuralUsage { get; set; }

        private StructuralMaterialType structuralMaterialType;

        /// <summary>The structural material of the instance: as set, else the one its family states (FAMILY_STRUCT_MATERIAL_TYPE).</summary>
        public StructuralMaterialType StructuralMaterialType
        {
            get
            {
                Parameter kind = structuralMaterialType != StructuralMaterialType.Undefined || Symbol == null || Symbol.Family == null ? null : Symbol.Family.get_Parameter(BuiltInParameter.FAMILY_STRUCT_MATERIAL_TYPE);
                return kind != null ? (StructuralMaterialType)kind.AsInteger() : structuralMaterialType;
            }
            set { structuralMaterialType = value; }
        }

        public bool IsSlantedColumn { get; set; }

        public bool Mirrored { get; set; }

        /// <summary>The direction the instance faces (its local Y).</summary>
        public XYZ FacingOrientation { get; set; }

        /// <summary>The instance that holds this one as a sub-component, or null.</summary>
        public Element SuperComponent { get; set; }
    }

    public interface IFamilyLoadOptions
    {
        bool OnFamilyFound(bool familyInUse, ref bool overwriteParameterValues);
        bool OnSharedFamilyFound(Family sharedFamily, bool familyInUse, ref FamilySource source, ref bool overwriteParameterValues);
    }

    public enum FamilySource { Family, Project }

    public class FamilyParameter
    {
        internal FamilyParameter(Definition definition, bool isInstance, StorageType storage)
        {
            Definition = definition;
            IsInstance = isInstance;
            StorageType = storage;
            AssociatedParameters = new List<Parameter>();
        }

        public Definition Definition { get; private set; }
        public bool IsInstance { get; private set; }
        public StorageType StorageType { get; private set; }
        public bool IsReadOnly { get; set; }
        public string Formula { get; set; }
        public bool IsDeterminedByFormula { get { return !string.IsNullOrEmpty(Formula); } }

        /// <summary>The element parameters of the family document driven by this parameter.</summary>
        internal IList<Parameter> AssociatedParameters { get; private set; }
    }

    internal class FamilyParameterDefinition : Definition
    {
        public FamilyParameterDefinition(string name, ParameterType type, BuiltInParameterGroup group) : base(name)
        {
            ParameterType = type;
            ParameterGroup = group;
        }
    }

    /// <summary>A type of a family document: a value per family parameter.</summary>
    public class FamilyType
    {
        private readonly Dictionary<FamilyParameter, object> m_values = new Dictionary<FamilyParameter, object>();

        internal FamilyType(string name) { Name = name; }

        public string Name { get; internal set; }

        internal object Value(FamilyParameter p) { object v; return m_values.TryGetValue(p, out v) ? v : null; }
        internal void SetValue(FamilyParameter p, object v) { m_values[p] = v; }

        public bool HasValue(FamilyParameter p) { return m_values.ContainsKey(p); }
        public double? AsDouble(FamilyParameter p) { object v = Value(p); return v is double ? (double?)v : null; }
        public int? AsInteger(FamilyParameter p) { object v = Value(p); return v is int ? (int?)v : null; }
        public string AsString(FamilyParameter p) { return Value(p) as string; }
        public ElementId AsElementId(FamilyParameter p) { return Value(p) as ElementId; }
    }

    public class FamilyTypeSet : IEnumerable
    {
        private readonly List<FamilyType> m_items = new List<FamilyType>();

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        internal void Insert(FamilyType type) { m_items.Add(type); }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>The parameters and types of a family document.</summary>
    public class FamilyManager
    {
        private readonly Document m_document;
        private readonly List<FamilyParameter> m_parameters = new List<FamilyParameter>();
        private readonly FamilyTypeSet m_types = new FamilyTypeSet();

        internal FamilyManager(Document document) { m_document = document; }

        public IList<FamilyParameter> Parameters { get { return m_parameters; } }

        public FamilyTypeSet Types { get { return m_types; } }

        public FamilyType CurrentType { get; private set; }

        public FamilyParameter get_Parameter(string name)
        {
            foreach (FamilyParameter p in m_parameters)
                if (p.Definition.Name == name) return p;
            return null;
        }

        public FamilyParameter AddParameter(string name, BuiltInParameterGroup group, ParameterType type, bool isInstance)
        {
            if (get_Parameter(name) != null) throw new Autodesk.Revit.Exceptions.ArgumentException("A parameter of this name exists.");
            FamilyParameter p = new FamilyParameter(new FamilyParameterDefinition(name, type, group), isInstance, Parameter.StorageOf(type));
            m_parameters.Add(p);
            return p;
        }

        /// <summary>
        /// Unlike the overload by name, this overload adds a parameter without checking whether one
        /// of that name already exists. The host throws in that case.
        /// </summary>
        public FamilyParameter AddParameter(ExternalDefinition definition, BuiltInParameterGroup group, bool isInstance)
        {
            FamilyParameter p = new FamilyParameter(definition, isInstance, Parameter.StorageOf(definition.ParameterType));
            m_parameters.Add(p);
            return p;
        }

        public FamilyType NewType(string name)
        {
            FamilyType type = new FamilyType(name);
            if (CurrentType != null)
                foreach (FamilyParameter p in m_parameters)
                    if (CurrentType.HasValue(p)) type.SetValue(p, CurrentType.Value(p));
            m_types.Insert(type);
            CurrentType = type;
            return type;
        }

        public void RenameCurrentType(string name)
        {
            if (CurrentType == null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The family has no type.");
            CurrentType.Name = name;
        }

        private void SetCurrent(FamilyParameter p, object value)
        {
            if (CurrentType == null) throw new Autodesk.Revit.Exceptions.InvalidOperationException("The family has no type.");
            CurrentType.SetValue(p, value);
        }

        public void Set(FamilyParameter p, double value) { SetCurrent(p, value); }
        public void Set(FamilyParameter p, int value) { SetCurrent(p, value); }
        public void Set(FamilyParameter p, string value) { SetCurrent(p, value); }
        public void Set(FamilyParameter p, ElementId value) { SetCurrent(p, value); }

        public void AssociateElementParameterToFamilyParameter(Parameter elementParameter, FamilyParameter familyParameter)
        {
            if (!familyParameter.AssociatedParameters.Contains(elementParameter)) familyParameter.AssociatedParameters.Add(elementParameter);
        }
    }

    /// <summary>A plane to sketch on.</summary>
    public class SketchPlane : Element
    {
        public Plane Plane { get; set; }
    }

    /// <summary>A sketch: loops of curves on a sketch plane.</summary>
    public class Sketch : Element
    {
        public Sketch() { Profile = new CurveArrArray(); }

        public CurveArrArray Profile { get; private set; }
    }

    /// <summary>A model line or arc drawn on a sketch plane.</summary>
    public class CurveElement : Element
    {
        private Curve m_curve;

        /// <summary>The curve; the element's ARC_START_ANGLE parameter follows it (an arc's start angle, 0 for a line).</summary>
        public Curve GeometryCurve
        {
            get { return m_curve; }
            set
            {
                m_curve = value;
                Arc arc = value as Arc;
                AddParameter(BuiltInParameter.ARC_START_ANGLE, arc != null ? arc.StartAngle : 0.0);
            }
        }

        public SketchPlane SketchPlane { get; set; }
    }

    public class ModelCurve : CurveElement
    {
    }

    public class ModelCurveArray : IEnumerable
    {
        private readonly List<ModelCurve> m_items = new List<ModelCurve>();

        public int Size { get { return m_items.Count; } }
        public void Append(ModelCurve curve) { m_items.Add(curve); }
        public ModelCurve get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>A point placed in a family document.</summary>
    public class ReferencePoint : Element
    {
        public XYZ Position { get; set; }
    }

    public class ReferencePointArray : IEnumerable
    {
        private readonly List<ReferencePoint> m_items = new List<ReferencePoint>();

        public int Size { get { return m_items.Count; } }
        public void Append(ReferencePoint point) { m_items.Add(point); }
        public ReferencePoint get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>An element of a family that can be combined with others.</summary>
    public class CombinableElement : Element
    {
    }

    public class CombinableElementArray : IEnumerable
    {
        private readonly List<CombinableElement> m_items = new List<CombinableElement>();

        public int Size { get { return m_items.Count; } }
        public void Append(CombinableElement element) { m_items.Add(element); }
        public CombinableElement get_Item(int index) { return m_items[index]; }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class GeomCombination : CombinableElement
    {
        public GeomCombination() { AllMembers = new CombinableElementArray(); }

        internal CombinableElementArray AllMembers { get; private set; }
    }

    /// <summary>A solid or void form of a family document.</summary>
    public class GenericForm : CombinableElement
    {
        internal bool IsSolid { get; set; }
        internal SketchPlane SketchPlane { get; set; }
    }

    public class Extrusion : GenericForm
    {
        internal CurveArrArray Sketch { get; set; }
        internal double ExtrusionEnd { get; set; }
    }

    public class Blend : GenericForm
    {
        internal CurveArray TopProfile { get; set; }
        internal CurveArray BottomProfile { get; set; }
    }

    public enum ProfilePlaneLocation { Start, Middle, End }

    public class Sweep : GenericForm
    {
        internal CurveArray Path { get; set; }
        internal Profile Profile { get; set; }
        internal int ProfileLocationCurveIndex { get; set; }
        internal ProfilePlaneLocation ProfilePlaneLocation { get; set; }
    }

    /// <summary>A form of a conceptual mass family.</summary>
    public class Form : GenericForm
    {
        public Form() { References = new List<ReferenceArray>(); }

        internal IList<ReferenceArray> References { get; private set; }
    }
}
