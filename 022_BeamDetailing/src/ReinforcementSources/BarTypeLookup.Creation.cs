using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using BarItems;
using BarTypes;
using DesignModes;
using EndConditions;
using NamedItems;
using RebarHooks;
using RebarMaterials;

namespace ReinforcementSources
{
    /// <summary>
    /// The bar lookup's side that works on the host document: the family types of host bar and
    /// hook types, the bend sizes and steel of a bar type, and the bars it creates on the beam
    /// (outline points in host units, as the handlers pass them). Each created bar is kept by its
    /// id, so a set layout can be given to it afterwards; while the progress window is shown
    /// (ShowProgressOnly), each bar advances it by one step.
    /// </summary>
    internal partial class BarTypeLookup
    {
        private readonly Dictionary<int, Rebar> created = new Dictionary<int, Rebar>();
        private readonly List<Rebar> createdList = new List<Rebar>();
        private readonly Dictionary<int, double> laidOut = new Dictionary<int, double>();
        private readonly Dictionary<int, RebarHookOrientation[]> orientations = new Dictionary<int, RebarHookOrientation[]>();
        private RVTFamilyConverter converter;
        private string templateName;

        private Document ActiveDocument
        {
            get { return extension.Revit.CommandData().Application.ActiveUIDocument.Document; }
        }

        #region Databases and run

        /// <summary>
        /// Takes the bar database stored with the beam.
        /// </summary>
        public void Initialize(string barDatabase)
        {
            SetBarDatabase(barDatabase);
        }

        /// <summary>
        /// Forgets the types, lists and bars of the last run; with keepErrors the errors stay.
        /// </summary>
        public void Reset(bool keepErrors)
        {
            List<BeamReinforcement.ErrorItem> kept = keepErrors ? new List<BeamReinforcement.ErrorItem>(errors) : null;
            ClearAll();
            ForgetCreated();
            if (kept != null)
                errors.AddRange(kept);
        }

        /// <summary>
        /// Back to no bar or shape database, and nothing read.
        /// </summary>
        void SourceAdapters.IOperationGuard.Reset()
        {
            ClearDatabases();
            Reset(false);
        }

        /// <summary>
        /// Lets go of the converter, the bars created and all that was read.
        /// </summary>
        public void Release()
        {
            Reset(false);
            converter = null;
            templateName = null;
        }

        /// <summary>
        /// Whether bars can be made: the host document has bar types.
        /// </summary>
        public bool CanRun()
        {
            return GetRebarBarTypes().Count > 0;
        }

        /// <summary>
        /// The host document has the bar and hook types the bars are made of.
        /// </summary>
        public bool Check()
        {
            return GetRebarBarTypes().Count > 0 && GetRebarHookTypes().Count > 0;
        }

        /// <summary>
        /// With locked data the bars come from the bar database: it must be chosen and give bars.
        /// With alert, a failure is kept as an error.
        /// </summary>
        public bool Validate(bool alert)
        {
            bool ok = HasBarDatabase() && GetStoredBars().Count > 0;
            if (!ok && alert)
                errors.Add(new BeamReinforcement.ErrorItem(BeamReinforcement.ErrorKind.ShapeType, GetRebarDatabase()));
            return ok;
        }

        /// <summary>
        /// The folder the content generator reads the rebar families from: the bar database's.
        /// </summary>
        public string GetRebarPlugIn()
        {
            return GetDatabaseDirectory();
        }

        /// <summary>
        /// The name the families of one run are made under: made on first use and kept until
        /// Release.
        /// </summary>
        public string GetTemplateName()
        {
            if (templateName == null)
                templateName = Guid.NewGuid().ToString();
            return templateName;
        }

        /// <summary>
        /// The name of the document the beam comes from.
        /// </summary>
        public string GetSourceName()
        {
            return ActiveDocument.Title;
        }

        #endregion

        #region Family types

        /// <summary>
        /// The content generator's converter of the host document, made on first use. Its settings
        /// carry the options of the rebar generation.
        /// </summary>
        public RVTFamilyConverter GetConverter()
        {
            if (converter == null)
                converter = new RVTFamilyConverter(extension.Revit.CommandData(), true);
            return converter;
        }

        public RVTFamilyConverter GetRebarTools()
        {
            return GetConverter();
        }

        public RVTFamilyConverter GetPreloaderAdapter()
        {
            return GetConverter();
        }

