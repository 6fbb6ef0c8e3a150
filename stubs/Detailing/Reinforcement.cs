// Stand-in for the reinforcement module services of the detailing host (Autodesk.SOLRADEX.Reinforcement, the
// "Rbcr" .NET API: data and editors of bars, distributions, descriptions, tables and elements, the job
// settings, and the bar and wire-fabric norm tables). The host's interfaces are plain classes here, working on
// the stand-in drawing database.
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.StandIn;

namespace Autodesk.SOLRADEX.Reinforcement
{
    public class IRbcrDotData
    {
        internal readonly DataBag Bag;
        public IRbcrDotData(DataBag bag) { Bag = bag; }
        public IRbcrDotAttribute GetAttribute(object attribute, int index = -1) { return new IRbcrDotAttribute(Bag.Attribute(attribute, index)); }
        public int GetAttributeNumber(object attribute) { return Bag.Count(attribute); }
        public bool SetAttributeNumber(object attribute, int number) { return Bag.SetCount(attribute, number); }
    }

    public class IRbcrDotAttribute
    {
        internal readonly ValueBag Values;
        public IRbcrDotAttribute(ValueBag values) { Values = values; }

        public double GetDoubleValue(object parameter, int index = -1) { return Values.Get<double>(parameter, index); }
        public int GetLongValue(object parameter, int index = -1) { return Values.Get<int>(parameter, index); }
        public string GetStringValue(object parameter, int index = -1) { return Values.Get<string>(parameter, index) ?? string.Empty; }
        public int GetObjectIdValue(object parameter, int index = -1) { return Values.Get<int>(parameter, index); }
        public RbctDotPoint3d GetPoint3dValue(object parameter, int index = -1) { return Values.Get<RbctDotPoint3d>(parameter, index) ?? new RbctDotPoint3d(); }
        public IRbcrDotData GetDataPointerValue(object parameter, int index = -1)
        {
            DataBag d = Values.Get<DataBag>(parameter, index);
            if (d == null) Values.Set(parameter, d = new DataBag(ValueBag.Key(parameter)), index);
            return new IRbcrDotData(d);
        }

        public bool SetDoubleValue(object parameter, double value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetLongValue(object parameter, int value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetStringValue(object parameter, string value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetObjectIdValue(object parameter, int value, int index = -1) { return Values.Set(parameter, value, index); }
        public bool SetPoint3dValue(object parameter, RbctDotPoint3d value, int index = -1) { return Values.Set(parameter, new RbctDotPoint3d(value), index); }
        public bool SetParamNum(object parameter, int number) { return Values.SetCount(parameter, number); }
    }

    /// <summary>Opens a reinforcement object (SetId + Open) or makes a new one (Create).</summary>
    public class IRbcrDotDbEditor
    {
        private readonly DrawingDatabase db;
        private readonly string kind;
        private DataBag data;
        private int id;

        internal IRbcrDotDbEditor(DrawingDatabase db, string kind)
        {
            this.db = db; this.kind = kind;
            data = new DataBag(kind);
        }

        public void SetId(int id) { this.id = id; }

        public bool Open(bool forWrite = false)
        {
            DrawingEntity e = db.Get(id);
            if (e == null) return false;
            data = e.Data;
            return true;
        }

        /// <summary>Closing the editor draws what was written: a bar's nodes get their local frame (see DrawnBar).</summary>
        public bool Close()
        {
            DrawnBar(data);
            return true;
        }

        /// <summary>
        /// What the host works out when it draws a bar from its node points (attribute 515,
        /// point 608, bend point 609, third point 610 of a round bar): the bar's local frame
        /// (origin at the first node, X the horizontal direction of the first segment that has
        /// one, else global X; Z global Z; Y = X x Z) and each node's points in that frame; a node's
        /// cover switches (612, 613) are on unless written off.
        /// </summary>
        private static void DrawnBar(DataBag data)
        {
            int nodes = data.Count(eRBCR_ATT.RBCR_ATT_RNF_AGN);
            if (nodes == 0 || !data.Attribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, 0).Has(eRBCR_PAR._608))
                return;
            List<RbctDotPoint3d> points = new List<RbctDotPoint3d>();
            for (int i = 0; i < nodes; i++)
                points.Add(data.Attribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, i).Get<RbctDotPoint3d>(eRBCR_PAR._608) ?? new RbctDotPoint3d());
            RbctDotPoint3d origin = points[0];
            double[] x = { 1.0, 0.0, 0.0 };
            List<RbctDotPoint3d> along = new List<RbctDotPoint3d>(points);
            ValueBag first = data.Attribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, 0);
            foreach (eRBCR_PAR p in new[] { eRBCR_PAR._609, eRBCR_PAR._610 })
                if (first.Has(p)) along.Add(first.Get<RbctDotPoint3d>(p));
            foreach (RbctDotPoint3d p in along)
            {
                double dx = p.x - origin.x, dy = p.y - origin.y, l = Math.Sqrt(dx * dx + dy * dy);
                if (l > 1e-9) { x = new[] { dx / l, dy / l, 0.0 }; break; }
            }
            double[] y = { x[1], -x[0], 0.0 };
            ValueBag frame = data.Attribute(eRBCR_ATT.RBCR_ATT_RNF_YT);
            frame.Set(eRBCR_PAR.RBCR_PAR_PFG_03A5_PI, new RbctDotPoint3d(origin));
            frame.Set(eRBCR_PAR.RBCR_PAR_PFG_03A5_P30, new RbctDotPoint3d(x[0], x[1], x[2]));
            Func<RbctDotPoint3d, RbctDotPoint3d> local = p =>
            {
                double dx = p.x - origin.x, dy = p.y - origin.y, dz = p.z - origin.z;
                return new RbctDotPoint3d(dx * x[0] + dy * x[1], dx * y[0] + dy * y[1], dz);
            };
            for (int i = 0; i < nodes; i++)
            {
                ValueBag node = data.Attribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, i);
                node.Set(eRBCR_PAR.RBCR_PAR_RNF_YO, local(points[i]));
                node.Set(eRBCR_PAR.RBCR_PAR_RNF_ARC, node.Has(eRBCR_PAR._609) ? 1 : 0);
                if (node.Has(eRBCR_PAR._609)) node.Set(eRBCR_PAR.RBCR_PAR_RNF_YI, local(node.Get<RbctDotPoint3d>(eRBCR_PAR._609)));
                if (node.Has(eRBCR_PAR._610)) node.Set(eRBCR_PAR.RBCR_PAR_RNF_XO, local(node.Get<RbctDotPoint3d>(eRBCR_PAR._610)));
                if (!node.Has(eRBCR_PAR._612)) node.Set(eRBCR_PAR._612, 1);
                if (!node.Has(eRBCR_PAR._613)) node.Set(eRBCR_PAR._613, 1);
            }
        }

