using System;
using System.Collections.Generic;

using DrawingOptions;

namespace FootingReinforcement
{
    /// <summary>
    /// The reinforcement calculation of a spread footing: from the footing and column sections
    /// (x y z triples, base units) and the bar choices it lays out the bottom mat in both
    /// directions, the top mat when the top bars are enabled, the dowels at the column corners and
    /// the pier stirrups, each with its distribution.
    /// </summary>
    internal class CalculationRunner
    {
        private readonly GenerationContext context;
        private readonly PointGeometryData steel;
        private readonly BarParameters bars;
        private readonly DowelParameters dowels;
        private readonly DrawingOptionsValues stirrups;

        public CalculationRunner(GenerationContext context, PointGeometryData steel, BarParameters bars, DowelParameters dowels, DrawingOptionsValues stirrups)
        {
            this.context = context;
            this.steel = steel;
            this.bars = bars;
            this.dowels = dowels;
            this.stirrups = stirrups;
        }

        private static double[] Box(double[] points)
        {
            double[] box = { double.MaxValue, double.MaxValue, double.MaxValue, double.MinValue, double.MinValue, double.MinValue };
            if (points == null) return new double[6];
            for (int i = 0; i + 2 < points.Length; i += 3)
                for (int k = 0; k < 3; k++)
                {
                    box[k] = Math.Min(box[k], points[i + k]);
                    box[k + 3] = Math.Max(box[k + 3], points[i + k]);
                }
            return box;
        }

        private double Diameter(int index)
        {
            return steel.Segments != null && index >= 0 && index < steel.Segments.Length ? steel.Segments[index].Diameter : 0.0;
        }

        /// <summary>
        /// The steel of a catalogue entry: a bar's Name, which the drawing gives its 3D bar as its
        /// steel.
        /// </summary>
        private string Steel(int index)
        {
            return steel.Segments != null && index >= 0 && index < steel.Segments.Length ? steel.Segments[index].Material : "";
        }

        /// <summary>
        /// The catalogue entry of a bar: its index where the bar-shape builders set one, else the
        /// id the model's bar-type builders set.
        /// </summary>
        private static int Entry(int index, int id)
        {
            return index != 0 ? index : id;
        }

        private static BarGeometry Straight(double[] a, double[] b, int barIndex, double diameter, string name)
        {
            BarGeometry g = new BarGeometry();
            g.Points = new double[] { a[0], a[1], a[2], b[0], b[1], b[2] };
            g.PointCount = 2;
            g.InitialPointCount = 2;
            g.InitialPoints = (double[])g.Points.Clone();
            g.BarIndex = barIndex;
            g.SegmentIndex = barIndex;
            g.Diameter = diameter;
            g.Name = name;
            g.Origin = new double[] { a[0], a[1], a[2] };
            return g;
        }

        private static CurveSegment[] Distribution(double length, double spacing)
        {
            CurveSegment s = new CurveSegment();
            int count = spacing > 0 ? (int)Math.Floor(length / spacing + 1e-9) + 1 : 1;
            s.Initialize(0.0, spacing * (count - 1), spacing, count);
            return new CurveSegment[] { s };
        }

        /// <summary>
        /// The distribution of a bar over the given length along the direction, from the bar's
        /// start point to the last bar's.
        /// </summary>
        private static CurveSegment[] Distribution(BarGeometry bar, double[] direction, double length, double spacing)
        {
            CurveSegment[] d = Distribution(length, spacing);
            double[] a = bar.StartPoint;
            d[0].StartPoint = a;
            d[0].EndPoint = new double[] { a[0] + direction[0] * d[0].Length, a[1] + direction[1] * d[0].Length, a[2] + direction[2] * d[0].Length };
            return d;
        }

