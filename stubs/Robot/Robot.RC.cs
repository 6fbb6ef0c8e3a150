// Stand-in for the analysis program's RC components (project component manager, RC column, beam, footing
// and slab of the RC design libraries bcl, bbm, bsf, bsla, with butl's steel, concrete and reinforcement).
// One component object answers both to its library interface (bcl.RCColumn ...) and to the program's
// RC member interface (RobotOM.IRConcrColumn ...), as the modules use both on the same object.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using butl;

namespace RobotOM
{
    /// <summary>RC components of the project by level; the standard level always exists.</summary>
    public partial class RobotProjectComponentMngrClass
    {
        private const string StandardLevel = "Standard level";
        private readonly List<string> levels = new List<string> { StandardLevel };
        private readonly List<RobotProjectComponentClass> components = new List<RobotProjectComponentClass>();
        private int lastUniqueId;

        public string StdLevelName { get { return StandardLevel; } }
        public int LevelCount { get { return levels.Count; } }
        public string GetLevelName(int index) { return levels[index - 1]; }

        /// <summary>A new component of the type on the level (type 9 is the RC slab).</summary>
        public RobotProjectComponent Create(IRobotProjectComponentType type, string name, string levelName)
        {
            if (!levels.Contains(levelName)) levels.Add(levelName);
            object data;
            switch ((int)type)
            {
                case (int)IRobotProjectComponentType.I_PCT_RCBEAM: data = new bbm.RCBeamClass(name, ++lastUniqueId); break;
                case (int)IRobotProjectComponentType.I_PCT_RCCOLUMN: data = new bcl.RCColumnClass(name, ++lastUniqueId); break;
                case (int)IRobotProjectComponentType.I_PCT_RCFOOT: data = new bsf.RCFootClass(name, ++lastUniqueId); break;
                case 9: data = new RCSlabComponent(name); break;
                default: return null;
            }
            var c = new RobotProjectComponentClass(name, type, levelName, data);
            components.Add(c);
            return c;
        }

        /// <summary>The components of the type on the level.</summary>
        public IRobotCollection Get(IRobotProjectComponentType type, string levelName)
        {
            return new RobotCollectionClass(components.Where(c => c.Type == type && c.Level == levelName));
        }
    }

    public partial class RobotProjectComponentClass
    {
        internal RobotProjectComponentClass(string name, IRobotProjectComponentType type, string level, object data)
        {
            Name = name;
            Type = type;
            Level = level;
            Data = data;
        }

        internal string Level { get; private set; }
        public string Name { get; private set; }
        public IRobotProjectComponentType Type { get; private set; }
        public object Data { get; private set; }
    }

    /// <summary>
    /// An RC slab component of the bsla library: its name, saved state and the objects it was made from.
    /// The calculation, exchange and wizard members of IRCSlab are not part of the stand-in.
    /// </summary>
    [Serializable]
    public class RCSlabComponent : bsla.IRCSlab
    {
        private string objects = "";

        public RCSlabComponent(string name) { Name = name; }

        public string Name { get; set; }
        internal bool Saved { get; private set; }
        internal string Objects { get { return objects; } }

        public void Save() { Saved = true; }

        public bool CreateFromObjects(string selText)
        {
            objects = selText ?? "";
            return objects.Length > 0;
        }

        public void Activate() { }

        public void RunCalculations(int nMode, string strOutputFile, bool bMakeNote) { throw new NotSupportedException("The stand-in does not calculate slabs."); }
        public void ImportFromStructure() { throw new NotSupportedException("The stand-in does not import slabs."); }
        public void ImportDDC(string file) { throw new NotSupportedException("The stand-in does not import slabs."); }
        public void ExportDDC(string file) { throw new NotSupportedException("The stand-in does not export slabs."); }
        public bsla.RCSlabWizard StartWizard() { throw new NotSupportedException("The stand-in has no slab wizard."); }
    }

    /// <summary>What the three RC members share: name, activity, steel, concrete, reinforcement, the bars or nodes they come from.</summary>
    [Serializable]
    public abstract class RCMemberBase
    {
        private static RCMemberBase active;
        private readonly RCSteelClass steel = new RCSteelClass();
        private readonly RCConcreteClass concrete = new RCConcreteClass();
        private readonly RCReinforcementClass reinforcement = new RCReinforcementClass();
        internal readonly RCCalcOptionsClass Options = new RCCalcOptionsClass();

