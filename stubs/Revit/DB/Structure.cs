// Stand-in for the BIM host's API: Autodesk.Revit.DB.Structure (rebar and its types, area reinforcement,
// the analytical model, loads, load cases and combinations, structural enumerations and settings) as
// plain in-memory elements.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.DB.Structure
{
    /// <summary>
    /// Rebar, its types, area reinforcement, loads, load combinations and analytical models are
    /// plain property holders: setters store values and getters return them, with no checks against
    /// the host model. Each type set is filled once, when it is made, by taking the elements of its
    /// class from the document's AllElements, so types added later are missing from a set made
    /// earlier. AreaLoad and LoadCombination keep parallel lists that are read back by index, so an
    /// index out of range throws from List.
    /// </summary>
    public enum StructuralType { NonStructural, Beam, Brace, Column, Footing, UnknownFraming }

    public enum StructuralInstanceUsage { Undefined, Other, Column, Girder, Joist, Purlin, HorizontalBracing, VerticalBracing, KneeBracing }

    public enum StructuralMaterialType { Undefined, Steel, Concrete, PrecastConcrete, Other }

    public enum RebarStyle { Standard, StirrupTie }

    public enum RebarHookOrientation { Left, Right }

    public enum AnalyticalCurveType { ActiveCurves }

    public enum AnalyzeAs { NotApplicable, Hanger, Gravity, Lateral, LateralAndGravity, SlabOneWay, SlabTwoWay, Mat }

    public enum TranslationRotationValue { Fixed, Release, Spring }

    public class PointLoadType : ElementType
    {
    }

    public class RebarBarType : ElementType
    {
        private Dictionary<int, double> m_hookLengths = new Dictionary<int, double>();
        private Dictionary<int, bool> m_hookPermissions = new Dictionary<int, bool>();

        internal override void CopyStateFrom(ElementType source)
        {
            RebarBarType s = (RebarBarType)source;
            m_hookLengths = new Dictionary<int, double>(s.m_hookLengths);
            m_hookPermissions = new Dictionary<int, bool>(s.m_hookPermissions);
        }

        public double BarDiameter { get; set; }

        public double GetHookLength(ElementId hookType)
        {
            double l;
            return m_hookLengths.TryGetValue(hookType.IntegerValue, out l) ? l : 0.0;
        }

        public void SetHookLength(ElementId hookType, double length) { m_hookLengths[hookType.IntegerValue] = length; }

        public void SetHookPermission(ElementId hookType, bool allowed) { m_hookPermissions[hookType.IntegerValue] = allowed; }
    }

    public class RebarHookType : ElementType
    {
        public RebarStyle Style { get; set; }
        public double HookAngle { get; set; }
    }

    public class RebarCoverType : ElementType
    {
        public double CoverDistance { get; set; }
    }

    public class RebarShape : ElementType
    {
        public RebarStyle RebarStyle { get; set; }
    }

    /// <summary>A set of the element types of a document of one class.</summary>
    public class ElementTypeSet<T> : IEnumerable where T : ElementType
    {
        private readonly List<T> m_items = new List<T>();

        internal ElementTypeSet(Document document)
        {
            foreach (Element e in document.AllElements)
                if (e is T) m_items.Add((T)e);
        }

        public int Size { get { return m_items.Count; } }
        public bool IsEmpty { get { return m_items.Count == 0; } }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    public class RebarBarTypeSet : ElementTypeSet<RebarBarType>
    {
        internal RebarBarTypeSet(Document document) : base(document) { }
    }

    public class RebarHookTypeSet : ElementTypeSet<RebarHookType>
    {
        internal RebarHookTypeSet(Document document) : base(document) { }
    }

    public class RebarShapeSet : ElementTypeSet<RebarShape>
    {
        internal RebarShapeSet(Document document) : base(document) { }
    }

    public class RebarCoverTypeSet : ElementTypeSet<RebarCoverType>
    {
        internal RebarCoverTypeSet(Document document) : base(document) { }
    }

    /// <summary>A bar or set of bars: its curves, type, hooks, host and layout.</summary>
    public class Rebar : Element
    {
        public Rebar() { Curves = new List<Curve>(); }

        public Element Host { get; set; }
        public RebarBarType BarType { get { return ObjectType as RebarBarType; } set { ObjectType = value; } }
        public RebarShape RebarShape { get; set; }
        public RebarStyle Style { get; set; }
        public RebarHookType StartHook { get; set; }
        public RebarHookType EndHook { get; set; }
        internal RebarHookOrientation StartHookOrientation { get; set; }
        internal RebarHookOrientation EndHookOrientation { get; set; }
        public XYZ Normal { get; set; }

        /// <summary>The curves of one bar of the set.</summary>
        public IList<Curve> Curves { get; private set; }

        internal int NumberOfBarPositions { get; private set; }
        internal double BarSpacing { get; private set; }
        internal double ArrayLength { get; private set; }
        internal bool BarsOnNormalSide { get; private set; }

        public void SetLayoutAsNumberWithSpacing(int numberOfBars, double spacing, bool barsOnNormalSide, bool includeFirstBar, bool includeLastBar)
        {
            // The includeFirstBar and includeLastBar arguments are ignored here, whereas Revit
            // uses them to leave out the set's first or last bar. ArrayLength is the spacing times
            // one less than the count: 5 bars at 0.5 give 2.0, and a count of 0 gives 0 rather
            // than a negative length.
            NumberOfBarPositions = numberOfBars;
            BarSpacing = spacing;
            ArrayLength = spacing * Math.Max(0, numberOfBars - 1);
            BarsOnNormalSide = barsOnNormalSide;
            // the set's quantity and spacing, as the modules read them back from a rebar
            AddParameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS, numberOfBars);
            AddParameter(BuiltInParameter.REBAR_ELEM_BAR_SPACING, spacing);
        }
    }

    /// <summary>Reinforcement spread over a floor or wall in two directions.</summary>
    public class AreaReinforcement : Element
    {
        public AreaReinforcement() { Curves = new CurveArray(); }

        public Element Host { get; set; }
        public CurveArray Curves { get; private set; }
        internal XYZ MajorDirection { get; set; }
    }

    /// <summary>The swept profile of a linear analytical model: its profile and its driving curve.</summary>
    public class AnalyticalModelSweptProfile
    {
        private readonly Profile m_profile;

        public AnalyticalModelSweptProfile(Profile profile, Curve drivingCurve)
        {
            m_profile = profile;
            DrivingCurve = drivingCurve;
        }

        private Curve DrivingCurve { get; set; }

        public Curve GetDrivingCurve() { return DrivingCurve; }

        public Profile GetSweptProfile() { return m_profile; }
    }

    /// <summary>The analytical model of an element: a point, a curve or a set of curves.</summary>
    public class AnalyticalModel
    {
        private readonly List<Curve> m_curves = new List<Curve>();

        public AnalyticalModel(XYZ point) { Point = point; IsEnabled = true; CanDisable = true; }

        public AnalyticalModel(IEnumerable<Curve> curves) { m_curves.AddRange(curves); IsEnabled = true; CanDisable = true; }

        private XYZ Point { get; set; }

        public bool IsEnabled { get; set; }
        public bool CanDisable { get; set; }
        public AnalyzeAs AnalyzeAs { get; set; }
        public AnalyticalModelSweptProfile SweptProfile { get; set; }

        public bool IsSinglePoint() { return Point != null; }
        public bool IsSingleCurve() { return Point == null && m_curves.Count == 1; }
        public XYZ GetPoint() { return Point; }
        public Curve GetCurve() { return m_curves.Count == 1 ? m_curves[0] : null; }
        /// <summary>
        /// The curve type is ignored, unlike in Revit, which returns only the curves of the asked
        /// type. Every stored curve is returned, read-only, in constructor order, and a point model
        /// returns an empty list.
        /// </summary>
        public IList<Curve> GetCurves(AnalyticalCurveType type) { return m_curves.AsReadOnly(); }
        public AnalyzeAs GetAnalyzeAs() { return AnalyzeAs; }
        public AnalyticalModelSweptProfile GetSweptProfile() { return SweptProfile; }
    }

    public class LoadBase : Element
    {
        public Element HostElement { get; set; }
        public string LoadCaseName { get { return LoadCase == null ? null : LoadCase.Name; } }
        public LoadCase LoadCase { get; set; }
        public string LoadCategoryName { get; set; }
        public string LoadNatureName { get; set; }
    }

    public class PointLoad : LoadBase
    {
        public XYZ Point { get; set; }
        public XYZ Force { get; set; }
        public XYZ Moment { get; set; }
    }

    public class LineLoad : LoadBase
    {
        public XYZ StartPoint { get; set; }
        public XYZ EndPoint { get; set; }
        public XYZ Force1 { get; set; }
        public XYZ Force2 { get; set; }
        public XYZ Moment1 { get; set; }
        public XYZ Moment2 { get; set; }
        public bool UniformLoad { get; set; }
        public bool ProjectedLoad { get; set; }
    }

    /// <summary>A load on an area: its boundary loops of curves, and the forces at up to three reference points.</summary>
    public class AreaLoad : LoadBase
    {
        private readonly List<List<Curve>> m_loops = new List<List<Curve>>();
        private readonly List<XYZ> m_refPoints = new List<XYZ>();
        private readonly List<XYZ> m_forces = new List<XYZ>();

        public void AddLoop(IEnumerable<Curve> curves) { m_loops.Add(new List<Curve>(curves)); }

        public void AddRefPoint(XYZ point, XYZ force)
        {
            m_refPoints.Add(point);
            m_forces.Add(force);
        }

        public int NumLoops { get { return m_loops.Count; } }
        public int NumRefPoints { get { return m_refPoints.Count; } }
        public int get_NumCurves(int loop) { return m_loops[loop].Count; }
        public int NumCurves(int loop) { return get_NumCurves(loop); }
        public Curve get_Curve(int loop, int index) { return m_loops[loop][index]; }
        public Curve Curve(int loop, int index) { return get_Curve(loop, index); }
        public XYZ get_RefPoint(int index) { return m_refPoints[index]; }
        public XYZ RefPoint(int index) { return get_RefPoint(index); }
        public XYZ get_Force(int index) { return m_forces[index]; }
        public XYZ Force(int index) { return get_Force(index); }
        public XYZ Force1 { get { return m_forces.Count > 0 ? m_forces[0] : null; } }
        public XYZ Force2 { get { return m_forces.Count > 1 ? m_forces[1] : null; } }
        public XYZ Force3 { get { return m_forces.Count > 2 ? m_forces[2] : null; } }
    }

    public class LoadCase : Element
    {
        public int Number { get; set; }
    }

    /// <summary>A combination of load cases with factors.</summary>
    public class LoadCombination : Element
    {
        private readonly List<KeyValuePair<string, double>> m_components = new List<KeyValuePair<string, double>>();

        public void AddComponent(string caseName, double factor) { m_components.Add(new KeyValuePair<string, double>(caseName, factor)); }

        public int CombinationStateIndex { get; set; }
        public string CombinationState { get; set; }
        public int NumberOfComponents { get { return m_components.Count; } }
        public string get_CombinationCaseName(int index) { return m_components[index].Key; }
        public string CombinationCaseName(int index) { return get_CombinationCaseName(index); }
        public double get_Factor(int index) { return m_components[index].Value; }
        public double Factor(int index) { return get_Factor(index); }
    }

    public class StructuralSettings : Element
    {
        public double AnalyticalModelAdjustmentTolerance { get; set; }

        /// <summary>The settings element of the document (made on first use).</summary>
        public static StructuralSettings GetStructuralSettings(Document document)
        {
            foreach (Element e in document.AllElements)
                if (e is StructuralSettings) return (StructuralSettings)e;
            return document.AddElement(new StructuralSettings { Name = "Structural Settings" });
        }
    }
}
