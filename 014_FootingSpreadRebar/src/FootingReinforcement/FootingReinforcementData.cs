using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using Autodesk.REX.Common;
using REX.Common;
using REX.DReinfFootingSpread;
using Geometry;
using Measurement;

namespace FootingReinforcement
{
    /// <summary>
    /// The spread-footing module's data: footing geometry, the element identity, the bar choices of
    /// each reinforcement part (bottom bars, top bars, dowel spacing, pier stirrups), the bars read
    /// from the analysis program or drawing (BarSets and SecondaryBars), the bar catalog and where
    /// the data came from.
    /// </summary>
    internal class FootingReinforcementData : RebarLayout
    {
        /// <summary>
        /// Version of the stored data last loaded (9, the version OnSave writes, until data is
        /// loaded); files older than 8 are read without the hook catalog, older than 9 without
        /// the parts' bar and hook choices.
        /// </summary>
        public static double FileVersion = 9;

        /// <summary>
        /// Centimetres per base length unit (metres): covers are kept in base units and shown in
        /// centimetres.
        /// </summary>
        public const double UnitScale = 100.0;

        public DataGeometry Geometry = new DataGeometry();
        public IdentityData Identity = new IdentityData();
        public BarEntryList Entries = new BarEntryList();
        public BottomBarParams BottomBars = new BottomBarParams();
        public TopBarParams TopBars = new TopBarParams();
        public SpacingParams Spacing = new SpacingParams();
        public StirrupParams Stirrups = new StirrupParams();
        public PartParams GeometryLink = new PartParams();
        public ReinforcementCatalog Catalog = new CatalogEntry();

        public eSourceProgram SourceProgram;
        public string ProgramName = "";
        public string DesignCode = "";
        public string Comment = "";
        public string BarDatabaseName = "";
        public string ShapeDatabaseName = "";
        public bool PinSupports;
        public int LoadCount;
        public bool IsCustom;
        public bool IsLoaded;

        private bool needsRebarUpdate;

        public FootingReinforcementData(REXExtension Ext)
            : base(Ext)
        {
            VersionCurrent = 9L;
        }

        /// <summary>
        /// The bar parts' defaults, before any stored data is loaded (the engine sets them on
        /// creation): a cover of 5 cm (2 in) on every face, mats and pier stirrups at 20 cm (8 in);
        /// the dowels keep the cover from the column faces. A page or the stored data replaces them.
        /// </summary>
        protected override void OnSetDefaults(REXUnitsSystemType UnitsSystem)
        {
            bool metric = UnitsSystem == REXUnitsSystemType.Metric;
            double cover = metric ? 0.05 : 0.0508;
            double spacing = metric ? 0.2 : 0.2032;
            BottomBars.Cover = TopBars.Cover = cover;
            BottomBars.Spacing = TopBars.Spacing = spacing;
            Spacing.CoverLimit = cover;
            Stirrups.Cover = Stirrups.MinSpacing = cover;
            Stirrups.SpacingValue = spacing;
        }

        /// <summary>
        /// What a later run reads back from the footing (BIM host) or the drawing file (detailing
        /// host): where the data came from, the databases, the flags of the run, the parts' values,
        /// the ids of the rebars created on the footing (the catalog's indexes) and the parts' bar
        /// and hook choices by name (the pages and the run find them in the catalog again).
        /// OnLoad reads in this order.
        /// </summary>
        protected override bool OnSave(ref System.IO.BinaryWriter Data)
        {
            Data.Write((int)SourceProgram);
            Data.Write(ProgramName);
            Data.Write(DesignCode);
            Data.Write(Comment);
            Data.Write(BarDatabaseName);
            Data.Write(ShapeDatabaseName);
            Data.Write(PinSupports);
            Data.Write(IsCustom);
            Data.Write(IsManualOverride);
            foreach (PartParams part in new PartParams[] { BottomBars, TopBars, Spacing, Stirrups })
                foreach (double value in new double[] { part.Cover, part.EdgeX, part.EdgeY, part.Length, part.Spacing })
                    Data.Write(value);
            Data.Write(BottomBars.IsDoubleLayer);
            Data.Write(BottomBars.IsTrapezoid);
            Data.Write(Spacing.IsStandard);
            Data.Write(Spacing.ModeIndex);
            Data.Write(Spacing.BarCount);
            Data.Write(Spacing.CountValue);
            Data.Write(Spacing.SpacingCount);
            Data.Write(Spacing.CoverLimit);
            Data.Write(Spacing.MinLength);
            Data.Write(Spacing.MaxLength);
            Data.Write(Stirrups.IsAutoSpacing);
            Data.Write(Stirrups.MinSpacing);
            Data.Write(Stirrups.SpacingValue);
            Data.Write(Catalog.IsEnabled);
            Data.Write(Catalog.IndexCount());
            foreach (int id in Catalog.GetIndexes())
                Data.Write(id);
            foreach (PartParams part in new PartParams[] { BottomBars, TopBars, Spacing, Stirrups })
                foreach (string name in new string[] { part.LayoutName, part.BarName, part.HookName, part.SecondaryLayoutName, part.SecondaryBarName, part.SecondaryHookName })
                    Data.Write(name ?? "");
            return true;
        }