        public int Create()
        {
            DrawingEntity e = db.Add(kind, "RbcrMdl" + kind, data);
            id = e.Id;
            return id;
        }

        public bool Erase() { return db.Remove(id); }
        public IRbcrDotData GetData() { return new IRbcrDotData(data); }
        /// <summary>The common (CAD) data of the entity.</summary>
        public IRbcrDotData GetEntityData() { return new IRbcrDotData(data); }
        public bool RefreshEntity() { return db.Get(id) != null; }
        public bool RefreshObject() { return db.Get(id) != null; }
    }

    /// <summary>Association of reinforcement objects (data only).</summary>
    public class IRbcrDotAssociationCtrl
    {
        private readonly DataBag data;
        internal IRbcrDotAssociationCtrl(DataBag data) { this.data = data; }
        public IRbcrDotData GetData() { return new IRbcrDotData(data); }
    }

    public class IRbcrDotDescriptionStyleIterator
    {
        private readonly List<DrawingEntity> styles;
        private int pos;
        internal IRbcrDotDescriptionStyleIterator(List<DrawingEntity> styles) { this.styles = styles; }
        public void Reset() { pos = 0; }
        public bool IsEnd() { return pos >= styles.Count; }
        public void Next() { pos++; }
        public string Name { get { return IsEnd() ? string.Empty : styles[pos].Text; } }
        public IRbcrDotData GetData() { return new IRbcrDotData(IsEnd() ? new DataBag() : styles[pos].Data); }
    }

    public class IRbcrDotDbEditService
    {
        private readonly DetailingHost host;
        internal IRbcrDotDbEditService(DetailingHost host) { this.host = host; }

        public IRbcrDotAssociationCtrl CreateAssociationCtrl(eRBCR_OBJ type) { return new IRbcrDotAssociationCtrl(new DataBag(type.ToString())); }
        public IRbcrDotBarNormDbCtrl CreateBarNormDbCtrl() { return new IRbcrDotBarNormDbCtrl(host.Database.BarNorm); }
        public IRbcrDotNetNormDbCtrl CreateNetNormDbCtrl() { return new IRbcrDotNetNormDbCtrl(host.Database.NetNorm); }

        /// <summary>Styles of a description family: the drawing's DESCRIPTION_STYLE entities whose data name is the family.</summary>
        public IRbcrDotDescriptionStyleIterator CreateDescriptionStyleIterator(string family)
        {
            return new IRbcrDotDescriptionStyleIterator(host.Database.OfKind("DESCRIPTION_STYLE").FindAll(e => e.Data.Name == family));
        }

        public eRBCR_OBJ ObjectType(int id)
        {
            DrawingEntity e = host.Database.Get(id);
            eRBCR_OBJ t;
            return e != null && Enum.TryParse(e.Kind, out t) ? t : eRBCR_OBJ._default;
        }
    }

    /// <summary>Edits an element (a concrete member that owns reinforcement) or an element group.</summary>
    public class IRbcrDotElEditor
    {
        private readonly DrawingDatabase db;
        private readonly string kind;
        private DataBag data;
        private int id;

        internal IRbcrDotElEditor(DrawingDatabase db, string kind) { this.db = db; this.kind = kind; data = new DataBag(kind); }

        public void SetId(int id) { this.id = id; }

        public bool Open(bool forWrite = false)
        {
            DrawingEntity e = db.Get(id);
            if (e == null) return false;
            data = e.Data;
            return true;
        }

        public bool Close() { return true; }

        public int Create()
        {
            DrawingEntity e = db.Add(kind, kind, data);
            id = e.Id;
            return id;
        }

        public bool AddMember(int member)
        {
            DrawingEntity e = db.Get(id);
            if (e == null) return false;
            if (!e.Members.Contains(member)) e.Members.Add(member);
            return true;
        }

        public IRbcrDotData GetData() { return new IRbcrDotData(data); }
    }

    public class IRbcrDotElGroupEditor : IRbcrDotElEditor
    {
        internal IRbcrDotElGroupEditor(DrawingDatabase db) : base(db, "ELEMENT_GROUP") { }
    }

    public class IRbcrDotElEditService
    {
        private readonly DetailingHost host;
        internal IRbcrDotElEditService(DetailingHost host) { this.host = host; }

        public IRbcrDotElEditor CreateElementEditor(eRBCR_ELEDITOR mode) { return new IRbcrDotElEditor(host.Database, "ELEMENT"); }
        public IRbcrDotElGroupEditor CreateGroupEditor(eRBCR_ELEDITOR mode) { return new IRbcrDotElGroupEditor(host.Database); }

        public IRbctDotIterator CreateElementIterator()
        {
            return new IRbctDotIterator(host.Database.OfKind("ELEMENT").ConvertAll(e => e.Id));
        }

        /// <summary>The group that new elements go to: the last element group of the drawing (0: none).</summary>
        public int GetActiveGroup()
        {
            List<DrawingEntity> g = host.Database.OfKind("ELEMENT_GROUP");
            return g.Count == 0 ? 0 : g[g.Count - 1].Id;
        }
    }

    public class IRbcrDotJobSettings
    {
        private readonly DataBag settings;
        internal IRbcrDotJobSettings(DataBag settings) { this.settings = settings; }

        /// <summary>Unit settings, read as attributes (eRBCR_ATT.*UNITS*).</summary>
        public IRbcrDotData Units
        {
            get
            {
                ValueBag v = settings.Attribute("RBCR_JOB_UNITS");
                DataBag d = v.Get<DataBag>("DATA");
                if (d == null)
                {
                    v.Set("DATA", d = new DataBag("RBCR_JOB_UNITS"));
                    // a new drawing's units (metric): dimensions, cover and spacing in cm, lengths
                    // in m, areas in cm2, masses in kg
                    SetUnit(d, eRBCR_ATT.eRBCR_ATTRIB_UNITS_DIMENSION, "cm");
                    SetUnit(d, eRBCR_ATT.eRBCR_ATTRIB_UNITS_COVER, "cm");
                    SetUnit(d, eRBCR_ATT.eRBCR_ATTRIB_UNITS_SPACING, "cm");
                    SetUnit(d, eRBCR_ATT.eRBCR_ATTRIB_UNITS_LENGTH, "m");
                    SetUnit(d, eRBCR_ATT.eRBCR_ATTRIB_UNITS_AREA, "cm2");
                    SetUnit(d, eRBCR_ATT.eRBCR_ATTRIB_UNITS_MASS, "kg");
                }
                return new IRbcrDotData(d);
            }
        }

        private static void SetUnit(DataBag units, eRBCR_ATT kind, string name)
        {
            units.Attribute(kind).Set(eRBCR_PAR.eRBCR_PARAM_UNITS_LENGTH_NAME, name);
        }

        public RbcrJobMaterials Materials { get { return new RbcrJobMaterials(settings.Attribute("RBCR_JOB_MATERIALS")); } }
        public RbcrJobNorms Norms { get { return new RbcrJobNorms(settings.Attribute("RBCR_JOB_NORMS")); } }
        public RbcrJobBarStyle BarStyle { get { return new RbcrJobBarStyle(settings.Attribute("RBCR_JOB_BARSTYLE")); } }
        public RbcrJobBarOptions BarOptions { get { return new RbcrJobBarOptions(settings.Attribute("RBCR_JOB_BAROPTIONS")); } }
    }

    public class RbcrJobMaterials
    {
        private readonly ValueBag v;
        internal RbcrJobMaterials(ValueBag v) { this.v = v; }
        public int ConcreteClass { get { return v.Get<int>("ConcreteClass"); } set { v.Set("ConcreteClass", value); } }
        public string BarDataBaseFile { get { return v.Get<string>("BarDataBaseFile") ?? string.Empty; } set { v.Set("BarDataBaseFile", value); } }
        public string MeshDataBaseFile { get { return v.Get<string>("MeshDataBaseFile") ?? string.Empty; } set { v.Set("MeshDataBaseFile", value); } }
        public string MashReinfSteelClaas { get { return v.Get<string>("MashReinfSteelClaas") ?? string.Empty; } set { v.Set("MashReinfSteelClaas", value); } }
        public string LongReinfSteelClass { get { return v.Get<string>("LongReinfSteelClass") ?? string.Empty; } set { v.Set("LongReinfSteelClass", value); } }
        public string TranReinfSteelClass { get { return v.Get<string>("TranReinfSteelClass") ?? string.Empty; } set { v.Set("TranReinfSteelClass", value); } }
        public string DistReinfSteelClass { get { return v.Get<string>("DistReinfSteelClass") ?? string.Empty; } set { v.Set("DistReinfSteelClass", value); } }
        public double ReinforcementCover { get { return v.Get<double>("ReinforcementCover"); } set { v.Set("ReinforcementCover", value); } }
        public double ReinforcementCoverBS { get { return v.Get<double>("ReinforcementCoverBS"); } set { v.Set("ReinforcementCoverBS", value); } }
        public double LongReinfSteelBend { get { return v.Get<double>("LongReinfSteelBend"); } set { v.Set("LongReinfSteelBend", value); } }
        public double TranReinfSteelBend { get { return v.Get<double>("TranReinfSteelBend"); } set { v.Set("TranReinfSteelBend", value); } }
        public double DistReinfSteelBend { get { return v.Get<double>("DistReinfSteelBend"); } set { v.Set("DistReinfSteelBend", value); } }
    }

    public class RbcrJobNorms
    {
        private readonly ValueBag v;
        internal RbcrJobNorms(ValueBag v) { this.v = v; }
        public string Reinforce { get { return v.Get<string>("Reinforce") ?? string.Empty; } set { v.Set("Reinforce", value); } }
        public int ReinforceSeismic { get { return v.Get<int>("ReinforceSeismic"); } set { v.Set("ReinforceSeismic", value); } }
        public string Drawing { get { return v.Get<string>("Drawing") ?? string.Empty; } set { v.Set("Drawing", value); } }
    }

    public class RbcrJobBarStyle
    {
        private readonly ValueBag v;
        internal RbcrJobBarStyle(ValueBag v) { this.v = v; }
        public string SchapeDescription { get { return v.Get<string>("SchapeDescription") ?? string.Empty; } set { v.Set("SchapeDescription", value); } }
        public string ViewDescription { get { return v.Get<string>("ViewDescription") ?? string.Empty; } set { v.Set("ViewDescription", value); } }
        public string SchemDescription { get { return v.Get<string>("SchemDescription") ?? string.Empty; } set { v.Set("SchemDescription", value); } }
    }

    public class RbcrJobBarOptions
    {
        private readonly ValueBag v;
        internal RbcrJobBarOptions(ValueBag v) { this.v = v; }
        public eRBCR_BAR_DRAW_MODE BarDrawMode { get { return (eRBCR_BAR_DRAW_MODE)v.Get<int>("BarDrawMode"); } set { v.Set("BarDrawMode", (int)value); } }
        public double BarDrawUnderFi { get { return v.Get<double>("BarDrawUnderFi"); } set { v.Set("BarDrawUnderFi", value); } }
        public double BarDrawUnderFiValue { get { return v.Get<double>("BarDrawUnderFiValue"); } set { v.Set("BarDrawUnderFiValue", value); } }
    }
}