        protected RCMemberBase(string name, int uniqueId)
        {
            Name = name;
            UniqueId = uniqueId;
        }

        public string Name { get; private set; }
        public int UniqueId { get; private set; }
        public int NumberOfElements { get; set; }
        public bool IsActive { get { return active == this; } }
        internal string Source { get; private set; }
        internal bool Saved { get; private set; }

        public object Concrete { get { return concrete; } }
        public object Steel { get { return steel; } }
        public object Reinforcement { get { return reinforcement; } }

        internal RCSteelClass SteelObject { get { return steel; } }
        internal RCReinforcementClass ReinforcementObject { get { return reinforcement; } }

        /// <summary>Makes this the member the RC modules work on (the one open in the program).</summary>
        public void Activate() { active = this; }

        public void Save() { Saved = true; }

        /// <summary>Keeps the list text the member is made from; true when it names something.</summary>
        protected bool SetSource(string text)
        {
            Source = text ?? "";
            return RobotOM.RobotSelectionClass.ParseText(Source).Any();
        }
    }

    [Serializable]
    public class RCCalcOptionsClass : IRConcrCalcOptions, bcl.IRCColumnCalcOptions, bbm.IRCBeamCalcOptions, bsf.IRCFootCalculationOptions
    {
        public double Cover { get; set; }
        public double CoverBottom { get; set; }
        public double CoverTop { get; set; }
        public double CoverSide { get; set; }
    }

    /// <summary>Dimensions stored by their code.</summary>
    [Serializable]
    public class RCDimensions
    {
        private readonly Dictionary<int, double> values = new Dictionary<int, double>();
        private readonly HashSet<int> fixedOnes = new HashSet<int>();

        public double Get(int code) { double v; return values.TryGetValue(code, out v) ? v : 0.0; }
        public void Set(int code, double value) { values[code] = value; }
        public bool IsFixed(int code) { return fixedOnes.Contains(code); }
        public void SetFixed(int code, bool value) { if (value) fixedOnes.Add(code); else fixedOnes.Remove(code); }
    }

    [Serializable]
    public class RConcrColumnGeometryClass : IRConcrColumnGeometry
    {
        private readonly RCDimensions dims = new RCDimensions();

        public IRConcrColumnSectionType Section { get; set; }
        public string SectionName { get; set; }
        public double get_Dim(IRConcrColumnDimensionType dim) { return dims.Get((int)dim); }
        public void set_Dim(IRConcrColumnDimensionType dim, double value) { dims.Set((int)dim, value); }
        public bool get_DimIsFixed(IRConcrColumnDimensionType dim) { return dims.IsFixed((int)dim); }
        public void set_DimIsFixed(IRConcrColumnDimensionType dim, bool value) { dims.SetFixed((int)dim, value); }
    }

    /// <summary>The steel of an RC member: the selected steel name and the bar diameters of each kind of bar.</summary>
    [Serializable]
    public class RCSteelClass : RCSteel, IRConcrSteel
    {
        private readonly Dictionary<int, string> names = new Dictionary<int, string>();
        private readonly Dictionary<int, RCBarDiametersClass> diameters = new Dictionary<int, RCBarDiametersClass>();

        public string BarsDatabasePath { get; set; }

        public IRCBarDiameters get_BarDiameters(IRCSteelType type)
        {
            RCBarDiametersClass d;
            if (!diameters.TryGetValue((int)type, out d)) diameters[(int)type] = d = new RCBarDiametersClass();
            return d;
        }

        public string get_SelectedName(IRCSteelType type) { return Name((int)type); }
        public void set_SelectedName(IRCSteelType type, string name) { names[(int)type] = name; }

        /// <summary>The program's view: its longitudinal/transversal kinds are the library's first and second.</summary>
        public string get_SelectedName(IRConcrSteelType type) { return Name((int)type % 2); }

        private string Name(int code)
        {
            string n;
            return names.TryGetValue(code, out n) ? n : "";
        }
    }

    [Serializable]
    public class RCBarDiametersClass : IRCBarDiameters
    {
        private readonly List<double> values = new List<double>();

        public int Count { get { return values.Count; } }
        public double Get(int index) { return values[index - 1]; }

        public void Add(double diameter)
        {
            if (!values.Contains(diameter)) values.Add(diameter);
        }

        public IEnumerator GetEnumerator() { return values.GetEnumerator(); }
    }

    [Serializable]
    public class RCConcreteClass : RCConcrete
    {
        public double CharacteristicStrength { get; set; }
    }