        protected override bool OnLoad(ref System.IO.BinaryReader Data)
        {
            FileVersion = VersionLoaded;
            // data stored before version 8 holds only the header: the defaults stay
            if (VersionLoaded < 8L)
                return true;
            SourceProgram = (eSourceProgram)Data.ReadInt32();
            ProgramName = Data.ReadString();
            DesignCode = Data.ReadString();
            Comment = Data.ReadString();
            BarDatabaseName = Data.ReadString();
            ShapeDatabaseName = Data.ReadString();
            PinSupports = Data.ReadBoolean();
            IsCustom = Data.ReadBoolean();
            IsManualOverride = Data.ReadBoolean();
            foreach (PartParams part in new PartParams[] { BottomBars, TopBars, Spacing, Stirrups })
            {
                part.Cover = Data.ReadDouble();
                part.EdgeX = Data.ReadDouble();
                part.EdgeY = Data.ReadDouble();
                part.Length = Data.ReadDouble();
                part.Spacing = Data.ReadDouble();
            }
            BottomBars.IsDoubleLayer = Data.ReadBoolean();
            BottomBars.IsTrapezoid = Data.ReadBoolean();
            Spacing.IsStandard = Data.ReadBoolean();
            Spacing.ModeIndex = Data.ReadInt32();
            Spacing.BarCount = Data.ReadInt32();
            Spacing.CountValue = Data.ReadInt32();
            Spacing.SpacingCount = Data.ReadInt32();
            Spacing.CoverLimit = Data.ReadDouble();
            Spacing.MinLength = Data.ReadDouble();
            Spacing.MaxLength = Data.ReadDouble();
            Stirrups.IsAutoSpacing = Data.ReadBoolean();
            Stirrups.MinSpacing = Data.ReadDouble();
            Stirrups.SpacingValue = Data.ReadDouble();
            Catalog.IsEnabled = Data.ReadBoolean();
            // the rebars' ids of a later footing read in the same run (LoadCount not zeroed) join
            // those read before
            if (LoadCount == 0)
                Catalog.ClearIndexes();
            for (int count = Data.ReadInt32(); count > 0; count--)
                Catalog.AddIndex(Data.ReadInt32());
            LoadCount = Catalog.IndexCount();
            if (VersionLoaded < 9L)
                return true;
            foreach (PartParams part in new PartParams[] { BottomBars, TopBars, Spacing, Stirrups })
            {
                part.LayoutName = Data.ReadString();
                part.BarName = Data.ReadString();
                part.HookName = Data.ReadString();
                part.SecondaryLayoutName = Data.ReadString();
                part.SecondaryBarName = Data.ReadString();
                part.SecondaryHookName = Data.ReadString();
            }
            return true;
        }

        /// <summary>
        /// True when the data names a bar database of its own.
        /// </summary>
        public bool HasBarDatabase()
        {
            return !string.IsNullOrEmpty(BarDatabaseName);
        }

        public bool NeedsRebarUpdate()
        {
            return needsRebarUpdate;
        }

        public void SetNeedsRebarUpdate(bool value)
        {
            needsRebarUpdate = value;
        }

        /// <summary>
        /// Forgets the bars read from the analysis program or drawing.
        /// </summary>
        public void ClearLoaded()
        {
            BarSets.Reset();
            SecondaryBars.Reset();
            LoadCount = 0;
            IsLoaded = false;
        }

        /// <summary>
        /// Adds the two standard entries: a standard bar and a stirrup tie.
        /// </summary>
        public void PopulateBarEntries(string standardBarName, string stirrupTieName)
        {
            Entries.Items.Add(new BarEntry { GroupName = "Standard", BarName = standardBarName });
            Entries.Items.Add(new BarEntry { GroupName = "StirrupTie", BarName = stirrupTieName });
        }