        /// <summary>
        /// One mat: a bar in X distributed along Y and a bar in Y distributed along X, each running
        /// so that its distribution is on its left (the side the hosts lay a bar set out on), the
        /// cover to the bars' faces (the first layer's centre half its diameter in from it), the
        /// second layer on the first (above it in the bottom mat, under it in the top mat: side -1).
        /// </summary>
        private void AddMat(List<BarGeometry> main, List<CurveSegment[]> distributions, List<double[]> directions, List<double> spacings,
            double[] box, double cover, double edgeX, double edgeY, double level, double side, double spacing, int barIndex, int secondIndex)
        {
            double x0 = box[0] + cover + edgeX, x1 = box[3] - cover - edgeX;
            double y0 = box[1] + cover + edgeY, y1 = box[4] - cover - edgeY;
            if (x1 <= x0 || y1 <= y0) return;
            level += side * 0.5 * Diameter(barIndex);
            main.Add(Straight(new[] { x0, y0, level }, new[] { x1, y0, level }, barIndex, Diameter(barIndex), Steel(barIndex)));
            directions.Add(new double[] { 0.0, 1.0, 0.0 });
            distributions.Add(Distribution(main[main.Count - 1], directions[directions.Count - 1], y1 - y0, spacing));
            // the first bar's distance from the footing's edge, where the drawing's distribution starts
            distributions[distributions.Count - 1][0].Offset = y0 - box[1];
            spacings.Add(spacing);
            double up = level + side * 0.5 * (Diameter(barIndex) + Diameter(secondIndex));
            main.Add(Straight(new[] { x0, y1, up }, new[] { x0, y0, up }, secondIndex, Diameter(secondIndex), Steel(secondIndex)));
            directions.Add(new double[] { 1.0, 0.0, 0.0 });
            distributions.Add(Distribution(main[main.Count - 1], directions[directions.Count - 1], x1 - x0, spacing));
            distributions[distributions.Count - 1][0].Offset = x0 - box[0];
            spacings.Add(spacing);
        }

