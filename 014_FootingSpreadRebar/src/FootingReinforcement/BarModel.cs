using System;
using System.Collections.Generic;

using REX.Common.Geometry;

namespace FootingReinforcement
{
    /// <summary>
    /// A name, compared by value: two elements are equal when their names are equal.
    /// </summary>
    internal class NamedElement
    {
        protected string name = "";

        public string GetName()
        {
            return name;
        }

        public void SetName(string value)
        {
            name = value ?? "";
        }

        public virtual void Reset()
        {
            name = "";
        }

        public static bool operator ==(NamedElement a, NamedElement b)
        {
            if ((object)a == null || (object)b == null) return (object)a == (object)b;
            return a.name == b.name;
        }

        public static bool operator !=(NamedElement a, NamedElement b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj)
        {
            return obj is NamedElement && this == (NamedElement)obj;
        }

        public override int GetHashCode()
        {
            return name.GetHashCode();
        }
    }

    /// <summary>
    /// A named steel grade or material with its strength.
    /// </summary>
    internal class NamedItem : NamedElement
    {
        public double Strength;
        public double Density;

        public double GetDensity()
        {
            return Density;
        }
    }

    /// <summary>
    /// The steel of a bar item (its grade name).
    /// </summary>
    internal class RebarBarData : NamedItem
    {
        /// <summary>
        /// A steel with the given name and no other data.
        /// </summary>
        public void SetDefault(string defaultName)
        {
            Reset();
            SetName(defaultName);
        }
    }

    /// <summary>
    /// One bar of a bar size: its length limits and its steel.
    /// </summary>
    internal class BarItem : NamedElement
    {
        private readonly double length;
        private readonly double minLength;
        private readonly double maxLength;
        private readonly RebarBarData steel;

        public BarItem()
            : this(0, 0, 0, new RebarBarData())
        {
        }

        public BarItem(double length, double minLength, double maxLength, RebarBarData steel)
        {
            this.length = length;
            this.minLength = minLength;
            this.maxLength = maxLength;
            this.steel = steel ?? new RebarBarData();
            SetName(this.steel.GetName());
        }

        public double BendDiameter;
        public double HookBendDiameter;
        public double StirrupBendDiameter;

        public double GetBendDiameter() { return BendDiameter; }
        public double GetHookBendDiameter() { return HookBendDiameter; }
        public double GetStirrupBendDiameter() { return StirrupBendDiameter; }

        public double GetLength() { return length; }
        public double GetMinLength() { return minLength; }
        public double GetMaxLength() { return maxLength; }

        /// <summary>
        /// The steel of the bar; GetMaterial, GetSteel, GetBar and GetDefinition all name it.
        /// </summary>
        public RebarBarData GetSteel() { return steel; }
        public RebarBarData GetMaterial() { return steel; }
        public RebarBarData GetBar() { return steel; }
        public RebarBarData GetDefinition() { return steel; }
    }

    /// <summary>
    /// A bar size (named group of bar items) with its diameter.
    /// </summary>
    internal class BarBendingShape : NamedElement
    {
        private readonly double diameter;
        private readonly List<BarItem> items = new List<BarItem>();

        public BarBendingShape(string name, double diameter)
        {
            SetName(name);
            this.diameter = diameter;
        }

        public BarBendingShape(string name, double diameter, BarItem item)
            : this(name, diameter)
        {
            AddItem(item);
        }

        public double GetDiameter() { return diameter; }
        public string GetBarSize() { return GetName(); }
        public string GetSizeName() { return GetName(); }
        public void AddItem(BarItem item) { items.Add(item); }
        public BarItem GetItem(int index) { return items[index]; }
        public List<BarItem> GetItems() { return items; }
        public List<BarItem> GetBarItems() { return items; }
        public int IndexOfItem(BarItem item) { return items.IndexOf(item); }
    }

    /// <summary>
    /// Geometry of one bar as the calculation, the drawing and the hosts exchange it: its polyline
    /// (Points, x y z triples), bar definition, hooks, bends and orientation.
    /// </summary>
    internal class BarGeometry
    {
        public int BarIndex = -1;
        public int SegmentIndex = -1;
        public string Name = "";
        public string BarName = "";
        public string Grade = "";
        public string Material = "";
        public double Diameter;
        public double Size;
        public double BendDiameter;
        public double HookBendDiameter;
        public double BendRadius;
        public double BendRadiusStart;
        public double BendRadiusEnd;
        public double Cover;
        public double Offset;