        /// <summary>
        /// The catalog distance nearest to the given length; null when the catalog has none.
        /// </summary>
        public NamedDistance FindNearestHook(ReadOnlyCollection<NamedDistance> distances, double length)
        {
            NamedDistance best = null;
            foreach (NamedDistance d in distances)
                if (best == null || Math.Abs(d.distance - length) < Math.Abs(best.distance - length)) best = d;
            return best;
        }

        /// <summary>
        /// Fills the combo with the catalog diameters and selects the given one. False when the
        /// catalog has none or the given one is not among them.
        /// </summary>
        public bool FillHookCombo(Autodesk.REX.Controls.REXComboBox combo, ReadOnlyCollection<NamedDistance> diameters, NamedDistance selected)
        {
            combo.Items.Clear();
            int index = -1;
            for (int i = 0; i < diameters.Count; i++)
            {
                combo.Items.Add(diameters[i].GetName());
                if ((object)selected != null && diameters[i] == selected) index = i;
            }
            if (index < 0) return false;
            combo.SelectedIndex = index;
            return true;
        }

        /// <summary>
        /// Brings the stored values in line with another host and units system: data read from
        /// another host is taken as not yet placed there, so the rebars are regenerated.
        /// </summary>
        public void HandleInterfaceChange(REXInterfaceType product, REXUnitsSystemType unitsSystem)
        {
            if (LoadedProductType != product) SetNeedsRebarUpdate(true);
        }

        /// <summary>
        /// Keeps the footing's base point with the geometry: for data that comes from another
        /// program than the host, the first point of the context's bottom outline (where the
        /// footing stands in the host) becomes the geometry's reference point.
        /// </summary>
        public void ApplyBasePoint(REXExtension ext, GenerationContext context, bool fromReference, eSourceProgram source, eSourceProgram host)
        {
            if (!fromReference || source == host) return;
            double[] outline = context.BottomOutline ?? context.BasePoints;
            if (outline != null && outline.Length >= 3)
                Geometry.BottomRefPt = new double[] { outline[0], outline[1], outline[2] };
        }

        /// <summary>
        /// The footing as the analysis program describes it: footing dx0 x dy0 with heights ct
        /// (total) and cb (base slab), pier dxp x dyp of height Hofp set off by Isk/Ikn, the top
        /// (trapezoid) part HofTopp high and DofTopp wide, Int the pier's edge distance. False when
        /// the footing has no size.
        /// </summary>
        public static bool ComputeSectionOffsets(DataGeometry g, bool check, out double dx0, out double dy0, out double ct, out double cb,
            out double HofTopp, out double dxp, out double dyp, out double Isk, out double Ikn, out double DofTopp, out double Hofp, out double Int)
        {
            bool trapezoid = g.typeFooting == TypeFooting.TRAPEZOID;
            dx0 = g.L_Bottom;
            dy0 = g.B_Bottom;
            ct = trapezoid ? g.HTrap : g.H;
            cb = trapezoid ? g.HaddTrap : g.Hadd;
            HofTopp = ct - cb;
            dxp = g.typeColumn == TypeColumn.CIRCLE ? 2 * g.Rad : g.L_Column;
            dyp = g.typeColumn == TypeColumn.CIRCLE ? 2 * g.Rad : g.B_Column;
            Isk = g.Xt;
            Ikn = g.Yt;
            DofTopp = g.L_Top;
            Hofp = g.Hs;
            Int = g.B_Top;
            return !check || (dx0 > 0 && dy0 > 0 && ct > 0);
        }

        /// <summary>
        /// The inverse of ComputeSectionOffsets, with the analysis program's pier type (1: round
        /// pier), element count and rotation.
        /// </summary>
        public static DataGeometry BuildGeometry(bool withColumn, double dx0, double dy0, double ct, double cb, double HofTopp, double dxp, double dyp,
            double Isk, double Ikn, double DofTopp, double Hofp, double Int, bool trapezoid, bool tSection, int pierType, int elementCount, double rotation)
        {
            DataGeometry g = new DataGeometry();
            g.typeFooting = trapezoid ? TypeFooting.TRAPEZOID : (tSection ? TypeFooting.T_SECTION : TypeFooting.RECTANGLE);
            g.typeColumn = !withColumn ? TypeColumn.NULL : (pierType == 1 ? TypeColumn.CIRCLE : TypeColumn.RECTANGLE);
            g.L_Bottom = dx0;
            g.B_Bottom = dy0;
            if (trapezoid) { g.HTrap = ct; g.HaddTrap = cb; }
            g.H = ct;
            g.Hadd = cb;
            g.L_Column = dxp;
            g.B_Column = dyp;
            g.Rad = pierType == 1 ? dxp / 2 : 0;
            g.Xt = Isk;
            g.Yt = Ikn;
            g.Xc = dx0 - Isk - dxp;
            g.Yc = dy0 - Ikn - dyp;
            g.L_Top = DofTopp;
            g.B_Top = Int;
            g.Hs = Hofp;
            g.Ang = rotation;
            g.NumberOfElements = elementCount;
            return g;
        }

