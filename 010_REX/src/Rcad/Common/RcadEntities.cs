using System;
using System.Collections;
using System.Collections.Generic;
using Rcad.Common.Acad;
using Rcad.Common.Reinforcement;
using RBCTCOMSERVERLib;

namespace Rcad.Common.Acad
{
    /// <summary>
    /// A CAD entity that is described by a point list and drawn as one polyline in the model
    /// space of the drawing (closed outlines end where they start).
    /// </summary>
    public class RCADPolyline : RCADAcadEntity
    {
        private RCADPointArray points;
        private ELineType lineType;
        private bool hasLineType;

        internal RCADPolyline(RCADSystem _sys, string _sAreaName, RCADPointArray _points)
            : base(_sys, _sAreaName)
        {
            points = new RCADPointArray(_points);
        }

        internal RCADPolyline(RCADSystem _sys, string _sAreaName, RCADPointArray _points, ELineType _line)
            : this(_sys, _sAreaName, _points)
        {
            lineType = _line;
            hasLineType = true;
        }

        public RCADPointArray Points()
        {
            return points;
        }

        internal override long Draw()
        {
            try
            {
                IRbctAcadEntity objA = Model.AddPolyline(rcSys.Pref.Convert(points).ToArray());
                if (null == objA) return 0;
                objA.Layer = rcSys.RBCTService.GetLayerName(ERbctRCADLayerType.ERBCT_LAYER_TYPE_RCADSHAPE);
                objA.Color = ERbctAcadColor.acByLayer;
                objA.Linetype = hasLineType ? lineType.ToString() : "ByLayer";
                objA.LinetypeScale = rcSys.Pref.RBCR.LineScale;
                objA.Update();
                objID = objA.ObjectID;
                bIsDrawn = true;
                SetBoundary();
                rcSys.Trash.AddAcadObject(sAreaName, ID, EAcadObjectType.POLYLINE);
                return ID;
            }
            catch
            {
                return 0;
            }
        }
    }

    /// <summary>A hatched area inside a closed outline; scale 0 keeps the pattern's own scale.</summary>
    public class RCADHatch : RCADAcadEntity
    {
        private RCADPointArray points;
        private double scale;

        internal RCADHatch(RCADSystem _sys, string _sAreaName, RCADPointArray _points, double _scale)
            : base(_sys, _sAreaName)
        {
            points = new RCADPointArray(_points);
            scale = _scale;
        }

        internal override long Draw()
        {
            try
            {
                IRbctAcadEntity objA = Model.AddHatch(rcSys.Pref.Convert(points).ToArray(), scale);
                if (null == objA) return 0;
                objA.Layer = rcSys.RBCTService.GetLayerName(ERbctRCADLayerType.ERBCT_LAYER_TYPE_RCADSHAPE);
                objA.Color = ERbctAcadColor.acByLayer;
                objA.Update();
                objID = objA.ObjectID;
                bIsDrawn = true;
                SetBoundary();
                rcSys.Trash.AddAcadObject(sAreaName, ID, EAcadObjectType.HATCH);
                return ID;
            }
            catch
            {
                return 0;
            }
        }
    }

    /// <summary>
    /// An outline drawn with a zig-zag break mark of the given length in the middle of each
    /// segment.
    /// </summary>
    public class RCADZigZag : RCADAcadEntity
    {
        private RCADPointArray points;
        private double zigLength;

        internal RCADZigZag(RCADSystem _sys, string _sAreaName, RCADPointArray _points, double _zigLength)
            : base(_sys, _sAreaName)
        {
            points = new RCADPointArray(_points);
            zigLength = _zigLength;
        }

        /// <summary>The outline with a break mark (three points) inserted in the middle of every segment.</summary>
        internal RCADPointArray ZigZagPoints()
        {
            RCADPointArray result = new RCADPointArray();
            for (int i = 0; i < points.Count; i++)
            {
                result.Add(new RCADPoint(points[i]));
                if (i + 1 >= points.Count) break;
                RCADVector v = new RCADVector(points[i], points[i + 1]);
                if (v.Length <= 2.0 * zigLength) continue;
                RCADVector u = v.Unitary;
                RCADVector n = u.Normal;
                RCADPoint mid = points[i] + v * 0.5;
                result.Add(mid - u * (0.5 * zigLength));
                result.Add(mid + n * zigLength);
                result.Add(mid - n * zigLength);
                result.Add(mid + u * (0.5 * zigLength));
            }
            return result;
        }

