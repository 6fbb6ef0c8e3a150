// Stand-in for the formwork module services of the detailing host (Autodesk.SOLRADEX.Formwork, the "Rbcx" .NET
// API: object data editors and the services for storeys, planes, walls, slabs, beams, openings, sections,
// materials and contours). The host's interfaces are plain classes here, working on the stand-in drawing
// database; formwork objects are its entities (kind = the eRBCX_OBJ member or STOREY/PLANE/MATERIAL/...).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Formwork.Enums;
using Autodesk.SOLRADEX.Formwork.Enums.Profile;
using Autodesk.SOLRADEX.Formwork.Geometry;
using Autodesk.SOLRADEX.Formwork.Objects;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.StandIn;

namespace Autodesk.SOLRADEX.Formwork
{
    public class IRbcxDotData
    {
        internal readonly DataBag Bag;
        public IRbcxDotData(DataBag bag) { Bag = bag; }

        private ValueBag A(eRBCX_ATT att, int index = -1) { return Bag.Attribute(att, index); }

        private static bool Read<T>(ValueBag v, eRBCX_PAR par, ref T value, int index = -1)
        {
            if (v.Get(par, index) == null) return false;
            value = v.Get<T>(par, index);
            return true;
        }

        public IRbcxDotAttribute GetAttribute(eRBCX_ATT att, int index = -1) { return new IRbcxDotAttribute(A(att, index)); }
        public bool GetAttribute(eRBCX_ATT att, ref IRbcxDotAttribute attribute) { attribute = new IRbcxDotAttribute(A(att)); return true; }
        public bool GetAttributeNumber(eRBCX_ATT att, ref int number) { number = Bag.Count(att); return true; }
        public bool SetAttributeNumber(eRBCX_ATT att, int number) { return Bag.SetCount(att, number); }

        public bool GetDoubleValue(eRBCX_ATT att, eRBCX_PAR par, ref double value, int index = -1) { return Read(A(att), par, ref value, index); }
        public bool GetLongValue(eRBCX_ATT att, eRBCX_PAR par, ref int value, int index = -1) { return Read(A(att), par, ref value, index); }
        public bool GetEnumValue(eRBCX_ATT att, eRBCX_PAR par, ref int value, int index = -1) { return Read(A(att), par, ref value, index); }
        public bool GetObjectIdValue(eRBCX_ATT att, eRBCX_PAR par, ref int value, int index = -1) { return Read(A(att), par, ref value, index); }

        public bool GetDataPointerValue(eRBCX_ATT att, eRBCX_PAR par, ref IRbcxDotData value, int index = -1)
        {
            ValueBag v = A(att);
            DataBag d = v.Get<DataBag>(par, index);
            if (d == null) v.Set(par, d = new DataBag(par.ToString()), index);
            value = new IRbcxDotData(d);
            return true;
        }

        public bool SetDoubleValue(eRBCX_ATT att, eRBCX_PAR par, double value, int index = -1) { return A(att).Set(par, value, index); }
        public bool SetLongValue(eRBCX_ATT att, eRBCX_PAR par, int value, int index = -1) { return A(att).Set(par, value, index); }
        public bool SetEnumValue(eRBCX_ATT att, eRBCX_PAR par, Enum value, int index = -1) { return A(att).Set(par, Convert.ToInt32(value), index); }
        public bool SetObjectIdValue(eRBCX_ATT att, eRBCX_PAR par, int value, int index = -1) { return A(att).Set(par, value, index); }
        public bool SetPoint2dValue(eRBCX_ATT att, eRBCX_PAR par, RbctDotPoint2d value, int index = -1) { return A(att).Set(par, new RbctDotPoint2d(value), index); }
    }

    public class IRbcxDotAttribute
    {
        internal readonly ValueBag Values;
        public IRbcxDotAttribute(ValueBag values) { Values = values; }