    /// <summary>The bars of an RC member; frozen reinforcement keeps its bars when the member is redesigned.</summary>
    [Serializable]
    public class RCReinforcementClass : RCReinforcement, IRConcrReinforcement
    {
        private readonly RCReinforcingBarsClass bars = new RCReinforcingBarsClass();
        private bool locked;

        public RCReinforcingBars Bars { get { return bars; } }
        IRConcrReinforcingBars IRConcrReinforcement.Bars { get { return bars; } }
        public bool IsFrozen { get; private set; }

        public void Freeze(bool frozen) { IsFrozen = frozen; }

        /// <summary>Sets the lock and returns the one it replaces.</summary>
        public bool LockRefresh(bool value)
        {
            bool old = locked;
            locked = value;
            return old;
        }

        public void RemoveAll() { bars.Clear(); }

        public void RemoveParametric() { bars.RemoveParametric(); }
    }

    [Serializable]
    public class RCReinforcingBarsClass : RCReinforcingBars, IRConcrReinforcingBars
    {
        private readonly List<RCReinforcingBarClass> bars = new List<RCReinforcingBarClass>();
        private int lastEditorId;

        internal void Clear() { bars.Clear(); }
        internal void RemoveParametric() { bars.RemoveAll(b => b.IsParametric); }
        internal void AddCopy(RCReinforcingBarClass bar) { bars.Add(bar); }

        public int Count { get { return bars.Count; } }

        public RCReinforcingBar Add(short span, IRCBarType type, IRCBarSubType subType, double diameter, double bendRadius = 0)
        {
            var b = new RCReinforcingBarClass(this, type, subType, diameter, "", ++lastEditorId) { Span = span };
            bars.Add(b);
            return b;
        }

        /// <summary>
        /// Adds a bar of the shape code (its callers hand a bend radius, or Type.Missing for none, which a bar's length does not take); a code of the
        /// project's shapes (NN: an open bar of NN + 2 points, CNN: a closed one of NN + 1) gets a template of
        /// that many boundary points, one shape parameter (a segment's length) each.
        /// </summary>
        public RCReinforcingBar Add2(string shapeCode, IRCBarType type, IRCBarSubType subType, double diameter, object bendRadius = null)
        {
            var b = new RCReinforcingBarClass(this, type, subType, diameter, shapeCode, ++lastEditorId);
            int segments;
            string count = (shapeCode ?? "").StartsWith("C") ? shapeCode.Substring(1) : shapeCode;
            if (count != null && count.Length == 2 && int.TryParse(count, out segments))
                ((ROBarShapeDbLib.ROBarEditorClass)b.GetROBarEditor(true)).GetData().SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", count == shapeCode ? segments + 2 : segments + 1);
            bars.Add(b);
            return b;
        }

        public IRConcrReinforcingBar get_item(int index) { return bars[index - 1]; }

        /// <summary>The bar at the index, from 1.</summary>
        public RCReinforcingBar this[int index] { get { return bars[index - 1]; } }

        internal int NextEditorId() { return ++lastEditorId; }

        public IEnumerator GetEnumerator() { return bars.GetEnumerator(); }
    }

    [Serializable]
    public class RCVectorClass : RCVector
    {
        private readonly double[] xyz;

        public RCVectorClass(double x, double y, double z) { xyz = new[] { x, y, z }; }

        /// <summary>A vector that reads and writes the given three numbers in place.</summary>
        internal RCVectorClass(double[] coordinates) { xyz = coordinates; }

        public double X { get { return xyz[0]; } set { xyz[0] = value; } }
        public double Y { get { return xyz[1]; } set { xyz[1] = value; } }
        public double Z { get { return xyz[2]; } set { xyz[2] = value; } }
    }

    [Serializable]
    public class RCBarShapeClass : RCBarShape
    {
        public RCBarShapeClass(double length, RCBarShapeSegmentsClass segments) { Length = length; Segments = segments; }

        public double Length { get; private set; }
        public RCBarShapeSegments Segments { get; private set; }
    }

    /// <summary>The segments of a bar's shape, made on first use; indexes start at 1.</summary>
    [Serializable]
    public class RCBarShapeSegmentsClass : RCBarShapeSegments
    {
        private readonly List<RCBarShapeSegmentClass> segments = new List<RCBarShapeSegmentClass>();

        public int Count { get { return segments.Count; } }