        internal override long Draw()
        {
            RCADPolyline line = new RCADPolyline(rcSys, sAreaName, ZigZagPoints());
            objID = line.Draw();
            bIsDrawn = objID != 0;
            if (bIsDrawn) SetBoundary();
            return objID;
        }
    }

    /// <summary>A lean-concrete layer of the given thickness under an outline, drawn hatched.</summary>
    public class RCADLeanConcrete : RCADAcadEntity
    {
        private RCADPointArray points;
        private double thickness;

        internal RCADLeanConcrete(RCADSystem _sys, string _sAreaName, RCADPointArray _points, double _thickness)
            : base(_sys, _sAreaName)
        {
            points = new RCADPointArray(_points);
            thickness = _thickness;
        }

        internal override long Draw()
        {
            RCADPoint min = points.Min, max = points.Max;
            RCADPointArray layer = new RCADPointArray();
            layer.Add(new RCADPoint(min.X, min.Y - thickness, 0));
            layer.Add(new RCADPoint(max.X, min.Y - thickness, 0));
            layer.Add(new RCADPoint(max.X, min.Y, 0));
            layer.Add(new RCADPoint(min.X, min.Y, 0));
            layer.Add(new RCADPoint(min.X, min.Y - thickness, 0));
            RCADHatch hatch = new RCADHatch(rcSys, sAreaName, layer, 0);
            objID = hatch.Draw();
            bIsDrawn = objID != 0;
            if (bIsDrawn) SetBoundary();
            return objID;
        }
    }

    /// <summary>
    /// A CAD entity described by a named parameter list (text, dimension, symbols), created in the
    /// detailing host's drawing as an object of its kind with the parameters as its data.
    /// </summary>
    public abstract class RCADParamEntity : RCADAcadEntity
    {
        protected SortedList Params;
        private readonly string kind;

        protected RCADParamEntity(RCADSystem _sys, string _sAreaName, string _kind, SortedList _params)
            : base(_sys, _sAreaName)
        {
            kind = _kind;
            Params = _params == null ? new SortedList() : (SortedList)_params.Clone();
        }

        internal override long Draw()
        {
            try
            {
                objID = RCADParams.Create(rcSys, kind, Params);
                if (0 == objID) return 0;
                bIsDrawn = true;
                rcSys.Trash.AddAcadObject(sAreaName, ID, EAcadObjectType.TEXT);
                return ID;
            }
            catch
            {
                return 0;
            }
        }
    }

    public class RCADText : RCADParamEntity
    {
        internal RCADText(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "TEXT", _params)
        {
        }
    }

    /// <summary>A chain dimension: the points measured and the control flags are added in order.</summary>
    public class RCADDimension : RCADParamEntity
    {
        private readonly RCADPointArray points = new RCADPointArray();
        private readonly List<EDimCtrl> controls = new List<EDimCtrl>();

        internal RCADDimension(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "DIMENSION", _params)
        {
        }

        public void Add(RCADPoint point)
        {
            points.Add(new RCADPoint(point));
        }

        public void Add(EDimCtrl control)
        {
            controls.Add(control);
        }

        internal override long Draw()
        {
            Params["POINTS"] = rcSys.Pref.Convert(points).ToArray();
            Params["CONTROLS"] = controls.ToArray();
            return base.Draw();
        }
    }

    public class RCADSymbolAxis : RCADParamEntity
    {
        internal RCADSymbolAxis(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "AXIS", _params)
        {
        }
    }

    public class RCADSymbolLevel : RCADParamEntity
    {
        internal RCADSymbolLevel(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "LEVEL", _params)
        {
        }
    }

    public class RCADSymbolSection : RCADParamEntity
    {
        internal RCADSymbolSection(RCADSystem _sys, string _sAreaName, string _name, SortedList _params)
            : base(_sys, _sAreaName, "SECTION", _params)
        {
            Params["NAME"] = _name;
        }
    }

    /// <summary>
    /// The formwork of an element in one view: polylines and hatches collected first and drawn
    /// together; its boundary is the box around all of them.
    /// </summary>
    public class RCADFormwork : RCADAcadEntityMultiple
    {
        private readonly List<RCADAcadEntity> parts = new List<RCADAcadEntity>();

        public RCADFormwork(RCADSystem _sys, string _sAreaName)
            : base(_sys, _sAreaName)
        {
        }

