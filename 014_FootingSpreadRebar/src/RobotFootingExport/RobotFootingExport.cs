using System;
using System.Collections.Generic;

using RobotOM;
using butl;
using bsf;

using Autodesk.REX.Common;
using REX.Common.Geometry;
using REX.Common.Robot.Reinforcement;
using FootingReinforcement;

namespace RobotFootingExport
{
    using BarGeometry = FootingReinforcement.BarGeometry;

    /// <summary>
    /// One bar (or set of equal bars) of the footing for the analysis program: its polyline
    /// (x y z triples), diameter, type and subtype, and the positions it is copied to.
    /// </summary>
    internal class RobotBar
    {
        private readonly List<double[]> positions = new List<double[]>();
        private IRCBarType barType = IRCBarType.I_RCBT_LONGITUDINAL;
        private IRCBarSubType subType = IRCBarSubType.I_RCBST_NONE;
        private int state;

        public double[] Points = new double[0];
        public double Diameter;
        public string ShapeCode = "";
        public double[] StartHook;
        public double[] EndHook;

        public RobotBar()
        {
            positions.Add(new double[3]);
        }

        public void SetBarType(IRCBarType type) { barType = type; }
        public IRCBarType GetBarType() { return barType; }
        public void SetSubType(IRCBarSubType type) { subType = type; }
        public IRCBarSubType GetSubType() { return subType; }

        /// <summary>
        /// 1: the bar is to be created in the analysis program.
        /// </summary>
        public void SetState(int value) { state = value; }
        public int GetState() { return state; }

        /// <summary>
        /// The offsets the bar is placed at; the first is its own place.
        /// </summary>
        public List<double[]> Positions() { return positions; }
    }

    /// <summary>
    /// Turns the footing's bars (in the module's frame) into bars of the analysis program (in its
    /// frame, by the given transformation) with the shape code of the active design code.
    /// </summary>
    internal class RobotBarBuilder
    {
        private readonly eRobotRnfShapeCode shapeCode;
        private readonly TransformDbl transform;

        public RobotBarBuilder(eRobotRnfShapeCode code, TransformDbl cor)
        {
            shapeCode = code;
            transform = cor;
        }

        private RobotBar FromGeometry(BarGeometry geometry)
        {
            BarGeometry moved = new BarGeometry(geometry);
            moved.Transform(transform);
            RobotBar bar = new RobotBar();
            bar.Points = moved.Points;
            bar.Diameter = moved.Diameter;
            bar.ShapeCode = shapeCode.ToString() + ":" + (moved.PointCount > 2 ? "21" : "00");
            return bar;
        }

        public RobotBar CreateLinkBar(RebarElement entry)
        {
            return FromGeometry(entry.GetGeometry());
        }

        /// <summary>
        /// A bar from its first point to its last; a closed bar (a tie) keeps its points.
        /// </summary>
        public RobotBar CreateStraightBar(RebarBar bar)
        {
            RobotBar result = FromGeometry(bar.GetRecord());
            if (result.Points.Length > 6 && !bar.GetRecord().IsClosed)
                result.Points = new double[] { result.Points[0], result.Points[1], result.Points[2],
                    result.Points[result.Points.Length - 3], result.Points[result.Points.Length - 2], result.Points[result.Points.Length - 1] };
            return result;
        }