        public int StartHook = -1;
        public int EndHook = -1;
        public int StartHookAngle;
        public int EndHookAngle;
        public double StartHookLength;
        public double EndHookLength;
        public int FirstHookAngle;
        public int SecondHookAngle;
        public double FirstHookLength;
        public double SecondHookLength;

        public int PointCount;
        public int InitialPointCount;
        public double[] Points = new double[0];
        public double[] InitialPoints = new double[0];
        public double[] Direction;
        public double[] Normal;
        public double[] Axis;
        public double[] DistributionDirection;
        public double[] Vector;
        public double[] Origin;
        public double[] ReferenceAxis;
        public double[] SecondaryDirection;
        public string SteelName = "";

        /// <summary>
        /// The first point of the polyline.
        /// </summary>
        public double[] StartPoint
        {
            get { return PointAt(0); }
        }

        /// <summary>
        /// The last point of the polyline.
        /// </summary>
        public double[] EndPoint
        {
            get { return PointAt(Points.Length / 3 - 1); }
        }

        private double[] PointAt(int index)
        {
            if (index < 0 || Points.Length < 3 * index + 3) return new double[3];
            return new double[] { Points[3 * index], Points[3 * index + 1], Points[3 * index + 2] };
        }

        public BarGeometry()
        {
        }

        /// <summary>
        /// Copies every value; the arrays are duplicated.
        /// </summary>
        public BarGeometry(BarGeometry other)
        {
            BarIndex = other.BarIndex; SegmentIndex = other.SegmentIndex;
            Name = other.Name; BarName = other.BarName; Grade = other.Grade; Material = other.Material;
            Diameter = other.Diameter; Size = other.Size; BendDiameter = other.BendDiameter; HookBendDiameter = other.HookBendDiameter; BendRadius = other.BendRadius;
            BendRadiusStart = other.BendRadiusStart; BendRadiusEnd = other.BendRadiusEnd; Cover = other.Cover; Offset = other.Offset;
            StartHook = other.StartHook; EndHook = other.EndHook;
            StartHookAngle = other.StartHookAngle; EndHookAngle = other.EndHookAngle;
            StartHookLength = other.StartHookLength; EndHookLength = other.EndHookLength;
            FirstHookAngle = other.FirstHookAngle; SecondHookAngle = other.SecondHookAngle;
            FirstHookLength = other.FirstHookLength; SecondHookLength = other.SecondHookLength;
            PointCount = other.PointCount; InitialPointCount = other.InitialPointCount;
            Points = Copy(other.Points); InitialPoints = Copy(other.InitialPoints);
            Direction = Copy(other.Direction); Normal = Copy(other.Normal); Axis = Copy(other.Axis);
            DistributionDirection = Copy(other.DistributionDirection); Vector = Copy(other.Vector);
            Origin = Copy(other.Origin); ReferenceAxis = Copy(other.ReferenceAxis); SecondaryDirection = Copy(other.SecondaryDirection);
            SteelName = other.SteelName;
        }

        protected static double[] Copy(double[] a)
        {
            return a == null ? null : (double[])a.Clone();
        }

        /// <summary>
        /// Takes the points (and the directions) into the coordinate system the transformation
        /// gives (its origin and basis in the present one), as the analysis program's export and
        /// import build theirs: about the footing's bottom centre, turned a quarter about Z.
        /// </summary>
        public void Transform(TransformDbl t)
        {
            for (int i = 0; i + 2 < Points.Length; i += 3)
            {
                double[] p = Apply(t, new double[] { Points[i], Points[i + 1], Points[i + 2] }, true);
                Points[i] = p[0]; Points[i + 1] = p[1]; Points[i + 2] = p[2];
            }
            if (Direction != null) Direction = Apply(t, Direction, false);
            if (Normal != null) Normal = Apply(t, Normal, false);
            if (Axis != null) Axis = Apply(t, Axis, false);
            if (DistributionDirection != null) DistributionDirection = Apply(t, DistributionDirection, false);
        }