        public void AddPolyline(RCADPointArray points)
        {
            parts.Add(rcSys.Acad.Polyline(points, sAreaName));
        }

        public void AddPolyline(RCADPointArray points, ELineType line)
        {
            parts.Add(rcSys.Acad.Polyline(points, line, sAreaName));
        }

        public void AddHatch(RCADPointArray points)
        {
            parts.Add(rcSys.Acad.Hatch(points, sAreaName));
        }

        internal override long[] Draw()
        {
            foreach (RCADAcadEntity part in parts)
            {
                if (part.IsDrawn) // drawn by an earlier Draw: only the parts added since are drawn
                    continue;
                long id = part.Draw();
                if (id != 0) objID.Add(id);
            }
            bIsDrawn = objID.Count > 0;
            SetBoundary();
            return ID;
        }
    }
}

namespace Rcad.Common.Reinforcement
{
    /// <summary>
    /// A reinforcement object of the detailing host (bar, stirrup, distribution, description,
    /// table). Made from a named parameter list, or opened on an existing object through the
    /// reinforcement editor (irEd, its data pData and the attribute read last, pAtt).
    /// </summary>
    public abstract class RCADRnfEntity : RCADAcadEntity
    {
        protected ERbcrObjectType ObjType;
        protected IRbcrDbEditor irEd;
        protected IRbcrData pData;
        protected IRbcrAttribute pAtt;
        protected SortedList Params = new SortedList();
        private readonly string kind;

        protected RCADRnfEntity(RCADSystem _sys, string _sAreaName)
            : base(_sys, _sAreaName)
        {
        }

        protected RCADRnfEntity(RCADSystem _sys, string _sAreaName, string _kind, SortedList _params)
            : base(_sys, _sAreaName)
        {
            kind = _kind;
            if (_params != null) Params = (SortedList)_params.Clone();
        }

        /// <summary>Closes the editor and drops the data read through it.</summary>
        protected void KillEdAll()
        {
            if (irEd != null) irEd.Close();
            irEd = null;
            pData = null;
            pAtt = null;
        }

        protected object Param(string key)
        {
            return Params.ContainsKey(key) ? Params[key] : null;
        }

        internal override long Draw()
        {
            try
            {
                objID = RCADParams.Create(rcSys, kind, Params);
                if (0 == objID) return 0;
                bIsDrawn = true;
                rcSys.Trash.AddReinforcementObject(sAreaName, ID, ObjType);
                return ID;
            }
            catch
            {
                return 0;
            }
        }
    }

    public class RCADRnfBar : RCADRnfEntity
    {
        internal RCADRnfBar(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "BAR", _params)
        {
        }

        public double Diameter
        {
            get { object d = Param("DIAMETER"); return d == null ? 0.0 : Convert.ToDouble(d); }
        }

        public RCADPointArray Points
        {
            get { return Param("POINTS") as RCADPointArray ?? new RCADPointArray(); }
        }
    }

    public class RCADRnfBarDescription : RCADRnfEntity
    {
        internal RCADRnfBarDescription(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "BARDESCRIPTION", _params)
        {
        }
    }

    public class RCADRnfStir : RCADRnfEntity
    {
        internal RCADRnfStir(RCADSystem _sys, string _sAreaName, string _kind, SortedList _params)
            : base(_sys, _sAreaName, _kind, _params)
        {
        }

        public EStirrupType StirrupType
        {
            get { object t = Param("TYPE"); return t is EStirrupType ? (EStirrupType)t : default(EStirrupType); }
        }
    }

    public class RCADRnfPullBar : RCADRnfEntity
    {
        internal RCADRnfPullBar(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "PULLBAR", _params)
        {
        }

        /// <summary>The direction the bar is pulled out of the section in.</summary>
        public RCADVector PullVec
        {
            get { return Param("VECTOR") as RCADVector ?? new RCADVector(); }
        }
    }

    public class RCADRnfDistrPtFreeBar : RCADRnfEntity
    {
        internal RCADRnfDistrPtFreeBar(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "DISTRPTFREEBAR", _params)
        {
        }

        public RCADPointArray Points
        {
            get { return Param("POINTS") as RCADPointArray ?? new RCADPointArray(); }
        }
    }

    public class RCADRnfDistrLinearZone : RCADRnfEntity
    {
        internal RCADRnfDistrLinearZone(RCADSystem _sys, string _sAreaName, string _kind, SortedList _params)
            : base(_sys, _sAreaName, _kind, _params)
        {
        }