        public RCBarShapeSegment this[int index]
        {
            get
            {
                while (segments.Count < index) segments.Add(new RCBarShapeSegmentClass());
                return segments[index - 1];
            }
        }
    }

    [Serializable]
    public class RCBarShapeSegmentClass : RCBarShapeSegment
    {
        public double Angle { get; set; }
        public double Diameter { get; set; }
        public double Length { get; set; }
    }

    /// <summary>One bar (or group of bars) of an RC member, with its place and directions.</summary>
    [Serializable]
    public class RCReinforcingBarClass : RCReinforcingBar, IRConcrReinforcingBar
    {
        private const double SteelDensity = 7850.0;
        private readonly RCReinforcingBarsClass owner;
        private readonly Dictionary<string, double> attributes = new Dictionary<string, double>();
        private double[] position = new double[3];
        private double[] dirX = { 1, 0, 0 };
        private double[] dirY = { 0, 1, 0 };
        private readonly RCBarShapeSegmentsClass segments = new RCBarShapeSegmentsClass();
        private object editor;

        internal RCReinforcingBarClass(RCReinforcingBarsClass owner, IRCBarType type, IRCBarSubType subType, double diameter, string shapeCode, int editorId)
        {
            this.owner = owner;
            Type = type;
            SubType = subType;
            Diameter = diameter;
            ShapeCode = shapeCode ?? "";
            ROBarEditorId = editorId;
            IsParametric = true;
        }

        public IRCBarType Type { get; private set; }
        public IRCBarSubType SubType { get; private set; }
        public IRCSteelType SteelType { get; set; }
        public double Diameter { get; private set; }
        public short Span { get; set; }
        public string ShapeCode { get; private set; }
        public bool IsParametric { get; set; }
        public int ROBarEditorId { get; private set; }

        /// <summary>The steel weight of the bar from its diameter and length.</summary>
        public double Weight { get { return Math.PI * Diameter * Diameter / 4.0 * Length() * SteelDensity; } }

        /// <summary>
        /// The bar's length from its shape: the sum of its template's shape parameters (its segments' lengths, mm),
        /// else of the sides of its boundary polygon (mm), else of its segments' lengths.
        /// </summary>
        private double Length()
        {
            ROBarShapeDbLib.IRbctData data = ((ROBarShapeDbLib.ROBarEditorClass)GetROBarEditor(true)).GetData();
            double template = 0, polygon = 0, legs = 0;
            for (short i = 0; i < data.GetAttributeNumber("RBCR_ATT_BAR_TEMPLATE_PARAM"); i++)
                template += data.GetAttribute("RBCR_ATT_BAR_TEMPLATE_PARAM", i).GetDoubleValue("RBCR_PAR_SHAPEPARAM", -1) / 1000.0;
            for (short i = 1; i < data.GetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT"); i++)
            {
                double[] a = (double[])data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", i - 1).GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1);
                double[] b = (double[])data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", i).GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1);
                polygon += Math.Sqrt((b[0] - a[0]) * (b[0] - a[0]) + (b[1] - a[1]) * (b[1] - a[1]) + (b[2] - a[2]) * (b[2] - a[2])) / 1000.0;
            }
            for (int i = 1; i <= segments.Count; i++)
                legs += segments[i].Length;
            return template > 0 ? template : polygon > 0 ? polygon : legs;
        }

        public RCVector Position { get { return new RCVectorClass(position); } }
        public RCVector DirectionX { get { return new RCVectorClass(dirX[0], dirX[1], dirX[2]); } }
        public RCVector DirectionY { get { return new RCVectorClass(dirY[0], dirY[1], dirY[2]); } }

        /// <summary>The third direction, across the other two.</summary>
        public RCVector DirectionZ
        {
            get
            {
                return new RCVectorClass(dirX[1] * dirY[2] - dirX[2] * dirY[1], dirX[2] * dirY[0] - dirX[0] * dirY[2], dirX[0] * dirY[1] - dirX[1] * dirY[0]);
            }
        }

        public RCBarShape Shape { get { return new RCBarShapeClass(Length(), segments); } }

        public void SetDirections(double xx, double xy, double xz, double yx, double yy, double yz)
        {
            dirX = new[] { xx, xy, xz };
            dirY = new[] { yx, yy, yz };
        }

        public void SetAttribute(string name, double value) { attributes[name] = value; }

        /// <summary>The bar-shape editor of the bar: every bar has one, made on first use.</summary>
        public object GetROBarEditor(bool create)
        {
            if (editor == null) editor = new ROBarShapeDbLib.ROBarEditorClass();
            return editor;
        }

        public void SetROBarEditor(object barEditor) { editor = barEditor; }

        /// <summary>Adds count copies, each moved by (dx, dy, dz) from the one before.</summary>
        public void CreateCopy(double dx, double dy, double dz, int count)
        {
            for (int i = 1; i <= count; i++)
            {
                var copy = (RCReinforcingBarClass)MemberwiseClone();
                copy.position = new[] { position[0] + dx * i, position[1] + dy * i, position[2] + dz * i };
                copy.ROBarEditorId = owner.NextEditorId();
                owner.AddCopy(copy);
            }
        }

        /// <summary>Places the bar (the host's model reader does).</summary>
        public void SetPosition(double x, double y, double z) { position = new[] { x, y, z }; }
    }
}

namespace bcl
{
    [Serializable]
    public class RCColumnGeometryClass : IRCColumnGeometry
    {
        private readonly RobotOM.RCDimensions dims = new RobotOM.RCDimensions();