        public CalculationResult Run()
        {
            CalculationResult result = new CalculationResult();
            double[] footing = Box(context.BottomSection ?? context.BottomOutline);
            double bottom = footing[2];
            double top = footing[2] + Math.Max(context.AdditionalHeight, footing[5] - footing[2]);
            // the footing's top face: its top section where the geometry gives one
            if (context.TopSection != null && context.TopSection.Length >= 3)
                top = Math.Max(top, Box(context.TopSection)[5]);

            List<BarGeometry> main = new List<BarGeometry>();
            List<CurveSegment[]> distributions = new List<CurveSegment[]>();
            List<double[]> directions = new List<double[]>();
            List<double> spacings = new List<double>();
            // as the builders fill the layers: the mat they name Top* is laid always, on the
            // footing's bottom (the export takes the first two main bars as the bottom bars and
            // gives the analysis program its cover as the footing's), the one they name Bottom*
            // only when it is enabled, under the top face; a layer without a spacing has one bar in
            // each direction. The bars are the catalogue entries the builders give: by index (the
            // bar shapes) or by id (the model's bar types).
            AddMat(main, distributions, directions, spacings, footing, bars.TopCover, bars.TopEdgeX, bars.TopEdgeY,
                bottom + bars.TopCover, 1.0, bars.TopSpacing, Entry(bars.TopBarIndex, bars.TopBarId), Entry(bars.TopSecondaryIndex, bars.TopSecondaryBarId));
            if (bars.BottomEnabled)
                AddMat(main, distributions, directions, spacings, footing, bars.BottomCover, bars.BottomEdgeX, bars.BottomEdgeY,
                    top - bars.BottomCover, -1.0, bars.BottomSpacing, Entry(bars.BottomBarIndex, bars.BottomBarId), Entry(bars.BottomSecondaryIndex, bars.BottomSecondaryBarId));
            result.MainBars = main.ToArray();
            result.MainBarDistributions = distributions.ToArray();
            result.MainBarDirections = directions.ToArray();
            result.MainBarSpacings = spacings.ToArray();
            result.MainBarCount = main.Count;
            // the layout the BIM host gives each main bar when it creates it: its spacing (its
            // distribution is added to it afterwards)
            result.LayoutOffsets = spacings.ToArray();

            // dowels at the column's corners, from the bottom mat to the top of the pier
            double[] column = Box(context.ColumnSection ?? context.ColumnOutline);
            List<BarGeometry> dowelBars = new List<BarGeometry>();
            if (dowels.IsEnabled && column[3] > column[0])
            {
                // the dowels' centres inside the tie (its centreline at the cover, as the export takes
                // its width): half the tie's diameter and half their own in from it
                double c = Math.Max(dowels.CoverLimit, 0.0) + 0.5 * ((stirrups.IsEnabled ? Diameter(stirrups.Mode) : 0.0) + Diameter(Entry(dowels.BarIndex, dowels.BarId)));
                double zBottom = bottom + bars.TopCover;
                double zTop = Math.Max(top + context.ColumnHeight, zBottom + dowels.MinLength);
                if (dowels.MaxLength > 0) zTop = Math.Min(zTop, zBottom + dowels.MaxLength);
                double[][] corners =
                {
                    new[] { column[0] + c, column[1] + c }, new[] { column[3] - c, column[1] + c },
                    new[] { column[3] - c, column[4] - c }, new[] { column[0] + c, column[4] - c }
                };
                foreach (double[] p in corners)
                    dowelBars.Add(Straight(new[] { p[0], p[1], zBottom }, new[] { p[0], p[1], zTop }, Entry(dowels.BarIndex, dowels.BarId), Diameter(Entry(dowels.BarIndex, dowels.BarId)), Steel(Entry(dowels.BarIndex, dowels.BarId))));
            }
            result.Dowels = dowelBars.ToArray();
            result.DowelBars = result.Dowels;
            // the export sends the dowels as anchors, which the rebar-set export lists (as the
            // pedestal's bars) where the export reads them
            result.Anchors = result.Dowels;
            result.AnchorCount = dowelBars.Count;
            result.PedestalBars = result.Dowels;

            // pier stirrups: closed ties around the column inside the footing's top part, at the
            // stirrups' cover (the builders keep it in Scale, the spacing in Tolerance)
            if (stirrups.IsEnabled && column[3] > column[0])
            {
                double c = Math.Max(stirrups.Scale, 0.0);
                HookParametersRecord tie = new HookParametersRecord();
                double z = top - c;
                tie.Points = new double[]
                {
                    column[0] + c, column[1] + c, z, column[3] - c, column[1] + c, z,
                    column[3] - c, column[4] - c, z, column[0] + c, column[4] - c, z, column[0] + c, column[1] + c, z
                };
                tie.PointCount = 5;
                tie.InitialPointCount = 5;
                tie.InitialPoints = (double[])tie.Points.Clone();
                tie.IsClosed = true;
                // the stirrup bar's entry in the catalogue (BuildPedestalRebars* keeps it in Mode)
                tie.BarIndex = stirrups.Mode;
                tie.SegmentIndex = stirrups.Mode;
                tie.Diameter = Diameter(stirrups.Mode);
                tie.Name = Steel(stirrups.Mode);
                tie.Normal = new double[] { 0.0, 0.0, 1.0 };
                tie.Origin = new double[] { column[0] + c, column[1] + c, z };
                // the BIM host creates the tie from its corner (Origin) and the diagonal to the
                // opposite corner (Direction); the drawing and the bar placement lay the ties out
                // down from the first one (AxisDirection, SecondaryDirection)
                tie.Direction = new double[] { column[3] - column[0] - 2 * c, column[4] - column[1] - 2 * c, 0.0 };
                result.StirrupDirection = new double[] { 0.0, 0.0, -1.0 };
                tie.AxisDirection = result.StirrupDirection;
                tie.SecondaryDirection = result.StirrupDirection;
                double spacing = stirrups.Tolerance > 0 ? stirrups.Tolerance : (top - bottom) / 2;
                result.Stirrup = tie;
                result.StirrupData = tie;
                result.BarSource = tie;
                // the stirrup's distribution, which every export puts in the stirrups' list of
                // distributions (HookItems): from the first tie down to the last
                result.StirrupDistribution = Distribution(tie, result.StirrupDirection, Math.Max(0.0, top - bottom - 2 * c), spacing);
                result.StirrupDistributions = new CurveSegment[][] { result.StirrupDistribution };
                result.StirrupCount = 1;
                result.RebarBarCount = 1;
                // the export lays the tie out along its dowel line (from the first tie to the
                // last), at the ties' spacing, as many times as there are ties
                CurveSegment ties = result.StirrupDistribution[0];
                result.DowelLine = new double[] { ties.StartPoint[0], ties.StartPoint[1], ties.StartPoint[2], ties.EndPoint[0], ties.EndPoint[1], ties.EndPoint[2] };
                result.DowelSpacing = spacing;
                result.DowelNumber = ties.Count;
                result.DowelCount = 1;
            }

            result.BarCount = result.MainBarCount + result.AnchorCount + result.StirrupCount;
            result.SecondaryBars = new BarGeometry[0];
            return result;
        }
    }
}