        /// <summary>The number of bars of the distribution (BARCOUNT, else the sum over its zones).</summary>
        public int Count()
        {
            object n = Param("BARCOUNT");
            if (n != null) return Convert.ToInt32(n);
            RCADDistrZone[] zones = Param("ZONE") as RCADDistrZone[];
            int count = 0;
            if (zones != null) foreach (RCADDistrZone z in zones) count += z.nBar;
            return count;
        }
    }

    public class RCADRnfTable : RCADRnfEntity
    {
        internal RCADRnfTable(RCADSystem _sys, string _sAreaName, SortedList _params)
            : base(_sys, _sAreaName, "TABLE", _params)
        {
        }
    }
}

namespace Rcad.Common
{
    /// <summary>Writes a named parameter list as the data of a new object of the detailing host.</summary>
    internal static class RCADParams
    {
        /// <summary>Creates the object and returns its id (0 when it was not created).</summary>
        internal static long Create(RCADSystem sys, string kind, SortedList pars)
        {
            IRbcrDbEditor editor = sys.RBCTService.CreateReinforcementEditor(ERbcrObjectType.eRbcrObjDescriptionElement, ERbcrEditorType.ERBCR_EDITOR_DOUBLECLICK);
            IRbcrData data = editor.GetData();
            IRbcrAttribute att = data.GetAttribute(kind, -1);
            foreach (DictionaryEntry e in pars)
            {
                string key = e.Key.ToString();
                object v = e.Value;
                if (v is double || v is float) att.SetDoubleValue(key, Convert.ToDouble(v));
                else if (v is int || v is short || v is long || v is bool || v is Enum) att.SetLongValue(key, Convert.ToInt32(v));
                else if (v is RCADPoint) att.SetPoint3dValue(key, sys.Pref.Convert((RCADPoint)v).ToArray());
                else if (v is RCADVector) att.SetPoint3dValue(key, sys.Pref.Convert(((RCADVector)v).ToArray()));
                else if (v is double[]) att.SetPoint3dValue(key, v);
                else if (v is RCADPointArray)
                {
                    RCADPointArray pts = sys.Pref.Convert((RCADPointArray)v);
                    att.SetParamNum(key, pts.Count);
                    for (int i = 0; i < pts.Count; i++) att.SetPoint3dValue(key, pts[i].ToArray(), i);
                }
                else if (v is RCADDistrZone[])
                {
                    // a zone a value: its bar count, spacing, offsets and end, lengths in the work unit
                    RCADDistrZone[] zones = (RCADDistrZone[])v;
                    att.SetParamNum(key, zones.Length);
                    for (int i = 0; i < zones.Length; i++)
                    {
                        IRbctAttribute zone = att.GetDataPointerValue(key, i).GetAttribute(key);
                        zone.SetLongValue("NBAR", zones[i].nBar);
                        zone.SetDoubleValue("SPACE", sys.Pref.Convert(zones[i].dSpace));
                        zone.SetDoubleValue("OFFSETBEG", sys.Pref.Convert(zones[i].dOffsetBeg));
                        zone.SetDoubleValue("OFFSETEND", sys.Pref.Convert(zones[i].dOffsetEnd));
                        zone.SetDoubleValue("END", sys.Pref.Convert(zones[i].dEnd));
                    }
                }
                else if (v is string[])
                {
                    // the lines of a TEXT, a line a value
                    string[] lines = (string[])v;
                    att.SetParamNum(key, lines.Length);
                    for (int i = 0; i < lines.Length; i++) att.SetStringValue(key, lines[i], i);
                }
                else if (v is Array)
                {
                    // numbers and flags (HOOKANGLES, CONTROLS, OBJECTS, ARROWPOINTS), an item a value
                    Array items = (Array)v;
                    att.SetParamNum(key, items.Length);
                    for (int i = 0; i < items.Length; i++) att.SetLongValue(key, Convert.ToInt32(items.GetValue(i)), i);
                }
                else if (v != null) att.SetStringValue(key, v.ToString());
            }
            if (kind == "BAR") BarData(sys, data, pars);
            long id = editor.Create();
            editor.Close();
            return id;
        }