        /// <summary>
        /// Element identity: its name, how many identical elements, and whether to add elements or
        /// reinforcement to the host.
        /// </summary>
        internal class IdentityData
        {
            public string Name = "";
            public int Count = 1;
            public bool AddElement;
            public bool AddReinf;

            public void SetDefault(REXInterfaceType product, REXUnitsSystemType unitsSystem)
            {
                SetDefault();
            }

            public void SetDefault()
            {
                Name = "";
                Count = 1;
                AddElement = false;
                AddReinf = false;
            }
        }

        /// <summary>
        /// A bar type found in the host model: group (style), hook, size and its quantity and
        /// length.
        /// </summary>
        internal class BarEntry
        {
            public string GroupName = "";
            public string HookName = "";
            public string DiameterText = "";
            public string BarName = "";
            public double Diameter;
            public int Count;
            public double Length;
        }

        internal class BarEntryList
        {
            public List<BarEntry> Items = new List<BarEntry>();
        }

        /// <summary>
        /// Bar choice of one reinforcement part: its bar size (Layout) and bar (BarChoice), hook
        /// angles (BarType, HookType), the same for the second direction, and the part's sizes.
        /// </summary>
        internal class PartParams
        {
            public BarBendingShape Layout;
            public BarItem BarChoice;
            /// <summary>The bar chosen: another name of BarChoice.</summary>
            public BarItem Bar { get { return BarChoice; } set { BarChoice = value; } }
            public PolarSegment BarType;
            public PolarSegment HookType;
            public NamedDistance HookChoice;
            public BarBendingShape SecondaryLayout;
            public BarItem SecondaryBarChoice;
            public PolarSegment SecondaryBarType;
            public NamedDistance SecondaryHookChoice;
            public NamedDistance ExtraHookChoice;

            public string LayoutName = "";
            public string BarName = "";
            public string HookName = "";
            public string SecondaryLayoutName = "";
            public string SecondaryBarName = "";
            public string SecondaryHookName = "";
            public string SecondaryName = "";

            public double Cover;
            public double EdgeX;
            public double EdgeY;
            public double Length;
            public double Spacing;
            /// <summary>The bar of the first direction: the secondary choice (laid first, as the bar sets list it).</summary>
            public BarItem FirstDirection { get { return SecondaryBarChoice; } set { SecondaryBarChoice = value; } }
            /// <summary>The bar of the second direction: the main choice.</summary>
            public BarItem SecondDirection { get { return BarChoice; } set { BarChoice = value; } }
            public bool IsDefined;

            private bool changed;

            /// <summary>
            /// Marks the part as changed, so the pages and the next run read it again.
            /// </summary>
            public void Refresh()
            {
                changed = true;
            }

            public void Update()
            {
                changed = false;
            }

            /// <summary>
            /// Takes the changes as applied.
            /// </summary>
            public void Apply()
            {
                changed = false;
            }

            /// <summary>
            /// Takes the changes as applied for the host and units system; a part with no bar chosen
            /// gets the given steel.
            /// </summary>
            public void Apply(REXInterfaceType product, REXUnitsSystemType unitsSystem, string steelName)
            {
                if (BarChoice == null)
                {
                    RebarBarData steel = new RebarBarData();
                    steel.SetName(steelName);
                    BarChoice = new BarItem(0, 0, 0, steel);
                }
                changed = false;
            }

            public bool IsChanged()
            {
                return changed;
            }
        }

        internal class BottomBarParams : PartParams
        {
            public bool IsDoubleLayer;
            public bool IsTrapezoid;
        }

        internal class TopBarParams : PartParams
        {
        }

        /// <summary>
        /// The dowels: their number, spacing count and length limits.
        /// </summary>
        internal class SpacingParams : PartParams
        {
            public int BarCount;
            public int CountValue;
            public int SpacingCount;
            public int ModeIndex;
            public double CoverLimit;
            public double MinLength;
            public double MaxLength;
            public bool IsStandard = true;
        }

        /// <summary>
        /// The pier stirrups: spacing limits and the choices of the stirrup page.
        /// </summary>
        internal class StirrupParams : PartParams
        {
            public double MinSpacing;
            private double maxSpacing;
            public double SpacingValue;
            public bool IsAutoSpacing = true;
            public string HookNameAlt = "";
            public int Index;
            public int BarIndex;
            public int HookIndex;
            public int LayoutIndex;
            public int SecondaryIndex;
            public int SpacingIndex;