        /// <summary>
        /// The family types that stand for the host's bar type and hook types (null for none).
        /// </summary>
        public void GetFamilyTypes(RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            out REXFamilyType_RebarBarType barFamily, out REXFamilyType_RebarHook startHookFamily, out REXFamilyType_RebarHook endHookFamily)
        {
            RVTFamilyConverter c = GetConverter();
            barFamily = barType == null ? null : c.GetFamily(barType, ECategoryType.RebarBarType) as REXFamilyType_RebarBarType;
            startHookFamily = startHook == null ? null : c.GetFamily(startHook, ECategoryType.CT_REBARHOOK) as REXFamilyType_RebarHook;
            endHookFamily = endHook == null ? null : c.GetFamily(endHook, ECategoryType.CT_REBARHOOK) as REXFamilyType_RebarHook;
        }

        /// <summary>
        /// The name of a hook type: [T]angle in degrees - bar size steel (T for stirrups and ties).
        /// </summary>
        public string GetHookFamilyName(double angle, string sizeName, string steel, bool isStirrup)
        {
            int degrees = (int)Math.Round(angle * 180.0 / Math.PI);
            return string.Format("{0}{1} - {2} {3}", isStirrup ? "T" : "", degrees, sizeName, steel).Trim();
        }

        #endregion

        #region Bar types

        /// <summary>
        /// The bend diameter of the bar type, for stirrups and ties or for other bars.
        /// </summary>
        public double GetBendDiameter(RebarBarType barType, RebarStyle style)
        {
            return ParameterValue(barType, style == RebarStyle.StirrupTie ? BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER : BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER) * MetresPerFoot;
        }

        /// <summary>
        /// The smallest bend radius of a bar of the type: half its standard bend diameter.
        /// </summary>
        public double GetMinBendRadius(RebarBarType barType)
        {
            return 0.5 * GetBendDiameter(barType, RebarStyle.Standard);
        }

        private static double ParameterValue(Element element, BuiltInParameter id)
        {
            if (element == null)
                return 0.0;
            Parameter p = element.get_Parameter(id);
            return p == null ? 0.0 : p.AsDouble();
        }

        /// <summary>
        /// The steel of the bar type (its material), or null.
        /// </summary>
        public MaterialSteel GetSteel(RebarBarType barType)
        {
            if (barType == null)
                return null;
            Parameter p = barType.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM);
            return p == null ? null : ActiveDocument.get_Element(p.AsElementId()) as MaterialSteel;
        }

        public string GetMaterialName(RebarBarType barType)
        {
            MaterialSteel material = GetSteel(barType);
            return material == null ? "" : material.Name;
        }

        NamedItem SourceAdapters.IOperationGuard.GetBarMaterial(RebarBarType barType)
        {
            NamedItem item = new NamedItem();
            item.SetName(GetMaterialName(barType));
            return item;
        }

        /// <summary>
        /// The entry of the bar norm a host bar type stands for: its steel.
        /// </summary>
        public BarTypeEntry GetBarNorm(RebarBarType barType)
        {
            BarTypeEntry entry = new BarTypeEntry();
            entry.SetName(GetMaterialName(barType));
            return entry;
        }

        /// <summary>
        /// The stored bar of the same key or name, else of the same diameter; the bar itself when
        /// none matches.
        /// </summary>
        public BarItem FindBar(BarItem bar)
        {
            if (bar == null)
                return null;
            BarItem byDiameter = null;
            foreach (BarItem stored in GetStoredBars())
            {
                if (stored.GetKey() == bar.GetKey() || stored.GetName() == bar.GetName())
                    return stored;
                if (byDiameter == null && Math.Abs(stored.GetDiameter() - bar.GetDiameter()) < 1e-5)
                    byDiameter = stored;
            }
            return byDiameter ?? bar;
        }

        #endregion

        #region Creation

        /// <summary>
        /// The bars created since the last reset, in creation order.
        /// </summary>
        public ReadOnlyCollection<Rebar> GetCreatedRebars()
        {
            return createdList.AsReadOnly();
        }

        /// <summary>
        /// Forgets the bars created in the host and the hosts already laid out.
        /// </summary>
        public void ForgetCreated()
        {
            created.Clear();
            createdList.Clear();
            laidOut.Clear();
            orientations.Clear();
        }

        private static XYZ Point(double[] p, int index)
        {
            return new XYZ(p[index], p[index + 1], p[index + 2]);
        }

        // The module works in metres in the beam's frame (X along it from its start); the host in
        // feet in the model's.
        private const double MetresPerFoot = 0.3048;