        /// <summary>
        /// The data the host keeps for a bar and gives back when the bar is opened (RebarEntity): its
        /// kind, cover, steel class, diameter, hook angles (radians), local system (the identity: the
        /// points are the drawing's) and its boundary, one segment a point; points on the bar's axis
        /// (ONAXIS) have no cover to the boundary.
        /// </summary>
        private static void BarData(RCADSystem sys, IRbcrData data, SortedList pars)
        {
            double cover = pars.ContainsKey("COVER") ? sys.Pref.Convert(Convert.ToDouble(pars["COVER"])) : 0.0;
            double diameter = pars.ContainsKey("DIAMETER") ? sys.Pref.Convert(Convert.ToDouble(pars["DIAMETER"])) : 0.0;
            int[] hooks = pars["HOOKANGLES"] as int[] ?? new int[2];
            IRbcrAttribute att = data.GetAttribute("RBCR_ATT_BAR_GEN", -1);
            att.SetLongValue("RBCR_PAR_BAR_TYPE", (int)EBarType.Bar);
            att.SetDoubleValue("RBCR_PAR_BAR_COV", cover);
            att = data.GetAttribute("RBCR_ATT_SHAPE_GEN", -1);
            att.SetStringValue("RBCR_PAR_CLASS", Convert.ToString(pars["STEEL"]));
            att.SetDoubleValue("RBCR_PAR_DIAMETER", diameter);
            att.SetDoubleValue("RBCR_PAR_DIAMETER_REAL", diameter);
            att = data.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
            att.SetDoubleValue("RBCR_PAR_BAR_HOOKA1", Math.PI * hooks[0] / 180.0);
            att.SetDoubleValue("RBCR_PAR_BAR_HOOKA2", Math.PI * hooks[1] / 180.0);
            data.GetAttribute("RBCR_ATT_LCS", 0).SetMatrix3dValue("RBCR_PAR_MATRIX", new double[,] { { 1, 0, 0, 0 }, { 0, 1, 0, 0 }, { 0, 0, 1, 0 }, { 0, 0, 0, 1 } });
            RCADPointArray pts = sys.Pref.Convert(pars["POINTS"] as RCADPointArray ?? new RCADPointArray());
            bool onAxis = pars.ContainsKey("ONAXIS") && Convert.ToBoolean(pars["ONAXIS"]);
            data.SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", pts.Count);
            for (int i = 0; i < pts.Count; i++)
            {
                att = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", i);
                att.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", pts[i].ToArray());
                att.SetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_COVER", onAxis ? 0.0 : cover);
                att.SetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_NODECOVER", onAxis ? 0.0 : cover);
            }
        }
    }

    /// <summary>
    /// Makes the reinforcement and symbol objects of a drawing and numbers the bar positions:
    /// every position number is multiplied by <see cref="PositionMultiplier"/> (the element quantity).
    /// </summary>
    public class RCADStructure
    {
        private readonly RCADSystem rcSys;
        private int positionNumber = 1;

        public int PositionMultiplier = 1;

        internal RCADStructure(RCADSystem _sys)
        {
            rcSys = _sys;
        }

        /// <summary>The next free position number.</summary>
        public int GetPositionNumber()
        {
            return positionNumber;
        }

        /// <summary>
        /// The diameter a bar of the given nominal diameter takes in the drawing: the nominal one
        /// grown by the bar database's ratio of outer to nominal diameter (none when unknown).
        /// </summary>
        public double RealPtDiameter(double diameter)
        {
            return diameter;
        }

        private string Area(string area)
        {
            return area ?? rcSys.Trash.GetDefaultAreaName();
        }

        private SortedList Numbered(SortedList pars)
        {
            SortedList p = pars == null ? new SortedList() : pars;
            if (p.ContainsKey("POSITIONNUMBER")) positionNumber = Math.Max(positionNumber, Convert.ToInt32(p["POSITIONNUMBER"]) + 1);
            return p;
        }