        public IRCColumnSectionType Section { get; set; }
        public double get_Dim(IRCColumnDimensionType dim) { return dims.Get((int)dim); }
        public void set_Dim(IRCColumnDimensionType dim, double value) { dims.Set((int)dim, value); }
    }

    /// <summary>An RC column: the library's view (RCColumn) and the program's (IRConcrColumn).</summary>
    [Serializable]
    public class RCColumnClass : RobotOM.RCMemberBase, RCColumn, RobotOM.IRConcrColumn
    {
        private readonly RCColumnGeometryClass geometry = new RCColumnGeometryClass();
        private readonly RobotOM.RConcrColumnGeometryClass memberGeometry = new RobotOM.RConcrColumnGeometryClass();

        public RCColumnClass(string name, int uniqueId) : base(name, uniqueId) { }

        public object CalculationOptions { get { return Options; } }
        public IRCColumnGeometry Geometry { get { return geometry; } }

        RobotOM.IRConcrColumnGeometry RobotOM.IRConcrColumn.Geometry { get { return memberGeometry; } }
        RobotOM.IRConcrCalcOptions RobotOM.IRConcrColumn.CalculationOptions { get { return Options; } }
        RobotOM.IRConcrReinforcement RobotOM.IRConcrColumn.Reinforcement { get { return ReinforcementObject; } }
        RobotOM.IRConcrSteel RobotOM.IRConcrColumn.Steel { get { return SteelObject; } }

        /// <summary>Makes the column from the bars of the list text.</summary>
        public bool CreateFromBars(string bars) { return SetSource(bars); }
    }
}

namespace bbm
{
    [Serializable]
    public class RCBeamSupportClass : IRCBeamSupport, RobotOM.IRConcrBeamSupport
    {
        public IRCBeamSupportType Type { get; set; }
        public double Width { get; set; }
        RobotOM.IRConcrBeamSupportType RobotOM.IRConcrBeamSupport.Type { get { return (RobotOM.IRConcrBeamSupportType)(int)Type; } }
    }

    [Serializable]
    public class RCBeamSegmentClass : RCBeamSegment, RobotOM.IRConcrBeamSegment
    {
        private readonly RobotOM.RCDimensions dims = new RobotOM.RCDimensions();

        public IRCBeamSectionType SectionType { get; set; }
        public double get_Dim(IRCBeamSectionDim dim) { return dims.Get((int)dim); }
        public void set_Dim(IRCBeamSectionDim dim, double value) { dims.Set((int)dim, value); }

        RobotOM.IRConcrBeamSectionType RobotOM.IRConcrBeamSegment.SectionType { get { return SectionType == IRCBeamSectionType.I_HST_RECTANGLE ? RobotOM.IRConcrBeamSectionType.I_BST_RECTANGLE : (RobotOM.IRConcrBeamSectionType)(int)SectionType; } }
        public double get_Dim(RobotOM.IRConcrBeamSectionDimType dim) { return dims.Get(1000 + (int)dim); }
        public void set_Dim(RobotOM.IRConcrBeamSectionDimType dim, double value) { dims.Set(1000 + (int)dim, value); }
    }

    [Serializable]
    public class RCBeamSpanClass : RCBeamSpan, RobotOM.IRConcrBeamSpan
    {
        private readonly RCBeamSupportClass left = new RCBeamSupportClass();
        private readonly RCBeamSupportClass right = new RCBeamSupportClass();
        private readonly List<RCBeamSegmentClass> segments = new List<RCBeamSegmentClass>();