            /// <summary>
            /// Twice the cover: the least spacing of the stirrups.
            /// </summary>
            public double DoubleCover()
            {
                return 2 * Cover;
            }

            /// <summary>
            /// The greatest spacing: the one set, else the larger of the current and least spacing.
            /// </summary>
            public double MaxStirrupSpacing()
            {
                return maxSpacing > 0 ? maxSpacing : Math.Max(SpacingValue, MinSpacing);
            }

            public double MaxSpacing()
            {
                return MaxStirrupSpacing();
            }

            public void SetMaxSpacing(double value)
            {
                maxSpacing = value;
            }

            /// <summary>
            /// The cover the stirrups keep from the pier faces.
            /// </summary>
            public double BaseCover()
            {
                return Cover;
            }
        }

        /// <summary>
        /// The bar catalog (bar sizes, hook angles, hook diameters and lengths) and the ids of the
        /// host rebars that belong to the footing.
        /// </summary>
        internal class ReinforcementCatalog
        {
            private static readonly ReadOnlyCollection<PolarSegment> staticAngles = new ReadOnlyCollection<PolarSegment>(new List<PolarSegment>
            {
                new PolarSegment("90", 90, 0.0), new PolarSegment("135", 135, 0.0), new PolarSegment("180", 180, 0.0)
            });

            protected List<BarBendingShape> shapes = new List<BarBendingShape>();
            protected List<PolarSegment> angles = new List<PolarSegment>();
            protected List<NamedDistance> diameters = new List<NamedDistance>();
            protected List<NamedDistance> distances = new List<NamedDistance>();
            protected List<int> indexes = new List<int>();

            public bool IsEnabled = true;

            public void Reset()
            {
                shapes.Clear();
                angles.Clear();
                diameters.Clear();
                distances.Clear();
                indexes.Clear();
            }

            public void CopyFrom(ReinforcementCatalog other)
            {
                if (other == null) return;
                shapes = new List<BarBendingShape>(other.shapes);
                angles = new List<PolarSegment>(other.angles);
                diameters = new List<NamedDistance>(other.diameters);
                distances = new List<NamedDistance>(other.distances);
                indexes = new List<int>(other.indexes);
                IsEnabled = other.IsEnabled;
            }

            public void ClearShapes() { shapes.Clear(); }
            public void ClearAngles() { angles.Clear(); }
            public void ClearDistances() { distances.Clear(); }
            public void AddShape(BarBendingShape shape) { shapes.Add(shape); }
            public void AddAngle(PolarSegment angle) { angles.Add(angle); }
            public void AddDiameter(NamedDistance diameter) { diameters.Add(diameter); }
            public void AddDistance(NamedDistance distance) { distances.Add(distance); }
            public ReadOnlyCollection<BarBendingShape> GetShapes() { return shapes.AsReadOnly(); }
            public ReadOnlyCollection<PolarSegment> GetAngles() { return angles.AsReadOnly(); }
            public ReadOnlyCollection<PolarSegment> GetStaticAngles() { return staticAngles; }
            public ReadOnlyCollection<NamedDistance> GetDiameters() { return diameters.AsReadOnly(); }
            public NamedDistance GetDiameter(int index) { return diameters[index]; }
            public ReadOnlyCollection<NamedDistance> GetDistances() { return distances.AsReadOnly(); }
            public int GetBarCount() { return shapes.Count; }
            public int IndexOfShape(BarBendingShape shape) { return shapes.IndexOf(shape); }
            public int IndexOfAngle(PolarSegment angle) { return angles.IndexOf(angle); }
            public int IndexOfDiameter(NamedDistance diameter) { return diameters.IndexOf(diameter); }

            public void ClearIndexes() { indexes.Clear(); }
            public void AddIndex(int id) { indexes.Add(id); }
            public List<int> GetIndexes() { return indexes; }
            public int IndexCount() { return indexes.Count; }
            public int GetIndexAt(int index) { return indexes[index]; }
        }

        /// <summary>
        /// The catalog together with the element it was read for: count of elements and the first
        /// element's bar.
        /// </summary>
        internal class CatalogEntry : ReinforcementCatalog
        {
            public int Index;
            public string LayoutName = "";
            public string BarName = "";
            public string BarLabel = "";
            public double Diameter;
            public bool IsCurved;
            public bool IsHooked;
        }
    }
}
