// Stands in for the beam handlers' geometry and bar calculator of the analysis-program import
// path; written from how the handlers call it (RebarBeamExtension.AnalysisExport/.AnalysisImport, App/Host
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
    /// Turns the beam design data into what the analysis program takes: the spans, support widths
    /// and section of the beam, and one bar (RebarShapeLoad.RebarShape2) per designed bar or
    /// stirrup, its points placed by the frame given to the constructor and its positions
    /// (RebarLayout.Positions) filled from the zones of a ContourSegments.GetDistribution().
    /// </summary>
    internal class BeamGeometryCalculator
    {
        private readonly REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode;
        private readonly TransformDbl transform;

        /// <summary>
        /// A calculator whose frame is the global one moved to origin, shifted by offsetX along X
        /// and offsetZ along Z.
        /// </summary>
        public BeamGeometryCalculator(REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode, double[] origin, double offsetX, double offsetZ)
        {
            this.shapeCode = shapeCode;
            transform = new TransformDbl();
            double[] start = origin ?? new double[3];
            transform.Origin = new double[3] { start[0] + offsetX, start[1], start[2] + offsetZ };
        }

        /// <summary>
        /// A calculator that places the bars' local points by this frame.
        /// </summary>
        public BeamGeometryCalculator(REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode, TransformDbl transform)
        {
            this.shapeCode = shapeCode;
            this.transform = transform ?? new TransformDbl();
        }

        public REX.Common.Robot.Reinforcement.eRobotRnfShapeCode ShapeCode
        {
            get { return shapeCode; }
        }

        /// <summary>
        /// The beam as the program takes it: spans holds the axis distance between consecutive
        /// supports (spanCount entries), supports the width of each support (spanCount + 1
        /// entries, 0 where there is none). width and height are the extent of the section outline
        /// (x, y pairs) from pair startIndex on; without an outline the contour serves.
        /// </summary>
        public void ComputeContour(int spanCount, double[] contour, double[] supportPositions, double[] supportWidths, double[] outline, int startIndex,
            out double width, out double height, out List<double> spans, out List<double> supports)
        {
            double[] section = outline != null && outline.Length >= 2 ? outline : contour;
            int first = Math.Max(0, startIndex);
            int last = section == null ? -1 : section.Length / 2 - 1;
            ComputeContour(spanCount, section, supportPositions, supportWidths, first, last, out width, out height, out spans, out supports);
        }

        /// <summary>
        /// As above, the section extent taken from the contour pairs firstIndex to lastIndex.
        /// </summary>
        public void ComputeContour(int spanCount, double[] contour, double[] supportPositions, double[] supportWidths, int firstIndex, int lastIndex,
            out double width, out double height, out List<double> spans, out List<double> supports)
        {
            spans = new List<double>();
            supports = new List<double>();
            for (int i = 0; i < spanCount; i++)
            {
                double from = ValueAt(supportPositions, i);
                double to = ValueAt(supportPositions, i + 1);
                spans.Add(to - from);
            }
            for (int i = 0; i <= spanCount; i++)
                supports.Add(ValueAt(supportWidths, i));

            Extent(contour, firstIndex, lastIndex, out width, out height);
        }

        /// <summary>
        /// The section and spans of a beam read from the design data: height and width are the
        /// largest section height and width (the outline extent where none is given), spans the
        /// first levelCount span lengths, supports one entry per support taken from
        /// levelElevations (0 where it has none).
        /// </summary>
        public void ComputeSection(int levelCount, double[] outlineContour, double[] levelElevations, double[] spanLengths, double[] sectionHeights, double[] sectionWidths,
            out double height, out double width, out List<double> spans, out List<double> supports)
        {
            Extent(outlineContour, 0, outlineContour == null ? -1 : outlineContour.Length / 2 - 1, out width, out height);
            if (sectionHeights != null && sectionHeights.Length > 0)
                height = Max(sectionHeights);
            if (sectionWidths != null && sectionWidths.Length > 0)
                width = Max(sectionWidths);

            int count = spanLengths == null ? 0 : Math.Min(Math.Max(levelCount, 0), spanLengths.Length);
            if (levelCount <= 0 && spanLengths != null)
                count = spanLengths.Length;
            spans = new List<double>();
            supports = new List<double>();
            for (int i = 0; i < count; i++)
                spans.Add(spanLengths[i]);
            for (int i = 0; i <= count; i++)
                supports.Add(ValueAt(levelElevations, i));
        }

        /// <summary>
        /// A longitudinal bar from a designed bar: its points (x, y, z triples) placed by the
        /// frame, its diameter, and one position at its first point.
        /// </summary>
        public RebarShapeLoad.RebarShape2 CreateBar(CurvedRebarShape shape)
        {
            BarHookData data = shape.GetPlacement();
            RebarShapeLoad.RebarShape2 bar = new RebarShapeLoad.RebarShape2(true);
            bar.SetDiameter(data.Diameter > 0 ? data.Diameter : data.BarDiameter);
            FillPoints(bar, data.Points);
            return bar;
        }

        /// <summary>
        /// A stirrup from a designed stirrup: its points placed by the frame, its diameter, and one
        /// position at its first point.
        /// </summary>
        public RebarShapeLoad.RebarShape2 CreateStirrup(DetailInfo detail)
        {
            PlacementModels.RebarPlacement placement = detail.GetPlacement();
            RebarShapeLoad.RebarShape2 bar = new RebarShapeLoad.RebarShape2(false);
            bar.SetDiameter(placement.Diameter > 0 ? placement.Diameter : placement.BarDiameter);
            FillPoints(bar, placement.Coordinates);
            return bar;
        }

        /// <summary>
        /// Spaces the bar's positions evenly by spacing along the beam axis (the frame's X) from
        /// its first one, keeping their number; append adds one more position after the last.
        /// </summary>
        public void UpdateBar(RebarShapeLoad.RebarShape2 bar, double spacing, bool append)
        {
            if (bar.Positions.Count == 0)
                return;
            int count = bar.Positions.Count + (append ? 1 : 0);
            RobotPoint first = bar.Positions[0];
            bar.Positions.Clear();
            for (int i = 0; i < count; i++)
                bar.Positions.Add(Along(first, BeamAxis, i * spacing));
        }

        /// <summary>
        /// Fills the bar's positions from the zones of every span (one BarGroup[] per span) along
        /// the beam axis, measured from the bar's first position; append keeps those already there.
        /// </summary>
        public void UpdateBar(RebarShapeLoad.RebarShape2 bar, BarGroup[][] spanZones, bool append)
        {
            List<BarGroup> zones = new List<BarGroup>();
            if (spanZones != null)
                foreach (BarGroup[] span in spanZones)
                    if (span != null)
                        zones.AddRange(span);
            Distribute(bar, zones.ToArray(), BeamAxis, append);
        }

        /// <summary>
        /// Fills the bar's positions from the zones along the beam axis, measured from the bar's
        /// first position; append keeps the positions already there.
        /// </summary>
        public void ApplySpacing(RebarShapeLoad.RebarShape2 bar, BarGroup[] groups, bool append)
        {
            Distribute(bar, groups, BeamAxis, append);
        }

        /// <summary>
        /// Fills the stirrup's positions from the zones along the placement's direction (local,
        /// turned by the frame), or along the beam axis when the placement has none.
        /// </summary>
        public void ApplySpatialSpacing(PlacementModels.RebarPlacement placement, RebarShapeLoad.RebarShape2 bar, BarGroup[] groups)
        {
            double[] direction = placement.Direction != null && placement.Direction.Length >= 3 && Length(placement.Direction) > 1E-9
                ? Rotate(placement.Direction)
                : BeamAxis;
            Distribute(bar, groups, direction, false);
        }

        /// <summary>
        /// Fills a longitudinal bar's positions from the zones across the section (the frame's Y
        /// axis), measured from the bar's first position.
        /// </summary>
        public void ApplyCurvedSpacing(BarHookData data, RebarShapeLoad.RebarShape2 bar, BarGroup[] groups)
        {
            Distribute(bar, groups, new double[] { 0, 1, 0 }, false);
        }

        private void Distribute(RebarShapeLoad.RebarShape2 bar, BarGroup[] groups, double[] axis, bool append)
        {
            if (groups == null || groups.Length == 0)
                return;
            RobotPoint first = bar.Positions.Count > 0 ? bar.Positions[0] : Place(new double[3], 0);
            if (!append)
                bar.Positions.Clear();
            double last = double.NaN;
            foreach (BarGroup group in groups)
            {
                if (group == null)
                    continue;
                for (int k = 0; k <= group.BarCount; k++)
                {
                    double offset = group.Offset + k * group.Spacing;
                    if (offset > group.Offset + group.Length + 1E-9)
                        break;
                    if (!double.IsNaN(last) && Math.Abs(offset - last) < 1E-9)
                        continue;
                    bar.Positions.Add(Along(first, axis, offset));
                    last = offset;
                    if (group.Spacing <= 0)
                        break;
                }
            }
        }

        private void FillPoints(RebarShapeLoad.RebarShape2 bar, double[] coordinates)
        {
            List<RobotPoint> points = new List<RobotPoint>();
            int count = coordinates == null ? 0 : coordinates.Length / 3;
            for (int i = 0; i < count; i++)
                points.Add(Place(coordinates, i));
            bar.SetPointGroup(0, points);
            bar.ShapeTransform = new TransformDbl(transform);
            bar.Positions.Add(points.Count > 0 ? new RobotPoint(points[0]) : Place(new double[3], 0));
        }

        // The beam axis in the frame (its X; BasisX gives it among the design points).
        private static readonly double[] BeamAxis = { 1, 0, 0 };

        /// <summary>A design point in the frame: its distances from the origin along the frame's axes.</summary>
        private RobotPoint Place(double[] coordinates, int index)
        {
            double[] o = transform.Origin;
            double[] d = { coordinates[3 * index] - o[0], coordinates[3 * index + 1] - o[1], coordinates[3 * index + 2] - o[2] };
            return new RobotPoint(Dot(d, transform.BasisX), Dot(d, transform.BasisY), Dot(d, transform.BasisZ));
        }

        private static double Dot(double[] a, double[] b)
        {
            return a[0] * b[0] + a[1] * b[1] + a[2] * b[2];
        }

        private double[] Rotate(double[] v)
        {
            double[] r = { Dot(v, transform.BasisX), Dot(v, transform.BasisY), Dot(v, transform.BasisZ) };
            double l = Length(r);
            for (int i = 0; i < 3; i++)
                r[i] /= l;
            return r;
        }

        private static RobotPoint Along(RobotPoint from, double[] axis, double distance)
        {
            return new RobotPoint(from.GetX() + distance * axis[0], from.GetY() + distance * axis[1], from.GetZ() + distance * axis[2]);
        }

        private static void Extent(double[] pairs, int firstIndex, int lastIndex, out double width, out double height)
        {
            width = 0;
            height = 0;
            if (pairs == null)
                return;
            double minX = double.MaxValue, maxX = double.MinValue, minY = double.MaxValue, maxY = double.MinValue;
            for (int i = Math.Max(0, firstIndex); i <= lastIndex && 2 * i + 1 < pairs.Length; i++)
            {
                minX = Math.Min(minX, pairs[2 * i]);
                maxX = Math.Max(maxX, pairs[2 * i]);
                minY = Math.Min(minY, pairs[2 * i + 1]);
                maxY = Math.Max(maxY, pairs[2 * i + 1]);
            }
            if (maxX >= minX)
            {
                width = maxX - minX;
                height = maxY - minY;
            }
        }

        private static double ValueAt(double[] values, int index)
        {
            return values != null && index >= 0 && index < values.Length ? values[index] : 0.0;
        }

        private static double Max(double[] values)
        {
            double max = values[0];
            foreach (double value in values)
                max = Math.Max(max, value);
            return max;
        }

        private static double Length(double[] v)
        {
            return Math.Sqrt(v[0] * v[0] + v[1] * v[1] + v[2] * v[2]);
        }
    }
}