        private static double[] Apply(TransformDbl t, double[] v, bool point)
        {
            return point ? REXGeomUtilityBase.TransformSinglePt2Local(v, t) : REXGeomUtilityBase.TransformVector2Local(v, t);
        }
    }

    /// <summary>
    /// The geometry of a stirrup or tie: a bar geometry whose polyline may be closed.
    /// </summary>
    internal class HookParametersRecord : BarGeometry
    {
        public bool IsClosed;
        public double[] AxisDirection;

        public HookParametersRecord()
        {
        }

        public HookParametersRecord(BarGeometry geometry)
            : base(geometry)
        {
            HookParametersRecord record = geometry as HookParametersRecord;
            if (record != null)
            {
                IsClosed = record.IsClosed;
                AxisDirection = Copy(record.AxisDirection);
            }
        }
    }

    /// <summary>
    /// One reinforcement element of the footing, as the drawing and bar placement read it: its
    /// geometry, its shape name and its placement.
    /// </summary>
    internal abstract class RebarElement
    {
        public string Label = "";
        public string ShapeName = "";
        public TransformDbl Placement = new TransformDbl();

        /// <summary>
        /// The element's geometry.
        /// </summary>
        public BarGeometry GetRebarParams()
        {
            return Params();
        }

        protected abstract BarGeometry Params();

        /// <summary>
        /// The element's geometry (as GetRebarParams).
        /// </summary>
        public BarGeometry GetGeometry()
        {
            return Params();
        }

        /// <summary>
        /// Replaces the element's geometry.
        /// </summary>
        public abstract void SetGeometry(BarGeometry value);

        public object Source;

        /// <summary>
        /// The shape's dimensions by name (A, B, C ...): the lengths of the polyline's legs.
        /// </summary>
        public void GetParameters(out SortedList<string, double> parameters)
        {
            parameters = new SortedList<string, double>();
            double[] legs = Legs();
            for (int i = 0; i < legs.Length; i++) parameters.Add(((char)('A' + i)).ToString(), legs[i]);
        }

        private double[] Legs()
        {
            double[] p = GetRebarParams().Points;
            int n = p.Length / 3;
            double[] legs = new double[Math.Max(0, n - 1)];
            for (int i = 0; i + 1 < n; i++)
            {
                double dx = p[3 * i + 3] - p[3 * i], dy = p[3 * i + 4] - p[3 * i + 1], dz = p[3 * i + 5] - p[3 * i + 2];
                legs[i] = Math.Sqrt(dx * dx + dy * dy + dz * dz);
            }
            return legs;
        }

        public bool MatchesShape(RebarElement other)
        {
            return other != null && ShapeName == other.ShapeName && GetRebarParams().BarName == other.GetRebarParams().BarName;
        }

        /// <summary>
        /// True when both elements have the same leg lengths (within 1e-5).
        /// </summary>
        public bool MatchesGeometry(RebarElement other)
        {
            double[] a = Legs(), b = other.Legs();
            if (a.Length != b.Length) return false;
            for (int i = 0; i < a.Length; i++)
                if (Math.Abs(a[i] - b[i]) > 1e-5) return false;
            return true;
        }

        public virtual void Transform(TransformDbl t)
        {
            Params().Transform(t);
        }
    }

    /// <summary>
    /// A reinforcement element that is a single bar.
    /// </summary>
    internal abstract class BarElement : RebarElement
    {
        /// <summary>
        /// A bar element's geometry is its stirrup/tie record.
        /// </summary>
        public new HookParametersRecord GetRebarParams()
        {
            return (HookParametersRecord)Params();
        }

        public BarGeometry ToBarGeometry()
        {
            return new BarGeometry(Params());
        }
    }

    /// <summary>
    /// A bar read from a host or from the calculation, kept with its stirrup/tie record.
    /// </summary>
    internal class RebarBar : BarElement
    {
        private HookParametersRecord record;

        public RebarBar(HookParametersRecord record)
        {
            this.record = record;
            Label = record.Name;
        }

        public RebarBar(BarGeometry geometry)
            : this(new HookParametersRecord(geometry))
        {
        }

        public string Name
        {
            get { return record.Name; }
        }