        private bool Read<T>(eRBCX_PAR par, ref T value, int index)
        {
            if (Values.Get(par, index) == null) return false;
            value = Values.Get<T>(par, index);
            return true;
        }

        public bool GetDoubleValue(eRBCX_PAR par, ref double value, int index = -1) { return Read(par, ref value, index); }
        public bool GetLongValue(eRBCX_PAR par, ref int value, int index = -1) { return Read(par, ref value, index); }
        public bool GetEnumValue(eRBCX_PAR par, ref int value, int index = -1) { return Read(par, ref value, index); }
        public bool GetObjectIdValue(eRBCX_PAR par, ref int value, int index = -1) { return Read(par, ref value, index); }
        public bool GetStringValue(eRBCX_PAR par, ref string value, int index = -1) { return Read(par, ref value, index); }
        public bool GetPoint2dValue(eRBCX_PAR par, ref RbctDotPoint2d value, int index = -1) { return Read(par, ref value, index); }

        public bool SetEnumValue(eRBCX_PAR par, Enum value, int index = -1) { return Values.Set(par, Convert.ToInt32(value), index); }
        public bool SetPoint2dValue(eRBCX_PAR par, RbctDotPoint2d value, int index = -1) { return Values.Set(par, new RbctDotPoint2d(value), index); }
    }

    /// <summary>Opens (SetId + Open) or creates (Create) a formwork object of one type.</summary>
    public class IRbcxDotIDataEditor
    {
        private readonly DrawingDatabase db;
        private readonly eRBCX_OBJ type;
        private DataBag data;
        private int id;

        internal IRbcxDotIDataEditor(DrawingDatabase db, eRBCX_OBJ type) { this.db = db; this.type = type; data = new DataBag(type.ToString()); }

        public void SetId(int id) { this.id = id; }

        /// <summary>A new object of the editor's type, in the storey that the user works in (SetActiveStorey).</summary>
        public int Create()
        {
            // the object's kind is its object type (OBJ_...), the type its editor was made for
            string kind = Array.Find(Enum.GetNames(typeof(eRBCX_OBJ)), n => n.StartsWith("OBJ_") && Enum.Parse(typeof(eRBCX_OBJ), n).Equals(type)) ?? type.ToString();
            DrawingEntity e = db.Add(kind, "RbcxMdl" + kind, data);
            object storey = db.Settings.Attribute("RBCX").Get("ACTIVE_STOREY");
            if (storey != null)
                e.Values["Storey"] = storey;
            id = e.Id;
            return id;
        }

        public bool Open(bool forWrite)
        {
            DrawingEntity e = db.Get(id);
            if (e == null) return false;
            data = e.Data;
            return true;
        }

        /// <summary>Removes the opened object from the drawing.</summary>
        public bool Erase() { return db.Remove(id); }

        public bool Close() { return true; }
        public IRbcxDotData GetData() { return new IRbcxDotData(data); }
    }

    /// <summary>Opens a stored formwork object (section, plane, material) by id.</summary>
    public class IRbcxDotDbObjectEditor
    {
        private readonly DrawingDatabase db;
        private DataBag data;
        internal IRbcxDotDbObjectEditor(DrawingDatabase db) { this.db = db; }

        public bool Open(int id, bool forWrite)
        {
            DrawingEntity e = db.Get(id);
            data = e == null ? null : e.Data;
            return e != null;
        }

        public bool Close() { return true; }
        public IRbcxDotData GetData() { return data == null ? null : new IRbcxDotData(data); }
    }

    public class IRbcxDotDbEditService
    {
        private readonly DetailingHost host;
        internal IRbcxDotDbEditService(DetailingHost host) { this.host = host; }
        public IRbcxDotIDataEditor CreateIDataEditor(eRBCX_OBJ type, eRBCX_EDITOR editor) { return new IRbcxDotIDataEditor(host.Database, type); }
    }