        /// <summary>
        /// The module's points (x, y, z triples) in the host: in the first beam's frame, in feet;
        /// a direction is only turned.
        /// </summary>
        private double[] ToHost(double[] points, bool direction)
        {
            REX.Common.Revit.Geometry.REXElement beam = source == null ? null : source.GetHostElement();
            if (points == null || beam == null || beam.rvtTransform == null)
                return points;
            REX.Common.Revit.Geometry.TransformRvt frame = beam.rvtTransform;
            double[] result = new double[points.Length];
            for (int i = 0; i + 2 < points.Length; i += 3)
            {
                XYZ p = frame.BasisX * points[i] + frame.BasisY * points[i + 1] + frame.BasisZ * points[i + 2];
                if (!direction)
                    p = (p + frame.Origin) / MetresPerFoot;
                result[i] = p.X;
                result[i + 1] = p.Y;
                result[i + 2] = p.Z;
            }
            return result;
        }

        /// <summary>
        /// The beam of the set that a bar lies along: the one whose location line spans the point
        /// (in the host); the first beam when none does.
        /// </summary>
        private Element HostOf(XYZ point)
        {
            for (int i = 0; source != null && i < source.GetCount(); i++)
            {
                LocationCurve location = source.GetElement(i).Location as LocationCurve;
                if (location == null)
                    continue;
                XYZ a = location.Curve.get_EndPoint(0), along = location.Curve.get_EndPoint(1) - a;
                double t = (point - a).DotProduct(along) / along.DotProduct(along);
                if (t >= 0 && t <= 1)
                    return source.GetElement(i);
            }
            return source == null ? null : source.GetFirstElement();
        }

        /// <summary>
        /// The polyline through the points (x, y, z triples); a stirrup is closed back to its
        /// first point.
        /// </summary>
        private static CurveArray Polyline(double[] points, bool closed)
        {
            CurveArray curves = new CurveArray();
            if (points == null)
                return curves;
            int count = points.Length / 3;
            for (int i = 0; i + 1 < count; i++)
                curves.Append(new Line(Point(points, 3 * i), Point(points, 3 * i + 3), true));
            if (closed && count > 2 && !Point(points, 0).IsAlmostEqualTo(Point(points, 3 * count - 3)))
                curves.Append(new Line(Point(points, 3 * count - 3), Point(points, 0), true));
            return curves;
        }

        /// <summary>
        /// The normal of the bar's plane: the given vector, else the normal of its first two
        /// segments, else Z.
        /// </summary>
        private static XYZ Normal(double[] points, double[] normal)
        {
            if (normal != null && normal.Length >= 3)
            {
                XYZ n = Point(normal, 0);
                if (n.GetLength() > 1e-9)
                    return n.Normalize();
            }
            if (points != null && points.Length >= 9)
            {
                XYZ n = (Point(points, 3) - Point(points, 0)).CrossProduct(Point(points, 6) - Point(points, 3));
                if (n.GetLength() > 1e-9)
                    return n.Normalize();
            }
            return XYZ.BasisZ;
        }

        private static RebarHookOrientation Orientation(EndCondition condition)
        {
            return condition == EndCondition.Start ? RebarHookOrientation.Left : RebarHookOrientation.Right;
        }

        /// <summary>
        /// Creates a bar on the beam and keeps it by its id; -1 when it cannot be made (the
        /// message is kept as an error).
        /// </summary>
        private int Create(RebarStyle style, double[] points, double[] normal, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            EndCondition startCondition, EndCondition endCondition)
        {
            points = ToHost(points, false);
            normal = ToHost(normal, true);
            Element host = points == null || points.Length < 3 ? null : HostOf((Point(points, 0) + Point(points, points.Length - 3)) / 2);
            CurveArray curves = Polyline(points, style == RebarStyle.StirrupTie);
            if (host == null || barType == null || curves.IsEmpty)
            {
                errors.Add(new BeamReinforcement.ErrorItem(BeamReinforcement.ErrorKind.ShapeType, barType == null ? "" : barType.Name));
                return -1;
            }
            try
            {
                RebarHookOrientation[] orientation = { Orientation(startCondition), Orientation(endCondition) };
                Rebar rebar = ActiveDocument.Create.NewRebar(style, barType, startHook, endHook, host, Normal(points, normal), curves,
                    orientation[0], orientation[1], true, true);
                int id = rebar.Id.IntegerValue;
                created[id] = rebar;
                orientations[id] = orientation;
                createdList.Add(rebar);
                if (RebarProcessed != null)
                    RebarProcessed(rebar);
                if (progressOnly)
                    extension.System.SystemBase.Tools.Prograss.Step();
                return id;
            }
            catch (Exception e)
            {
                errors.Add(new BeamReinforcement.ErrorItem(BeamReinforcement.ErrorKind.GeometryCheck, e.Message));
                return -1;
            }
        }