        public HookParametersRecord GetRecord() { return record; }
        public HookParametersRecord GetHookParameters() { return record; }
        public HookParametersRecord GetParameters() { return record; }
        public void SetRecord(HookParametersRecord value) { record = value; }
        public override void SetGeometry(BarGeometry value) { record = value as HookParametersRecord ?? new HookParametersRecord(value); }
        public void SetHook(HookParametersRecord value) { record = value; }
        protected override BarGeometry Params() { return record; }

        /// <summary>
        /// Moves the bar so that its first point is the placement origin and keeps the offset in
        /// the placement.
        /// </summary>
        public void Normalize()
        {
            if (record.Points.Length < 3) return;
            double[] origin = { record.Points[0], record.Points[1], record.Points[2] };
            for (int i = 0; i + 2 < record.Points.Length; i += 3)
            {
                record.Points[i] -= origin[0];
                record.Points[i + 1] -= origin[1];
                record.Points[i + 2] -= origin[2];
            }
            Placement.Origin = origin;
        }

        /// <summary>
        /// True when both bars have a point in common (within 1e-5).
        /// </summary>
        public bool Overlaps(RebarBar other)
        {
            double[] a = record.Points, b = other.record.Points;
            for (int i = 0; i + 2 < a.Length; i += 3)
                for (int j = 0; j + 2 < b.Length; j += 3)
                    if (Math.Abs(a[i] - b[j]) < 1e-5 && Math.Abs(a[i + 1] - b[j + 1]) < 1e-5 && Math.Abs(a[i + 2] - b[j + 2]) < 1e-5)
                        return true;
            return false;
        }
    }

    /// <summary>
    /// A bar kept by its geometry (main bars, dowels, links and anchors).
    /// </summary>
    internal class BarEntry : RebarElement
    {
        private BarGeometry geometry;

        public BarEntry()
            : this(new BarGeometry())
        {
        }

        public BarEntry(string name)
            : this(new BarGeometry())
        {
            geometry.Name = name;
            Label = name;
        }

        public BarEntry(BarGeometry geometry)
        {
            this.geometry = geometry;
            Label = geometry.Name;
        }

        public string Name
        {
            get { return geometry.Name; }
        }

        public override void SetGeometry(BarGeometry value) { geometry = value; }
        protected override BarGeometry Params() { return geometry; }
        public HookParametersRecord ToHookParameters() { return new HookParametersRecord(geometry); }
    }

    /// <summary>
    /// One stretch of a distribution: from Offset, Count bars Spacing apart over Length; as a leg of
    /// a bar's path, from StartPoint to EndPoint. A value (the placement fills the entries of a new
    /// array in place).
    /// </summary>
    internal struct CurveSegment
    {
        public double Offset;
        public double Length;
        public double Spacing;
        public int Count;
        public double StartOffset;
        public double Radius;
        public double[] StartPoint;
        public double[] EndPoint;

        public void Initialize(double offset, double length, double spacing, int count)
        {
            Offset = offset;
            Length = length;
            Spacing = spacing;
            Count = count;
        }
    }

    /// <summary>
    /// How bars are distributed: a list of curve segments.
    /// </summary>
    internal class DistributionSet
    {
        protected CurveSegment[] segments;

        public DistributionSet()
            : this(new CurveSegment[0])
        {
        }

        public DistributionSet(CurveSegment[] segments)
        {
            this.segments = segments ?? new CurveSegment[0];
        }

        public CurveSegment[] GetSegments() { return segments; }
        public CurveSegment[] Segments() { return segments; }
        public CurveSegment[] GetOldData() { return segments; }
        public int SegmentCount() { return segments.Length; }
    }

    /// <summary>
    /// The distribution that goes with one bar of a bar set (an empty one for a single bar).
    /// </summary>
    internal class CurveEntry : DistributionSet
    {
        public CurveEntry()
        {
        }

        public CurveEntry(CurveSegment[] segments)
            : base(segments)
        {
        }

        public CurveSegment[] GetHookValues() { return segments; }

        /// <summary>
        /// Number of bars the distribution holds (over all its segments).
        /// </summary>
        public int GetHookCount()
        {
            int count = 0;
            foreach (CurveSegment s in segments) count += s.Count;
            return count;
        }

