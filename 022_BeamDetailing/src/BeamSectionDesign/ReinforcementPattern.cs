using System;
using System.Collections.Generic;
using RebarSpans;

namespace BeamSectionDesign
{
    /// <summary>
    /// The positions across the section (x) of the longitudinal bars of every span: the bottom
    /// bars run from the first to the last bottom corner, the top bars from the left to the right
    /// top corner, evenly spaced. With inner limits (a flanged layout) the four outer and inner
    /// bars of a face keep their places and counts gives how many bars lie in each of the three
    /// zones between them (bottom: counts[0..2], top: counts[3..5]). The bars of the stirrup groups
    /// keep the x they are given. LayOutBars works the positions out from the runs added; the
    /// element lists then give them (bottom, top, first groups, other groups) in the order laid out.
    /// </summary>
    internal class ReinforcementPattern
    {
        /// <summary>
        /// One bar of the pattern: its x across the section (X), its diameter, its run along the
        /// beam and its y.
        /// </summary>
        internal class PatternBar
        {
            public double X;
            public double Diameter;
            public double Start;
            public double End;
            public double Y;
            public RebarType Type;
        }

        private readonly double[] bottomLimits;
        private readonly double[] topLimits;
        private readonly int[] zoneCounts;
        private readonly List<PatternBar> bottomRuns = new List<PatternBar>();
        private readonly List<PatternBar> topRuns = new List<PatternBar>();
        private readonly List<PatternBar> bottom = new List<PatternBar>();
        private readonly List<PatternBar> top = new List<PatternBar>();
        private readonly List<PatternBar> firstGroups = new List<PatternBar>();
        private readonly List<PatternBar> otherGroups = new List<PatternBar>();

        /// <summary>The number of bottom bars of a span.</summary>
        public int BottomBarCount;
        /// <summary>The number of top bars of a span.</summary>
        public int TopBarCount;

        private int startSpan;
        private double width;
        private double height;
        private double cover;
        private double stirrupDiameter;
        private double stirrupBend;

        public ReinforcementPattern(double bottomFirstX, double bottomLastX, double topLeftX, double topRightX)
        {
            bottomLimits = new double[] { bottomFirstX, bottomLastX };
            topLimits = new double[] { topLeftX, topRightX };
        }

        public ReinforcementPattern(double bottomFirstX, double bottomLastX, double topLeftX, double topRightX,
            double bottomInnerFirstX, double bottomInnerLastX, double topInnerFirstX, double topInnerLastX, int[] counts)
        {
            bottomLimits = new double[] { bottomFirstX, bottomInnerFirstX, bottomInnerLastX, bottomLastX };
            topLimits = new double[] { topLeftX, topInnerFirstX, topInnerLastX, topRightX };
            zoneCounts = counts;
        }

        /// <summary>The first span laid out.</summary>
        public void SetStartSpan(int span) { startSpan = span; }
        /// <summary>The section width.</summary>
        public void SetWidth(double value) { width = value; }
        /// <summary>The section height.</summary>
        public void SetHeight(double value) { height = value; }
        /// <summary>The concrete cover.</summary>
        public void SetCover(double value) { cover = value; }
        /// <summary>The stirrup diameter.</summary>
        public void SetStirrupDiameter(double value) { stirrupDiameter = value; }
        /// <summary>The stirrup bend diameter.</summary>
        public void SetStirrupBendDiameter(double value) { stirrupBend = value; }

        /// <summary>The bottom bars of a span: their diameter and their run along the beam.</summary>
        public void AddBottomRun(double diameter, double start, double end)
        {
            bottomRuns.Add(new PatternBar { Diameter = diameter, Start = start, End = end });
        }

        /// <summary>The top bars of a span: their diameter and their run along the beam.</summary>
        public void AddTopRun(double diameter, double start, double end)
        {
            topRuns.Add(new PatternBar { Diameter = diameter, Start = start, End = end });
        }

        /// <summary>A bar of the first stirrup groups, at x, y.</summary>
        public void AddFirstGroupBar(RebarType type, double diameter, double start, double end, double x, double y)
        {
            firstGroups.Add(new PatternBar { Type = type, Diameter = diameter, Start = start, End = end, X = x, Y = y });
        }

        /// <summary>A bar of the other stirrup groups, at x, y.</summary>
        public void AddOtherGroupBar(RebarType type, double diameter, double start, double end, double x, double y)
        {
            otherGroups.Add(new PatternBar { Type = type, Diameter = diameter, Start = start, End = end, X = x, Y = y });
        }

        /// <summary>
        /// Lays out the bottom and top bars of every span added.
        /// </summary>
        public void LayOutBars()
        {
            bottom.Clear();
            top.Clear();
            double[] bottomX = Positions(bottomLimits, BottomBarCount, 0);
            double[] topX = Positions(topLimits, TopBarCount, 3);
            foreach (PatternBar run in bottomRuns)
                foreach (double x in bottomX)
                    bottom.Add(new PatternBar { X = x, Diameter = run.Diameter, Start = run.Start, End = run.End, Type = RebarType.Intermediate });
            foreach (PatternBar run in topRuns)
                foreach (double x in topX)
                    top.Add(new PatternBar { X = x, Diameter = run.Diameter, Start = run.Start, End = run.End, Type = RebarType.SecondGroup });
        }

        public List<PatternBar> GetBottomBars() { return bottom; }

        public List<PatternBar> GetTopBars() { return top; }

        public List<PatternBar> GetFirstGroupBars() { return firstGroups; }

        public List<PatternBar> GetOtherGroupBars() { return otherGroups; }

        /// <summary>
        /// count positions from the first limit to the last: with the inner limits and zone counts
        /// that add up, the four limits and the zone bars evenly inside each zone; otherwise evenly
        /// from the first to the last limit.
        /// </summary>
        private double[] Positions(double[] limits, int count, int firstZone)
        {
            count = Math.Max(0, count);
            double[] result = new double[count];
            if (count == 0)
                return result;
            if (limits.Length == 4 && zoneCounts != null && zoneCounts.Length >= firstZone + 3 && count >= 4
                && zoneCounts[firstZone] + zoneCounts[firstZone + 1] + zoneCounts[firstZone + 2] + 4 == count)
            {
                int k = 0;
                for (int zone = 0; zone < 3; zone++)
                {
                    result[k++] = limits[zone];
                    int n = zoneCounts[firstZone + zone];
                    for (int j = 1; j <= n; j++)
                        result[k++] = limits[zone] + (limits[zone + 1] - limits[zone]) * j / (n + 1);
                }
                result[k] = limits[3];
                return result;
            }
            double first = limits[0], last = limits[limits.Length - 1];
            for (int j = 0; j < count; j++)
                result[j] = count == 1 ? 0.5 * (first + last) : first + (last - first) * j / (count - 1);
            return result;
        }
    }
}