        public double Length { get; set; }
        public IRCBeamSupport LeftSupport { get { return left; } }
        public IRCBeamSupport RightSupport { get { return right; } }

        public RCBeamSegment get_Segment(int index)
        {
            while (segments.Count < index) segments.Add(new RCBeamSegmentClass());
            return segments[index - 1];
        }

        RobotOM.IRConcrBeamSupport RobotOM.IRConcrBeamSpan.LeftSupport { get { return left; } }
        RobotOM.IRConcrBeamSupport RobotOM.IRConcrBeamSpan.RightSupport { get { return right; } }
        public RobotOM.IRConcrBeamSegment get_segment(int index) { return (RCBeamSegmentClass)get_Segment(index); }
    }

    /// <summary>The spans of a beam, from the left; the cantilevers are spans of their own.</summary>
    [Serializable]
    public class RCBeamGeometryClass : IRCBeamGeometry, RobotOM.IRConcrBeamGeometry
    {
        private readonly List<RCBeamSpanClass> spans = new List<RCBeamSpanClass>();

        public int SpanNumber
        {
            get { return spans.Count; }
            set
            {
                while (spans.Count < value) spans.Add(new RCBeamSpanClass());
                if (spans.Count > value) spans.RemoveRange(value, spans.Count - value);
            }
        }

        public bool LeftCantilever { get; set; }
        public bool RightCantilever { get; set; }

        public RCBeamSpan get_Span(int index)
        {
            if (index > spans.Count) SpanNumber = index;
            return spans[index - 1];
        }

        public void UpdateInternalGeometryData() { }

        RobotOM.IRConcrBeamSpan RobotOM.IRConcrBeamGeometry.get_Span(int index) { return (RCBeamSpanClass)get_Span(index); }
    }

    /// <summary>An RC beam: the library's view (RCBeam) and the program's (IRConcrBeam).</summary>
    [Serializable]
    public class RCBeamClass : RobotOM.RCMemberBase, RCBeam, RobotOM.IRConcrBeam
    {
        private readonly RCBeamGeometryClass geometry = new RCBeamGeometryClass();

        public RCBeamClass(string name, int uniqueId) : base(name, uniqueId) { }

        public IRCBeamCalcOptions CalculationOptions { get { return Options; } }
        public IRCBeamGeometry Geometry { get { return geometry; } }

        RobotOM.IRConcrBeamGeometry RobotOM.IRConcrBeam.Geometry { get { return geometry; } }
        RobotOM.IRConcrCalcOptions RobotOM.IRConcrBeam.CalculationOptions { get { return Options; } }
        RobotOM.IRConcrReinforcement RobotOM.IRConcrBeam.Reinforcement { get { return ReinforcementObject; } }
        RobotOM.IRConcrSteel RobotOM.IRConcrBeam.Steel { get { return SteelObject; } }

        public bool CreateFromBars(string bars) { return SetSource(bars); }
    }
}

namespace bsf
{
    [Serializable]
    public class RCFootGeometryClass : IRCFootGeometry, RobotOM.IRConcrFootingGeometry
    {
        private readonly RobotOM.RCDimensions dims = new RobotOM.RCDimensions();

        public IRCFootShape Shape { get; set; }
        public IRCFootFoundationType FoundationType { get; set; }
        public int PierType { get; set; }
        public double get_Dim(IRCFootDimensionType dim) { return dims.Get((int)dim); }
        public void set_Dim(IRCFootDimensionType dim, double value) { dims.Set((int)dim, value); }
    }

    /// <summary>An RC footing: the library's view (RCFoot) and the program's (IRConcrFooting).</summary>
    [Serializable]
    public class RCFootClass : RobotOM.RCMemberBase, RCFoot, RobotOM.IRConcrFooting
    {
        private readonly RCFootGeometryClass geometry = new RCFootGeometryClass();

        public RCFootClass(string name, int uniqueId) : base(name, uniqueId) { }

        public double FootRotation { get; set; }
        public IRCFootCalculationOptions CalculationOptions { get { return Options; } }
        public IRCFootGeometry Geometry { get { return geometry; } }

        RobotOM.IRConcrFootingGeometry RobotOM.IRConcrFooting.Geometry { get { return geometry; } }

        /// <summary>Makes the footing under the nodes of the list text.</summary>
        public bool CreateFromNodes(string nodes) { return SetSource(nodes); }
    }
}