        public int GetDiametersCount() { return segments.Length; }
    }

    /// <summary>
    /// The bars of a footing read from a host: main bars, dowels, pedestal bars, stirrups (as
    /// records) and links/anchors (as geometries), each list with the distributions that go with
    /// it by index.
    /// </summary>
    internal class BarSetBase
    {
        protected bool dataEnabled;
        protected readonly List<RebarBar> barItems = new List<RebarBar>();
        protected readonly List<BarEntry> linkItems = new List<BarEntry>();
        protected readonly List<RebarElement> anchorItems = new List<RebarElement>();
        protected readonly List<BarEntry> secondaryBarEntries = new List<BarEntry>();
        protected readonly List<CurveEntry> hookItems = new List<CurveEntry>();
        protected readonly List<CurveEntry> linkHooks = new List<CurveEntry>();
        protected readonly List<CurveEntry> stirrupHooks = new List<CurveEntry>();
        protected readonly List<CurveEntry> curveItems = new List<CurveEntry>();
        protected readonly List<CurveEntry> firstCurves = new List<CurveEntry>();
        protected readonly List<CurveEntry> secondCurves = new List<CurveEntry>();
        protected readonly List<CurveEntry> singleCurves = new List<CurveEntry>();

        public bool DataEnabled() { return dataEnabled; }
        public void SetDataEnabled(bool value) { dataEnabled = value; }

        public bool HasBars()
        {
            return barItems.Count > 0 || linkItems.Count > 0 || anchorItems.Count > 0;
        }

        public void Reset()
        {
            barItems.Clear(); linkItems.Clear(); anchorItems.Clear();
            secondaryBarEntries.Clear();
            hookItems.Clear(); linkHooks.Clear(); stirrupHooks.Clear(); curveItems.Clear();
            firstCurves.Clear(); secondCurves.Clear(); singleCurves.Clear();
        }

        public List<RebarBar> BarItems() { return barItems; }
        public List<RebarBar> BarItemsList() { return barItems; }
        public List<RebarBar> GetRebarBars() { return barItems; }
        public List<BarEntry> LinkItems() { return linkItems; }
        public List<BarEntry> LinkItemsList() { return linkItems; }
        public List<RebarElement> AnchorItems() { return anchorItems; }
        // the handlers' names of the computed main bars and dowels (one entry per bar of the
        // calculation's main bars, in its order), which the generation, the export and the bar
        // placement read as LinkItems and AnchorItems
        public List<BarEntry> MainBarsList() { return linkItems; }
        public List<BarEntry> GetMainBarEntries() { return linkItems; }
        public List<BarEntry> MainItemsList() { return linkItems; }
        public List<RebarElement> DowelItemsList() { return anchorItems; }
        public List<RebarElement> PedestalBarsList() { return anchorItems; } // the pier's dowels, which the export reads as anchors
        public List<BarEntry> GetSecondaryBarEntries() { return secondaryBarEntries; }
        public List<CurveEntry> HookItems() { return hookItems; }
        public List<CurveEntry> HookItemsList() { return hookItems; }
        public List<CurveEntry> LinkHooks() { return linkHooks; }
        public List<CurveEntry> LinkHooksList() { return linkHooks; }
        public List<CurveEntry> StirrupHooksList() { return stirrupHooks; }
        public List<CurveEntry> CurveItemsList() { return curveItems; }
        public List<CurveEntry> GetFirstCurveSet() { return firstCurves; }
        public List<CurveEntry> GetSecondCurveSet() { return secondCurves; }
        public List<CurveEntry> GetSingleCurves() { return singleCurves; }
    }

    /// <summary>
    /// The secondary bars (stirrups/ties read as records, other bars as geometries). The placement
    /// and drawing read bars with their distributions: BarItems with HookItems/BarDistributions,
    /// StirrupItems (the geometries) with StirrupHooks/StirrupDistributions.
    /// </summary>
    internal class SecondaryBarSet : BarSetBase
    {
        public List<BarEntry> StirrupItems() { return linkItems; }
        public List<CurveEntry> StirrupHooks() { return linkHooks; }
        public List<CurveEntry> StirrupDistributions() { return linkHooks; }
        public List<CurveEntry> BarDistributions() { return hookItems; }
    }
}