        public RCADRnfBar Bar(SortedList pars) { return Bar(pars, null); }
        public RCADRnfBar Bar(SortedList pars, string area) { return new RCADRnfBar(rcSys, Area(area), Numbered(pars)); }
        public RCADRnfBarDescription BarDescription(SortedList pars) { return new RCADRnfBarDescription(rcSys, Area(null), pars); }
        public RCADRnfStir Stirrup(SortedList pars, string area) { return new RCADRnfStir(rcSys, Area(area), "STIRRUP", Numbered(pars)); }
        public RCADRnfStir StirrupRectangular(SortedList pars, string area) { return new RCADRnfStir(rcSys, Area(area), "STIRRUPRECTANGULAR", Numbered(pars)); }
        public RCADRnfStir StirrupRound(SortedList pars, string area) { return new RCADRnfStir(rcSys, Area(area), "STIRRUPROUND", Numbered(pars)); }
        public RCADRnfStir SpringTop(SortedList pars, string area) { return new RCADRnfStir(rcSys, Area(area), "SPRINGTOP", Numbered(pars)); }
        public RCADRnfDistrLinearZone SpringSideView(SortedList pars, string area) { return new RCADRnfDistrLinearZone(rcSys, Area(area), "SPRINGSIDEVIEW", pars); }
        public RCADRnfDistrLinearZone DistrLinearZone(SortedList pars, string area) { return new RCADRnfDistrLinearZone(rcSys, Area(area), "DISTRLINEARZONE", pars); }
        public RCADRnfDistrPtFreeBar PointDistrFreeBar(SortedList pars, string area) { return new RCADRnfDistrPtFreeBar(rcSys, Area(area), pars); }
        public RCADRnfPullBar PullBar(SortedList pars, string area) { return new RCADRnfPullBar(rcSys, Area(area), pars); }
        public RCADRnfTable Table(SortedList pars) { return Table(pars, null); }
        public RCADRnfTable Table(SortedList pars, string area) { return new RCADRnfTable(rcSys, Area(area), pars); }
        public RCADSymbolAxis Axis(SortedList pars, string area) { return new RCADSymbolAxis(rcSys, Area(area), pars); }
        public RCADSymbolLevel Level(SortedList pars, string area) { return new RCADSymbolLevel(rcSys, Area(area), pars); }
        public RCADSymbolSection Section(SortedList pars, string area, string name) { return new RCADSymbolSection(rcSys, Area(area), name, pars); }
        public RCADDescriptionManager DescriptionManager(SortedList pars, string area) { return new RCADDescriptionManager(rcSys, Area(area), pars); }
    }

    /// <summary>
    /// Places the descriptions of the bars of one view left and right of it: XLEFT/XRIGHT (the
    /// start columns), TABLETSPACING (the distance between two descriptions) and TABLETSHIFT
    /// (their distance from the view) come from the parameter list.
    /// </summary>
    public class RCADDescriptionManager
    {
        private readonly RCADSystem rcSys;
        private readonly string area;
        private readonly SortedList pars;
        private readonly List<long> ids = new List<long>();

        internal RCADDescriptionManager(RCADSystem _sys, string _area, SortedList _pars)
        {
            rcSys = _sys;
            area = _area;
            pars = _pars == null ? new SortedList() : _pars;
        }

        private double Value(string key)
        {
            return pars.ContainsKey(key) ? Convert.ToDouble(pars[key]) : 0.0;
        }

        public double XInitLeft
        {
            get { return Value("XLEFT") - Value("TABLETSHIFT"); }
        }

        public double XInitRight
        {
            get { return Value("XRIGHT") + Value("TABLETSHIFT"); }
        }

        /// <summary>The position code of a description table on the given side.</summary>
        public static int TablePosition(ESide side)
        {
            return (int)side;
        }

        /// <summary>The distance a description of the given kind takes.</summary>
        public double GetDist(string kind)
        {
            return GetDist(kind, 1);
        }

        /// <summary>The distance the given number of descriptions of a kind takes.</summary>
        public double GetDist(string kind, int count)
        {
            return Math.Max(count, 0) * Value("TABLETSPACING");
        }

        /// <summary>Creates a description of the object kind with the parameters.</summary>
        public void Create(EDescObj kind, SortedList descPars)
        {
            SortedList all = (SortedList)pars.Clone();
            // the manager's columns, levels and distances are lengths of the drawing: in the work unit, as its points
            foreach (string k in new[] { "XLEFT", "XRIGHT", "UPLEFT", "UPRIGHT", "LOWLEFT", "LOWRIGHT", "TABLETSHIFT", "TABLETSPACING" })
                if (all.ContainsKey(k)) all[k] = rcSys.Pref.Convert(Convert.ToDouble(all[k]));
            if (descPars != null) foreach (DictionaryEntry e in descPars) all[e.Key] = e.Value;
            long id = RCADParams.Create(rcSys, "DESCRIPTION_" + kind, all);
            if (id != 0)
            {
                ids.Add(id);
                rcSys.Trash.AddAcadObject(area, id, EAcadObjectType.TEXT);
            }
        }
    }
}