        /// <summary>
        /// The closed tie of a rectangular column: from the tie's first corner a side of the given
        /// width along the tie's first side, then the tie's second side, and back round to the
        /// corner, at the given height above the tie.
        /// </summary>
        public RobotBar CreateBentBar(RebarBar bar, double width, double height)
        {
            RobotBar result = CreateStraightBar(bar);
            double[] p = result.Points;
            if (p.Length < 9) return result;
            double[] a = { p[0], p[1], p[2] + height };
            double[] b = REXGeomUtilityBase.AddXYZ(a, REXGeomUtilityBase.MultiplyVector(REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.GetXYZ(p, 1), REXGeomUtilityBase.GetXYZ(p, 0))), width));
            double[] side = REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.GetXYZ(p, 2), REXGeomUtilityBase.GetXYZ(p, 1));
            double[] c = REXGeomUtilityBase.AddXYZ(b, side), d = REXGeomUtilityBase.AddXYZ(a, side);
            result.Points = new double[] { a[0], a[1], a[2], b[0], b[1], b[2], c[0], c[1], c[2], d[0], d[1], d[2], a[0], a[1], a[2] };
            return result;
        }

        /// <summary>
        /// Copies the bar over its distribution (from the bar to the last bar of the set) in the
        /// direction it runs (the module's, turned as the bar's points are): one position per spacing
        /// of its segments.
        /// </summary>
        public void Distribute(CurveSegment[] distribution, RobotBar bar, double spacing, double[] direction)
        {
            if (distribution == null || direction == null) return;
            double[] u = Turned(direction);
            foreach (CurveSegment s in distribution)
                for (int i = 1; i < s.Count; i++)
                {
                    double d = i * (s.Spacing > 0 ? s.Spacing : spacing);
                    bar.Positions().Add(new double[] { u[0] * d, u[1] * d, u[2] * d });
                }
        }

        /// <summary>
        /// Copies the bar number times along the dowel line (x y z of its first and last place).
        /// </summary>
        public void DistributeDowels(double[] line, RobotBar dowel, double spacing, int number)
        {
            if (line == null || line.Length < 6) return;
            double[] u = Turned(new double[] { line[3] - line[0], line[4] - line[1], line[5] - line[2] });
            for (int i = 1; i < number; i++)
                dowel.Positions().Add(new double[] { u[0] * i * spacing, u[1] * i * spacing, u[2] * i * spacing });
        }

        public void AddHooks(HookParametersRecord record, RobotBar bar, CurveSegment[] segments)
        {
            AddSegments(bar, segments, record.Normal);
        }

        public void AddLinkHooks(BarGeometry geometry, RobotBar bar, CurveSegment[] segments)
        {
            AddSegments(bar, segments, geometry.DistributionDirection ?? geometry.Normal);
        }

        /// <summary>
        /// A direction of the module as a unit vector of the program's frame.
        /// </summary>
        private double[] Turned(double[] direction)
        {
            return REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.TransformVector2Local(direction, transform));
        }

        private void AddSegments(RobotBar bar, CurveSegment[] segments, double[] direction)
        {
            if (segments == null || direction == null) return;
            double[] u = Turned(direction);
            foreach (CurveSegment s in segments)
                for (int i = 1; i < s.Count; i++)
                {
                    double d = s.Offset + i * s.Spacing;
                    bar.Positions().Add(new double[] { u[0] * d, u[1] * d, u[2] * d });
                }
        }
    }

    /// <summary>
    /// The footing in the analysis program: the selected RC footing, its geometry and concrete, the
    /// active design code, and the creation of its bars.
    /// </summary>
    internal class RobotFootingBuilder
    {
        public enum BarGroup
        {
            Main,
            Secondary
        }

        private readonly RobotApplication application;
        private readonly object settings;
        private string groupCommand = "";

        public RobotFootingBuilder(RobotApplication app, object reinfSettings)
        {
            application = app;
            settings = reinfSettings;
        }

        public string GetProgramName() { return "Robot " + application.ProgramVersion; }
        public string GetDesignCode() { return application.Project.Preferences.GetActiveCode(IRobotCodeType.I_CT_RC_REAL_REINF); }
        public string GetCodeName(int codeNumber) { return GetDesignCode() + " (" + codeNumber + ")"; }
        public string GetBarDatabaseName() { return application.Project.Preferences.GetActiveCode(IRobotCodeType.I_CT_RC_REAL_REINF); }
        public string GetShapeDatabaseName() { return GetShapeCode().ToString(); }

        /// <summary>
        /// The bar shape code of the active RC design code.
        /// </summary>
        public eRobotRnfShapeCode GetShapeCode()
        {
            string code = GetDesignCode().ToUpperInvariant();
            if (code.StartsWith("BAEL") || code.StartsWith("B91")) return eRobotRnfShapeCode.NF;
            if (code.StartsWith("BS") || code.StartsWith("CP") || code.StartsWith("IS")) return eRobotRnfShapeCode.BS;
            if (code.StartsWith("NS")) return eRobotRnfShapeCode.NS;
            if (code.StartsWith("STAS")) return eRobotRnfShapeCode.SABS;
            return eRobotRnfShapeCode.ISO;
        }

        /// <summary>
        /// Remembers the name under which the changes are grouped (the program takes them as one
        /// command).
        /// </summary>
        public void BeginGroupCommand(string name)
        {
            groupCommand = name ?? "";
        }

        private IEnumerable<RCFoot> Footings()
        {
            RobotProjectComponentMngr manager = application.Project.ComponentMngr;
            for (int level = 1; level <= manager.LevelCount; level++)
            {
                IRobotCollection components = manager.Get(IRobotProjectComponentType.I_PCT_RCFOOT, manager.GetLevelName(level));
                for (int i = 1; i <= components.Count; i++)
                {
                    RobotProjectComponent component = components.Get(i) as RobotProjectComponent;
                    RCFoot foot = component == null ? null : component.Data as RCFoot;
                    if (foot != null) yield return foot;
                }
            }
        }

        public bool HasSelection()
        {
            return GetSelectedFooting() != null;
        }

        /// <summary>
        /// The active RC footing; null when none is active.
        /// </summary>
        public RCFoot GetSelectedFooting()
        {
            foreach (RCFoot foot in Footings())
                if (foot.IsActive) return foot;
            return null;
        }

        public void GetConcreteStrength(double characteristicStrength, bool metric, out ConcreteStrength strength)
        {
            strength = new ConcreteStrength();
            strength.Value = characteristicStrength;
            strength.IsMetric = metric;
        }

        /// <summary>
        /// Writes the footing's dimensions (see FootingReinforcementData.ComputeSectionOffsets) and
        /// the concrete strength into the program's footing.
        /// </summary>
        public void ChangeFootingGeometry(ref RCFoot foot, bool trapezoid, double dx0, double dy0, double dyp, double Isk, double Ikn, double DofTopp,
            double ct, double cb, double Hofp, double Int, double HofTopp, double dxp, ConcreteStrength strength)
        {
            IRCFootGeometry g = foot.Geometry;
            g.Shape = Math.Abs(dx0 - dy0) < 1e-9 ? IRCFootShape.I_FST_SQUARE : IRCFootShape.I_FST_RECT;
            g.set_Dim(IRCFootDimensionType.I_FDT_WIDTH, dx0);
            g.set_Dim(IRCFootDimensionType.I_FDT_DEPTH, dy0);
            g.set_Dim(IRCFootDimensionType.I_FDT_HEIGHT, ct);
            g.set_Dim(IRCFootDimensionType.I_FDT_FOOT_THICK_B, trapezoid ? cb : ct);
            g.set_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_WIDTH, dxp);
            g.set_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_DEPTH, dyp);
            g.set_Dim(IRCFootDimensionType.I_FDT_BC_RELATED_TO_MIDDLE_X, Isk);
            g.set_Dim(IRCFootDimensionType.I_FDT_BC_RELATED_TO_MIDDLE_Y, Ikn);
            g.set_Dim(IRCFootDimensionType.I_FDT_STR_WIDTH, DofTopp);
            g.set_Dim(IRCFootDimensionType.I_FDT_STR_DEPTH, Int);
            IRCConcrete concrete = foot.Concrete as IRCConcrete;
            if (concrete != null && strength != null && strength.Value > 0) concrete.CharacteristicStrength = strength.Value;
        }

        /// <summary>
        /// True when the program's footing has the given dimensions (within 1e-6).
        /// </summary>
        public bool ReadFootingGeometry(ref RCFoot foot, bool trapezoid, double dx0, double dy0, double dyp, double Isk, double Ikn, double DofTopp,
            double ct, double cb, double Hofp, double Int, double HofTopp, double dxp, ConcreteStrength strength)
        {
            IRCFootGeometry g = foot.Geometry;
            return Same(g.get_Dim(IRCFootDimensionType.I_FDT_WIDTH), dx0) && Same(g.get_Dim(IRCFootDimensionType.I_FDT_DEPTH), dy0)
                && Same(g.get_Dim(IRCFootDimensionType.I_FDT_HEIGHT), ct)
                && Same(g.get_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_WIDTH), dxp) && Same(g.get_Dim(IRCFootDimensionType.I_FDT_BC_PLINTH_DEPTH), dyp);
        }

        private static bool Same(double a, double b)
        {
            return Math.Abs(a - b) < 1e-6;
        }

        private static double[] Scaled(double[] vector, double factor)
        {
            return new double[] { vector[0] * factor, vector[1] * factor, vector[2] * factor };
        }

        public static bool HasReinforcement(IRConcrReinforcement reinforcement)
        {
            return reinforcement != null && reinforcement.Bars.Count > 0;
        }

        /// <summary>
        /// Creates the bars that are to be created (state 1) in the footing's reinforcement, one
        /// program bar per position, with no bend radius (as 010's bar shapes pass none), the directions of its first leg (X) and
        /// of the plane of its first bend (Y) and one segment a leg (its length, and the angle it
        /// turns from the leg before); steps the progress once per bar.
        /// </summary>
        public void CreateBars(ref RCReinforcement reinforcement, ref RCSteel steel, ref List<RobotBar> first, ref List<RobotBar> second,
            IREXProgress progress, BarGroup group)
        {
            foreach (List<RobotBar> list in new[] { first, second })
                foreach (RobotBar bar in list)
                {
                    if (bar.GetState() != 1) continue;
                    List<double[]> legs = new List<double[]>();
                    for (int i = 3; i + 2 < bar.Points.Length; i += 3)
                        legs.Add(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.GetXYZ(bar.Points, i / 3), REXGeomUtilityBase.GetXYZ(bar.Points, i / 3 - 1)));
                    double[] x = legs.Count > 0 ? REXGeomUtilityBase.UnitVector(legs[0]) : new double[] { 1.0, 0.0, 0.0 };
                    // Y: the second leg's part across the first, else across the first in plan, else X
                    double[] y = legs.Count > 1 ? REXGeomUtilityBase.SubXYZ(legs[1], Scaled(x, REXGeomUtilityBase.DotProduct(legs[1], x))) : REXGeomUtilityBase.CrossProduct(new double[] { 0.0, 0.0, 1.0 }, x);
                    y = REXGeomUtilityBase.GetLength(y) > 1e-9 ? REXGeomUtilityBase.UnitVector(y) : new double[] { 1.0, 0.0, 0.0 };
                    foreach (double[] position in bar.Positions())
                    {
                        RCReinforcingBar created = reinforcement.Bars.Add2(bar.ShapeCode, bar.GetBarType(), bar.GetSubType(), bar.Diameter, System.Type.Missing);
                        // the bar's place: its first point, moved by the position (as ReadBars reads it back)
                        RCVector place = created.Position;
                        place.X = bar.Points[0] + position[0];
                        place.Y = bar.Points[1] + position[1];
                        place.Z = bar.Points[2] + position[2];
                        created.SetDirections(x[0], x[1], x[2], y[0], y[1], y[2]);
                        for (int i = 0; i < legs.Count; i++)
                        {
                            RCBarShapeSegment segment = created.Shape.Segments[i + 1];
                            segment.Length = REXGeomUtilityBase.GetLength(legs[i]);
                            segment.Diameter = bar.Diameter;
                            segment.Angle = i == 0 ? 0.0 : REXGeomUtilityBase.AngleBetweenVect(legs[i - 1], legs[i]);
                        }
                        if (progress != null) progress.Step();
                    }
                }
        }
    }

    /// <summary>
    /// Reads the bars placed in the analysis program's footing.
    /// </summary>
    internal class RobotBarReader
    {
        public List<RobotBar> ReadBars(RCReinforcement reinforcement, RCReinforcingBars bars, IREXProgress progress)
        {
            List<RobotBar> result = new List<RobotBar>();
            for (int i = 0; i < bars.Count; i++)
            {
                RCReinforcingBar source = bars[i + 1];
                RobotBar bar = new RobotBar();
                bar.Diameter = source.Diameter;
                bar.ShapeCode = source.ShapeCode;
                bar.SetBarType(source.Type);
                bar.SetSubType(source.SubType);
                RCVector p = source.Position;
                RCVector d = source.DirectionX;
                double length = source.Shape == null ? 0.0 : source.Shape.Length;
                bar.Points = new double[] { p.X, p.Y, p.Z, p.X + d.X * length, p.Y + d.Y * length, p.Z + d.Z * length };
                result.Add(bar);
                if (progress != null) progress.Step();
            }
            return result;
        }
    }

    /// <summary>
    /// Sorts the bars read from the analysis program into the module's sets, in the module's frame
    /// (by the given transformation): longitudinal bars (with their distribution and the direction
    /// it runs in, bars below mid-height first) and transverse bars (stirrups and ties).
    /// </summary>
    internal class BarClassifier
    {
        private readonly eRobotRnfShapeCode shapeCode;
        private readonly object settings;
        private readonly TransformDbl transform;

        public BarClassifier(eRobotRnfShapeCode code, object reinfSettings, TransformDbl cor)
        {
            shapeCode = code;
            settings = reinfSettings;
            transform = cor;
        }

        private BarGeometry ToGeometry(RobotBar bar)
        {
            BarGeometry g = new BarGeometry();
            g.Diameter = bar.Diameter;
            g.Name = bar.ShapeCode;
            g.Points = (double[])bar.Points.Clone();
            g.PointCount = g.Points.Length / 3;
            g.InitialPointCount = g.PointCount;
            g.InitialPoints = (double[])g.Points.Clone();
            g.Transform(transform);
            return g;
        }

        /// <summary>
        /// The distribution of a bar's copies: one segment, its count and (first) spacing.
        /// </summary>
        private static List<CurveSegment> Distribution(RobotBar bar, out double[] direction)
        {
            List<double[]> positions = bar.Positions();
            direction = new double[3];
            CurveSegment segment = new CurveSegment();
            double spacing = 0.0;
            if (positions.Count > 1)
            {
                double[] d = positions[1];
                spacing = Math.Sqrt(d[0] * d[0] + d[1] * d[1] + d[2] * d[2]);
                if (spacing > 0) direction = new double[] { d[0] / spacing, d[1] / spacing, d[2] / spacing };
            }
            segment.Initialize(0.0, spacing * (positions.Count - 1), spacing, positions.Count);
            return new List<CurveSegment> { segment };
        }

        public void Classify(ref List<RobotBar> bars, out List<BarGeometry> lengthsZones, out List<List<CurveSegment>> innessZones,
            out List<double[]> parametersUp, out List<HookParametersRecord> lengthAdditionalRods, out List<List<CurveSegment>> innessAdditionalRods,
            out List<double[]> parametersDown, out List<BarEntry> textRods, out List<RebarBar> textRawAdditionalRods)
        {
            lengthsZones = new List<BarGeometry>();
            innessZones = new List<List<CurveSegment>>();
            parametersUp = new List<double[]>();
            lengthAdditionalRods = new List<HookParametersRecord>();
            innessAdditionalRods = new List<List<CurveSegment>>();
            parametersDown = new List<double[]>();
            textRods = new List<BarEntry>();
            textRawAdditionalRods = new List<RebarBar>();

            double zMin = double.MaxValue, zMax = double.MinValue;
            foreach (RobotBar bar in bars)
                for (int i = 2; i < bar.Points.Length; i += 3)
                {
                    zMin = Math.Min(zMin, bar.Points[i]);
                    zMax = Math.Max(zMax, bar.Points[i]);
                }
            double middle = (zMin + zMax) / 2.0;

            foreach (RobotBar bar in bars)
            {
                double[] direction;
                List<CurveSegment> distribution = Distribution(bar, out direction);
                BarGeometry geometry = ToGeometry(bar);
                bool transverse = bar.GetBarType() == IRCBarType.I_RCBT_TRANSVERSAL || bar.GetBarType() == IRCBarType.RC_BARTYPE_STIRRUP;
                if (transverse)
                {
                    HookParametersRecord record = new HookParametersRecord(geometry);
                    record.IsClosed = true;
                    lengthAdditionalRods.Add(record);
                    innessAdditionalRods.Add(distribution);
                    textRawAdditionalRods.Add(new RebarBar(record));
                }
                else
                {
                    lengthsZones.Add(geometry);
                    innessZones.Add(distribution);
                    textRods.Add(new BarEntry(geometry));
                    bool lower = bar.Points.Length >= 3 && bar.Points[2] <= middle;
                    if (lower) parametersDown.Add(direction);
                    else parametersUp.Add(direction);
                }
            }
        }
    }
}