        /// <summary>
        /// A stirrup or tie along the closed outline, in the plane of the side vector's normal.
        /// The top vector gives the stirrup's upward side; the outline already lies that way.
        /// </summary>
        public int CreateStirrups(double[] points, double[] side, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            EndCondition startCondition, EndCondition endCondition, double[] top = null)
        {
            return Create(RebarStyle.StirrupTie, points, side, barType, startHook, endHook, startCondition, endCondition);
        }

        /// <summary>
        /// As CreateStirrups, of the host bar and hook types the bar item and hook items stand for.
        /// </summary>
        public int CreateShapedStirrups(double[] points, double[] side, BarItem bar, HookItem startHook, HookItem endHook,
            EndCondition startCondition, EndCondition endCondition, MaterialItem material, DesignMode arrangement)
        {
            return CreateShapedStirrups(points, side, bar, startHook, endHook, startCondition, endCondition, material, null, arrangement);
        }

        public int CreateShapedStirrups(double[] points, double[] side, BarItem bar, HookItem startHook, HookItem endHook,
            EndCondition startCondition, EndCondition endCondition, MaterialItem material, double[] top, DesignMode arrangement)
        {
            return CreateStirrups(points, side, GetBarType(bar), GetHookType(startHook, RebarStyle.StirrupTie), GetHookType(endHook, RebarStyle.StirrupTie),
                startCondition, endCondition, top);
        }

        /// <summary>
        /// A bar along the open polyline; count bars when count is above one, spaced by the bar
        /// diameter's clear distance along the side vector.
        /// </summary>
        public bool CreateBars(double[] points, double[] side, int count, RebarBarType barType, RebarHookType startHook, RebarHookType endHook,
            EndCondition startCondition, EndCondition endCondition)
        {
            int id = Create(RebarStyle.Standard, points, side, barType, startHook, endHook, startCondition, endCondition);
            if (id < 0)
                return false;
            if (count > 1)
                created[id].SetLayoutAsNumberWithSpacing(count, 2.0 * GetBarDiameter(barType) / MetresPerFoot, true, true, true);
            return true;
        }

        public bool CreateShapedBars(double[] points, double[] side, int count, BarItem bar, HookItem startHook, HookItem endHook,
            EndCondition startCondition, EndCondition endCondition, MaterialItem material, DesignMode arrangement)
        {
            return CreateBars(points, side, count, GetBarType(bar), GetHookType(startHook, RebarStyle.Standard), GetHookType(endHook, RebarStyle.Standard),
                startCondition, endCondition);
        }

        /// <summary>
        /// Lays the created bar out as count bars from start to end along its normal (start taken
        /// from the bar as created). Each group is a copy moved to its start, with the created
        /// bar's hook orientations; the first one takes the created bar's place, unless that bar
        /// lies at the start already.
        /// </summary>
        public bool SetBarGroup(int id, double start, double end, int count)
        {
            Rebar rebar;
            if (count <= 0 || !created.TryGetValue(id, out rebar))
                return false;
            start /= MetresPerFoot;
            end /= MetresPerFoot;
            double spacing = count > 1 ? (end - start) / (count - 1) : 0.0;
            double laidAt;
            bool first = !laidOut.TryGetValue(id, out laidAt);
            if (!first || Math.Abs(start) > 1e-9)
            {
                Rebar original = rebar;
                CurveArray curves = new CurveArray();
                XYZ shift = rebar.Normal * (start - laidAt);
                foreach (Curve c in rebar.Curves)
                    curves.Append(new Line(c.get_EndPoint(0) + shift, c.get_EndPoint(1) + shift, true));
                try
                {
                    rebar = ActiveDocument.Create.NewRebar(rebar.Style, rebar.BarType, rebar.StartHook, rebar.EndHook,
                        HostOf(curves[0].get_EndPoint(0) + rebar.Normal * ((end - start) / 2)), rebar.Normal, curves,
                        orientations[id][0], orientations[id][1], true, true);
                }
                catch (Exception e)
                {
                    errors.Add(new BeamReinforcement.ErrorItem(BeamReinforcement.ErrorKind.GeometryCheck, e.Message));
                    return false;
                }
                if (first)
                {
                    ActiveDocument.Delete(original);
                    createdList[createdList.IndexOf(original)] = rebar;
                    created[id] = rebar;
                }
                else
                {
                    createdList.Add(rebar);
                    if (RebarProcessed != null)
                        RebarProcessed(rebar);
                }
            }
            if (first)
                laidOut[id] = start;
            rebar.SetLayoutAsNumberWithSpacing(count, spacing, true, true, true);
            return true;
        }

        public bool SetShapedBarGroup(int id, double start, double end, int count)
        {
            return SetBarGroup(id, start, end, count);
        }

        #endregion
    }
}
