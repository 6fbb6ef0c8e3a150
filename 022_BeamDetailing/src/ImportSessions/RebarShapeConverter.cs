// Stands in for the beam handlers' converter of bars read from the analysis program back into
// design items; written from how the handlers call it (RebarBeamExtension.AnalysisImport, App/Host
// BeamReinforcementExtension), doing plain in-memory work.
using System;
using System.Collections.Generic;
using BarGroups;
using CurvedShapes;
using DetailModels;
using HookModels;
using PlacementModels;
using REX.Common.Geometry;
using RobotGeometry;

namespace ImportSessions
{
    /// <summary>
    /// Reads the bars of the program (RebarShapeLoad.RebarShape2, global points) back into the
    /// beam's design items in the frame given: each longitudinal bar gives a BarHookData (and its
    /// CurvedRebarShape), each stirrup or link a RebarPlacement (and its DetailInfo) with the
    /// zone of its positions along the beam.
    /// </summary>
    internal class RebarShapeConverter
    {
        private readonly REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode;
        private readonly REX.Common.Robot.RobotReinfSettings settings;
        private readonly TransformDbl transform;

        public RebarShapeConverter(REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode, REX.Common.Robot.RobotReinfSettings settings, TransformDbl transform)
        {
            this.shapeCode = shapeCode;
            this.settings = settings;
            this.transform = transform ?? new TransformDbl();
        }

        public void Convert(ref List<RebarShapeLoad.RebarShape2> bars, out List<BarHookData> mainBars, out List<PlacementModels.RebarPlacement> placements,
            out List<List<BarGroup>> barGroups, out List<CurvedRebarShape> shapes, out List<DetailInfo> details)
        {
            mainBars = new List<BarHookData>();
            placements = new List<PlacementModels.RebarPlacement>();
            barGroups = new List<List<BarGroup>>();
            shapes = new List<CurvedRebarShape>();
            details = new List<DetailInfo>();
            if (bars == null)
                return;

            foreach (RebarShapeLoad.RebarShape2 bar in bars)
            {
                double[] points = ToLocal(bar.GetPointGroup(0));
                if (IsTransverse(bar.GetBarType()))
                {
                    PlacementModels.RebarPlacement placement = new PlacementModels.RebarPlacement();
                    placement.Coordinates = points;
                    placement.Diameter = bar.GetDiameter();
                    placement.BarDiameter = bar.GetDiameter();
                    placement.Direction = new double[3] { 1, 0, 0 };
                    placements.Add(placement);
                    details.Add(new DetailInfo(placement));
                    barGroups.Add(Zones(bar.Positions));
                }
                else
                {
                    BarHookData data = new BarHookData();
                    data.Points = points;
                    data.Diameter = bar.GetDiameter();
                    data.BarDiameter = bar.GetDiameter();
                    mainBars.Add(data);
                    shapes.Add(new CurvedRebarShape(data));
                }
            }
        }

        private static bool IsTransverse(butl.IRCBarType type)
        {
            switch (type)
            {
                case butl.IRCBarType.bTypeStirrup:
                case butl.IRCBarType.irbtStirrup:
                case butl.IRCBarType.irbtLink:
                case butl.IRCBarType.I_BT_STIRRUP:
                case butl.IRCBarType.I_BT_TRANSVERSAL:
                case butl.IRCBarType.I_RCBT_TRANSVERSAL:
                case butl.IRCBarType.RBT_TRANSVERSAL:
                case butl.IRCBarType.RC_BARTYPE_STIRRUP:
                case butl.IRCBarType.RC_BARTYPE_STIRRUPGENERIC:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// One zone from the first to the last position along the beam (local X), its spacing
        /// the mean distance between them; empty without positions.
        /// </summary>
        private List<BarGroup> Zones(List<RobotPoint> positions)
        {
            List<BarGroup> zones = new List<BarGroup>();
            if (positions == null || positions.Count == 0)
                return zones;
            double first = ToLocal(positions[0])[0];
            double last = ToLocal(positions[positions.Count - 1])[0];
            int count = Math.Max(1, positions.Count - 1);
            double length = Math.Abs(last - first);
            BarGroup zone = new BarGroup();
            zone.Set(Math.Min(first, last), length, positions.Count > 1 ? length / count : 0.0, count);
            zones.Add(zone);
            return zones;
        }

        private double[] ToLocal(List<RobotPoint> points)
        {
            if (points == null)
                return new double[0];
            double[] local = new double[3 * points.Count];
            for (int i = 0; i < points.Count; i++)
                ToLocal(points[i]).CopyTo(local, 3 * i);
            return local;
        }

        /// <summary>
        /// The point in the frame: its offset from the origin projected on each (orthonormal) axis.
        /// </summary>
        private double[] ToLocal(RobotPoint point)
        {
            double[] d = { point.GetX() - transform.Origin[0], point.GetY() - transform.Origin[1], point.GetZ() - transform.Origin[2] };
            return new double[3] { Dot(d, transform.BasisX), Dot(d, transform.BasisY), Dot(d, transform.BasisZ) };
        }

        private static double Dot(double[] a, double[] b)
        {
            return a[0] * b[0] + a[1] * b[1] + a[2] * b[2];
        }
    }
}