    public class IRbcxDotJobSettings
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotJobSettings(DrawingDatabase db) { this.db = db; }
        public RbcxJobUnits Units { get { return new RbcxJobUnits(db); } }
    }

    public class RbcxJobUnits
    {
        private readonly DrawingDatabase db;
        internal RbcxJobUnits(DrawingDatabase db) { this.db = db; }
        /// <summary>The work unit of lengths ("m", "cm", "mm").</summary>
        public string WorkUnits { get { return db.WorkUnit; } }
    }

    /// <summary>Storeys: STOREY entities (Values: Height, Name) in order from the ground up.</summary>
    public class IRbcxDotStoreyService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotStoreyService(DrawingDatabase db) { this.db = db; }

        public List<int> GetStoreys() { return db.OfKind("STOREY").ConvertAll(e => e.Id); }
        public int GetGroundStorey() { List<int> s = GetStoreys(); return s.Count == 0 ? 0 : s[0]; }

        public int AddStorey(double height)
        {
            DrawingEntity e = db.Add("STOREY", "RbcxStorey");
            e.Values["Height"] = height;
            e.Text = "Storey " + db.OfKind("STOREY").Count;
            // its top plane a height above the highest plane of the storeys below (the first storey's bottom plane too)
            double bottom = 0.0;
            foreach (DrawingEntity p in db.OfKind("PLANE"))
                bottom = Math.Max(bottom, Convert.ToDouble(p.Values["Elevation"]));
            foreach (double z in db.OfKind("PLANE").Count == 0 ? new[] { bottom, bottom + height } : new[] { bottom + height })
            {
                DrawingEntity plane = db.Add("PLANE", "RbcxPlane");
                plane.Values["Storey"] = e.Id;
                plane.Values["Elevation"] = z;
            }
            return e.Id;
        }

        public string GetStoreyName(int storey) { DrawingEntity e = db.Get(storey); return e == null ? null : e.Text; }

        /// <summary>A storey's height: the storeys stand on each other, so its top plane and the planes above it move by the change.</summary>
        public bool SetStoreyHeight(int storey, double height)
        {
            DrawingEntity e = db.Get(storey);
            if (e == null) return false;
            int top = 0, bottom = 0;
            if (GetTopAndBottomStoreyPlanes(storey, ref top, ref bottom))
            {
                double z = Convert.ToDouble(db.Get(top).Values["Elevation"]), change = height - Convert.ToDouble(e.Values["Height"]);
                foreach (DrawingEntity p in db.OfKind("PLANE").FindAll(p => Convert.ToDouble(p.Values["Elevation"]) >= z))
                    p.Values["Elevation"] = Convert.ToDouble(p.Values["Elevation"]) + change;
            }
            e.Values["Height"] = height;
            return true;
        }

        public void SetActiveStorey(int storey) { db.Settings.Attribute("RBCX").Set("ACTIVE_STOREY", storey); }

        public List<int> GetStoreyPlanes(int storey)
        {
            return db.OfKind("PLANE").FindAll(p => p.Values.ContainsKey("Storey") && (int)p.Values["Storey"] == storey).ConvertAll(p => p.Id);
        }

        /// <summary>The planes at the top and at the bottom of a storey (0 where there is none).</summary>
        public bool GetTopAndBottomStoreyPlanes(int storey, ref int top, ref int bottom)
        {
            top = bottom = 0;
            double lo = double.MaxValue, hi = double.MinValue;
            foreach (int p in GetStoreyPlanes(storey))
            {
                double z = Convert.ToDouble(db.Get(p).Values["Elevation"]);
                if (z < lo) { lo = z; bottom = p; }
                if (z > hi) { hi = z; top = p; }
            }
            return top != 0 || bottom != 0;
        }
    }

    /// <summary>Horizontal planes (levels): PLANE entities (Values: Storey, Elevation; Text: name).</summary>
    public class IRbcxDotPlaneService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotPlaneService(DrawingDatabase db) { this.db = db; }

        public int AddHorizontalPlane(int storey, string name, double elevation)
        {
            DrawingEntity e = db.Add("PLANE", "RbcxPlane");
            e.Text = name;
            e.Values["Storey"] = storey;
            e.Values["Elevation"] = elevation;
            e.Data.Attribute(eRBCX_ATT.ATN_RASDLEVEL_NAME).Set(eRBCX_PAR.PAN_RASDLEVEL_NAME, name);
            return e.Id;
        }

        public List<int> GetPlanes(bool includeDead) { return db.OfKind("PLANE").ConvertAll(e => e.Id); }

        public bool GetHorizontalPlaneAbsoluteOffset(int plane, ref double offset)
        {
            DrawingEntity e = db.Get(plane);
            if (e == null || !e.Values.ContainsKey("Elevation")) return false;
            offset = Convert.ToDouble(e.Values["Elevation"]);
            return true;
        }

        public IRbcxDotDbObjectEditor GetPlaneEditor() { return new IRbcxDotDbObjectEditor(db); }
    }

    public class IRbcxDotBuildingService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotBuildingService(DrawingDatabase db) { this.db = db; }

        /// <summary>The building's offset: its planes move with it, the lowest (the ground storey's bottom) to the offset.</summary>
        public bool SetBuildingOffset(double offset)
        {
            List<DrawingEntity> planes = db.OfKind("PLANE");
            double change = planes.Count == 0 ? 0 : offset - planes.ConvertAll(p => Convert.ToDouble(p.Values["Elevation"])).Min();
            foreach (DrawingEntity p in planes)
                p.Values["Elevation"] = Convert.ToDouble(p.Values["Elevation"]) + change;
            return db.Settings.Attribute("RBCX").Set("BUILDING_OFFSET", offset);
        }
    }

    /// <summary>Materials: MATERIAL entities holding a Material object.</summary>
    public class IRbcxDotMaterialService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotMaterialService(DrawingDatabase db) { this.db = db; }

        public int AddMaterial(Material material)
        {
            DrawingEntity e = db.Add("MATERIAL", "RbcxMaterial");
            material.Id = e.Id;
            e.Values["Object"] = material;
            e.Text = material.Name;
            return e.Id;
        }

        public Material GetMaterial(int id) { DrawingEntity e = db.Get(id); return e == null ? null : e.Values["Object"] as Material; }
        public List<Material> GetMaterials() { return db.OfKind("MATERIAL").ConvertAll(e => (Material)e.Values["Object"]); }
        public List<int> GetMaterialsId() { return db.OfKind("MATERIAL").ConvertAll(e => e.Id); }
        public IRbcxDotDbObjectEditor GetMaterialEditor() { return new IRbcxDotDbObjectEditor(db); }
    }

    /// <summary>Profile sections of beams and columns: PROFILE_SECTION entities holding a ProfileSectionParametric.</summary>
    public class IRbcxDotProfileSectionService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotProfileSectionService(DrawingDatabase db) { this.db = db; }

        /// <summary>
        /// A new section, kept as the drawing keeps a section's data: its name (eFwfmAttSectProf) and
        /// its type and dimensions (eFwfmAttSectDimensions: outer width and height, web and flange).
        /// </summary>
        public int AddSection(ProfileSectionParametric section)
        {
            DrawingEntity e = db.Add("PROFILE_SECTION", "RbcxProfileSection");
            e.Values["Object"] = section;
            e.Text = section.Name;
            e.Data.Attribute(eRBCX_ATT.eFwfmAttSectProf).Set(eRBCX_PAR.eFwfmParNameSection, section.Name);
            ValueBag dimensions = e.Data.Attribute(eRBCX_ATT.eFwfmAttSectDimensions);
            ProfileSectionL l = section as ProfileSectionL;
            ProfileSectionT t = section as ProfileSectionT;
            SectionType type = section is ProfileSectionRectangular ? SectionType.Rectangular : section is ProfileSectionRound ? SectionType.Circular
                : l != null ? SectionType.L : t != null ? SectionType.T : SectionType.None;
            dimensions.Set(eRBCX_PAR.eFwfmParTypeSection, (int)type);
            if (type == SectionType.None)
                return e.Id;
            dimensions.Set(eRBCX_PAR.eFwfmParWidth, section.Width);
            dimensions.Set(eRBCX_PAR.eFwfmParHeight, section.Height);
            dimensions.Set(eRBCX_PAR.eFwfmParWidthWeb, l != null ? (double)l.b : t != null ? (double)t.b : 0.0);
            dimensions.Set(eRBCX_PAR.eFwfmParWidthFlange, l != null ? (double)l.h : t != null ? (double)t.h : 0.0);
            return e.Id;
        }

        /// <summary>Name, width and height of a section (its bounding extents).</summary>
        public bool GetProfileNameAndExtents(int id, ref string name, ref double width, ref double height)
        {
            DrawingEntity e = db.Get(id);
            ProfileSectionParametric s = e == null ? null : e.Values["Object"] as ProfileSectionParametric;
            if (s == null) return false;
            name = s.Name;
            width = s.Width;
            height = s.Height;
            return true;
        }

        public IRbcxDotDbObjectEditor GetSectionEditor() { return new IRbcxDotDbObjectEditor(db); }
    }

    /// <summary>Sections of openings: OPENING_SECTION entities holding an OpeningSection.</summary>
    public class IRbcxDotOpeningSectionService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotOpeningSectionService(DrawingDatabase db) { this.db = db; }

        public int AddOpeningSection(OpeningSection section)
        {
            DrawingEntity e = db.Add("OPENING_SECTION", "RbcxOpeningSection");
            e.Values["Object"] = section;
            e.Text = section.Name;
            return e.Id;
        }

        public OpeningSection GetOpeningSection(int id) { DrawingEntity e = db.Get(id); return e == null ? null : e.Values["Object"] as OpeningSection; }

        public Contour GetOpeningSectionBody(int id)
        {
            OpeningSection s = GetOpeningSection(id);
            return s == null ? null : s.Body();
        }

        public bool GetOpeningSectionExtents(int id, ref RbctDotPoint2d min, ref RbctDotPoint2d max)
        {
            Contour c = GetOpeningSectionBody(id);
            return c != null && IRbcxDotContourService.Extents(c, ref min, ref max);
        }
    }

    /// <summary>Openings of walls and slabs: OPENING entities holding a WallOpening or SlabOpening.</summary>
    public class IRbcxDotOpeningService
    {
        private readonly DetailingHost host;
        private readonly DrawingDatabase db;
        internal IRbcxDotOpeningService(DetailingHost host) { this.host = host; db = host.Database; }

        private int Add(object opening)
        {
            DrawingEntity e = db.Add("OPENING", "RbcxOpening");
            e.Values["Object"] = opening;
            return e.Id;
        }

        public int AddWallOpening(WallOpening opening) { return Add(opening); }
        public int AddSlabOpening(SlabOpening opening) { return Add(opening); }
        public WallOpening GetWallOpening(int id) { DrawingEntity e = db.Get(id); return e == null ? null : e.Values["Object"] as WallOpening; }
        public IRbcxDotDbEditService GetEditorService() { return new IRbcxDotDbEditService(host); }
        public SlabOpening GetSlabOpening(int id) { DrawingEntity e = db.Get(id); return e == null ? null : e.Values["Object"] as SlabOpening; }
    }

    public class IRbcxDotContourService
    {
        internal static bool Extents(Contour c, ref RbctDotPoint2d min, ref RbctDotPoint2d max)
        {
            if (c.Count == 0) return false;
            min = new RbctDotPoint2d(double.MaxValue, double.MaxValue);
            max = new RbctDotPoint2d(double.MinValue, double.MinValue);
            foreach (RbctDotPartSegment2d s in c)
            {
                List<RbctDotPoint2d> pts = new List<RbctDotPoint2d> { s.Start };
                RbctDotPartCircArc2d a = s as RbctDotPartCircArc2d;
                if (a != null) pts.Add(a.Middle);
                foreach (RbctDotPoint2d p in pts)
                {
                    min.x = Math.Min(min.x, p.x); min.y = Math.Min(min.y, p.y);
                    max.x = Math.Max(max.x, p.x); max.y = Math.Max(max.y, p.y);
                }
            }
            return true;
        }

        public bool GetExtents(Contour contour, ref RbctDotPoint2d min, ref RbctDotPoint2d max) { return contour != null && Extents(contour, ref min, ref max); }

        public Contour TransformBy(Contour contour, RbctDotMatrix3d matrix)
        {
            Contour r = new Contour();
            foreach (RbctDotPartSegment2d s in contour)
            {
                RbctDotPartSegment2d n;
                RbctDotPartCircArc2d a = s as RbctDotPartCircArc2d;
                if (a != null)
                {
                    RbctDotPartCircArc2d na = new RbctDotPartCircArc2d();
                    na.Middle = matrix.Apply(a.Middle.ToRbctDotPoint3d).ToRbctDotPoint2d;
                    n = na;
                }
                else n = new RbctDotPartLineSeg2d();
                n.Start = matrix.Apply(s.Start.ToRbctDotPoint3d).ToRbctDotPoint2d;
                r.Add(n);
            }
            return r;
        }
    }

    /// <summary>Wall widths (formwork styles): WIDTH entities (Values: Thickness).</summary>
    public class IRbcxDotWidthService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotWidthService(DrawingDatabase db) { this.db = db; }

        public int AddWidth(double thickness)
        {
            DrawingEntity e = db.Add("WIDTH", "RbcxWidth");
            e.Values["Thickness"] = thickness;
            return e.Id;
        }

        public bool GetThicknessOfWidth(int id, ref double thickness)
        {
            DrawingEntity e = db.Get(id);
            if (e == null || !e.Values.ContainsKey("Thickness")) return false;
            thickness = Convert.ToDouble(e.Values["Thickness"]);
            return true;
        }
    }

    public class IRbcxDotObsoleteService
    {
        public RbctDotMatrix3d GetInverseMatrix(RbctDotMatrix3d matrix) { return matrix.Inverse(); }
    }

    /// <summary>Axes and contours kept in an element's data (Values: Axis, PCurve, RCurve, Contour).</summary>
    public class IRbcxDotWallService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotWallService(DrawingDatabase db) { this.db = db; }
        public RbctDotSegment2d GetWallAxis(int wall) { DrawingEntity e = db.Get(wall); return e == null || !e.Values.ContainsKey("Axis") ? null : (RbctDotSegment2d)e.Values["Axis"]; }
    }

    public class IRbcxDotBeamService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotBeamService(DrawingDatabase db) { this.db = db; }

        private static RbctDotSegment2d Seg(DrawingEntity e, string key) { return e != null && e.Values.ContainsKey(key) ? (RbctDotSegment2d)e.Values[key] : null; }

        /// <summary>
        /// The beam's axis, with its placement and reference curves through the refs; a beam that the
        /// beam editor made has the line (or arc) of the points it was made with as all three.
        /// </summary>
        public RbctDotSegment2d GetBeamAxis(int beam, ref RbctDotSegment2d placementCurve, ref RbctDotSegment2d referenceCurve)
        {
            DrawingEntity e = db.Get(beam);
            RbctDotSegment2d made = e == null ? null : Made(e.Data.Attribute(eRBCX_ATT.IdCsV2ItemChainAddEnd));
            placementCurve = Seg(e, "PCurve") ?? made;
            referenceCurve = Seg(e, "RCurve") ?? made;
            return Seg(e, "Axis") ?? made;
        }

        /// <summary>The segment of a chain's points: start and last point, or start, middle and end point.</summary>
        private static RbctDotSegment2d Made(ValueBag chain)
        {
            RbctDotPoint2d start = chain.Get<RbctDotPoint2d>(eRBCX_PAR.eRbcxParStartPoint), middle = chain.Get<RbctDotPoint2d>(eRBCX_PAR.eRbcxParMiddlePoint);
            RbctDotPoint2d end = chain.Get<RbctDotPoint2d>(middle != null ? eRBCX_PAR.eRbcxParEndPoint : eRBCX_PAR.eRbcxParLastPoint);
            if (start == null || end == null)
                return null;
            return middle != null ? (RbctDotSegment2d)new RbctDotCircArc2d(start, middle, end) : new RbctDotLineSeg2d(start, end);
        }
    }

    public class IRbcxDotSlabService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotSlabService(DrawingDatabase db) { this.db = db; }
        public Contour GetSlabContour(int slab) { DrawingEntity e = db.Get(slab); return e == null || !e.Values.ContainsKey("Contour") ? null : (Contour)e.Values["Contour"]; }
    }

    /// <summary>Formwork elements (columns, beams, walls, slabs, footings) by storey (Values: Storey).</summary>
    public class IRbcxDotFormworkElementService
    {
        private readonly DrawingDatabase db;
        internal IRbcxDotFormworkElementService(DrawingDatabase db) { this.db = db; }

        private static bool IsElement(DrawingEntity e) { eRBCX_OBJ t; return Enum.TryParse(e.Kind, out t); }

        public List<int> GetStoreyFormworkElements(int storey, bool includeDead)
        {
            List<int> r = new List<int>();
            foreach (DrawingEntity e in db.Entities)
                if (IsElement(e) && e.Values.ContainsKey("Storey") && Convert.ToInt32(e.Values["Storey"]) == storey) r.Add(e.Id);
            return r;
        }

        public eRBCX_OBJ GetFormworkElementObjectType(int id)
        {
            DrawingEntity e = db.Get(id);
            eRBCX_OBJ t;
            return e != null && Enum.TryParse(e.Kind, out t) ? t : default(eRBCX_OBJ);
        }
    }

    public class IRbcxDotService
    {
        private readonly DetailingHost host;
        internal IRbcxDotService(DetailingHost host) { this.host = host; }
        private DrawingDatabase Db { get { return host.Database; } }

        public IRbcxDotBeamService GetBeamService() { return new IRbcxDotBeamService(Db); }
        public IRbcxDotBuildingService GetBuildingService() { return new IRbcxDotBuildingService(Db); }
        public IRbcxDotContourService GetContourService() { return new IRbcxDotContourService(); }
        public IRbcxDotFormworkElementService GetFormworkElementService() { return new IRbcxDotFormworkElementService(Db); }
        public IRbcxDotJobSettings GetJobSettings() { return new IRbcxDotJobSettings(Db); }
        public IRbcxDotMaterialService GetMaterialService() { return new IRbcxDotMaterialService(Db); }
        public IRbcxDotObsoleteService GetObsoleteService() { return new IRbcxDotObsoleteService(); }
        public IRbcxDotOpeningSectionService GetOpeningSectionService() { return new IRbcxDotOpeningSectionService(Db); }
        public IRbcxDotOpeningService GetOpeningService() { return new IRbcxDotOpeningService(host); }
        public IRbcxDotPlaneService GetPlaneService() { return new IRbcxDotPlaneService(Db); }
        public IRbcxDotProfileSectionService GetProfileSectionService() { return new IRbcxDotProfileSectionService(Db); }
        public IRbcxDotSlabService GetSlabService() { return new IRbcxDotSlabService(Db); }
        public IRbcxDotStoreyService GetStoreyService() { return new IRbcxDotStoreyService(Db); }
        public IRbcxDotWallService GetWallService() { return new IRbcxDotWallService(Db); }
        public IRbcxDotWidthService GetWidthService() { return new IRbcxDotWidthService(Db); }
    }
}
