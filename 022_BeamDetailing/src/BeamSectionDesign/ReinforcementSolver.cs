using System;
using DesignModes;

namespace BeamSectionDesign
{
    using PlacementModels;

    /// <summary>
    /// Lays the longitudinal bars inside the stirrups of the section. For each side of the
    /// section outline it gives the bar centres (x, y, z triples, z = 0), one inward direction per
    /// bar, the side's inward normal and its direction (from its first corner to its second). The
    /// bars of a side run evenly from corner to corner of the stirrup, moved in from the stirrup's
    /// centre line by half the stirrup diameter and half the bar diameter, so the corner bars are
    /// shared by the two sides that meet there.
    /// </summary>
    internal class ReinforcementSolver
    {
        /// <summary>
        /// The bars inside one closed stirrup; returns the number of bars laid out over all sides.
        /// </summary>
        public int LayOutInClosedStirrup(ref double[][] startPoint, ref double[][] direction, ref double[][] normalVector,
            ref double[][] leftVector, RebarPlacement stirrup, int[] barCounts, double diameter)
        {
            return LayOut(ref startPoint, ref direction, ref normalVector, ref leftVector, null, stirrup, barCounts, diameter, true);
        }

        /// <summary>
        /// The bars inside one stirrup, closed or open.
        /// </summary>
        public int LayOutInStirrup(ref double[][] startPoint, ref double[][] direction, ref double[][] normalVector,
            ref double[][] leftVector, RebarPlacement stirrup, int[] barCounts, double diameter, bool closed)
        {
            return LayOut(ref startPoint, ref direction, ref normalVector, ref leftVector, null, stirrup, barCounts, diameter, closed);
        }

        /// <summary>
        /// The bars inside the stirrups of the section (the widest, the one of most points, carries
        /// them); groupNums gets for each side the numbers (from 1) of its bars.
        /// </summary>
        public int LayOutInWidestStirrup(ref double[][] startPoint, ref double[][] direction, ref double[][] normalVector,
            ref double[][] leftVector, ref int[][] groupNums, RebarPlacement[] stirrups, DesignMode mode, int[] barCounts,
            int[] groupIndexes, double diameter)
        {
            RebarPlacement stirrup = stirrups[0];
            foreach (RebarPlacement candidate in stirrups)
            {
                if (candidate.Points != null && (stirrup.Points == null || candidate.Points.Length > stirrup.Points.Length))
                    stirrup = candidate;
            }
            if (groupNums == null || groupNums.Length != barCounts.Length)
                groupNums = new int[barCounts.Length][];
            return LayOut(ref startPoint, ref direction, ref normalVector, ref leftVector, groupNums, stirrup, barCounts, diameter, stirrup.Closed);
        }

        /// <summary>
        /// The bars of the support and span groups laid beside the main bars of a side: for group
        /// g, counts[g] bars in the gaps between the side's bars (the middle of each gap in turn,
        /// from the first), each pointing along the side's normal; a group without bars gets none.
        /// </summary>
        public void LayOutGroupBars(ref double[][] points, ref double[][] directions, double[] normal, double[] left,
            int[] counts, double[] sidePoints, int[] sideBars)
        {
            points = new double[counts.Length][];
            directions = new double[counts.Length][];
            int sideCount = sidePoints == null ? 0 : sidePoints.Length / 3;
            for (int g = 0; g < counts.Length; g++)
            {
                int n = Math.Max(0, counts[g]);
                points[g] = new double[3 * n];
                directions[g] = new double[3 * n];
                for (int k = 0; k < n; k++)
                {
                    double[] point = new double[3];
                    if (sideCount >= 2)
                    {
                        int gap = k % (sideCount - 1);
                        for (int c = 0; c < 3; c++)
                            point[c] = 0.5 * (sidePoints[3 * gap + c] + sidePoints[3 * (gap + 1) + c]);
                    }
                    else if (sideCount == 1)
                    {
                        Array.Copy(sidePoints, point, 3);
                    }
                    Array.Copy(point, 0, points[g], 3 * k, 3);
                    if (normal != null)
                        Array.Copy(normal, 0, directions[g], 3 * k, 3);
                }
            }
        }

        /// <summary>
        /// The bars along a link (a stirrup of two points): barCounts[0] bars from one end to the
        /// other, on the side of the link's left normal, each pointing along it.
        /// </summary>
        public void LayOutAlongLink(ref double[] points, ref double[] directions, RebarPlacement link, int[] barCounts, double diameter)
        {
            double[] line = link.Points;
            int n = barCounts.Length > 0 ? Math.Max(0, barCounts[0]) : 0;
            points = new double[3 * n];
            directions = new double[3 * n];
            if (line == null || line.Length < 6 || n == 0)
                return;
            double[] normal = SectionPolygon.LeftNormal(line, 0, 1);
            double shift = 0.5 * (link.ShapeDiameter + diameter);
            for (int k = 0; k < n; k++)
            {
                double t = n == 1 ? 0.5 : (double)k / (n - 1);
                points[3 * k] = line[0] + t * (line[3] - line[0]) + shift * normal[0];
                points[3 * k + 1] = line[1] + t * (line[4] - line[1]) + shift * normal[1];
                points[3 * k + 2] = 0;
                directions[3 * k] = normal[0];
                directions[3 * k + 1] = normal[1];
                directions[3 * k + 2] = 0;
            }
        }

        /// <summary>
        /// The bars of every side of the stirrup (its sides in order, as many as barCounts has).
        /// </summary>
        private static int LayOut(ref double[][] startPoint, ref double[][] direction, ref double[][] normalVector,
            ref double[][] leftVector, int[][] groupNums, RebarPlacement stirrup, int[] barCounts, double diameter, bool closed)
        {
            int sides = barCounts.Length;
            startPoint = new double[sides][];
            direction = new double[sides][];
            normalVector = new double[sides][];
            leftVector = new double[sides][];
            double[] outline = stirrup.Points ?? new double[0];
            int corners = outline.Length / 3;
            if (corners > 2 && outline[0] == outline[3 * corners - 3] && outline[1] == outline[3 * corners - 2])
                corners--;
            double[] inner = corners == 0 ? outline
                : SectionPolygon.OffsetInwards(outline, corners, closed || corners > 2, 0.5 * (stirrup.ShapeDiameter + diameter));
            double sense = SectionPolygon.SignedArea(outline, corners) < 0 ? -1.0 : 1.0;
            int total = 0;
            for (int i = 0; i < sides; i++)
            {
                int n = Math.Max(0, barCounts[i]);
                startPoint[i] = new double[3 * n];
                direction[i] = new double[3 * n];
                normalVector[i] = new double[3];
                leftVector[i] = new double[3];
                if (groupNums != null)
                    groupNums[i] = new int[n];
                if (corners < 2)
                    continue;
                int a = i % corners;
                int b = (i + 1) % corners;
                double[] normal = SectionPolygon.LeftNormal(outline, a, b);
                normalVector[i][0] = sense * normal[0];
                normalVector[i][1] = sense * normal[1];
                double dx = inner[3 * b] - inner[3 * a], dy = inner[3 * b + 1] - inner[3 * a + 1];
                double length = Math.Sqrt(dx * dx + dy * dy);
                if (length > 1e-12)
                {
                    leftVector[i][0] = dx / length;
                    leftVector[i][1] = dy / length;
                }
                for (int k = 0; k < n; k++)
                {
                    double t = n == 1 ? 0.5 : (double)k / (n - 1);
                    startPoint[i][3 * k] = inner[3 * a] + t * dx;
                    startPoint[i][3 * k + 1] = inner[3 * a + 1] + t * dy;
                    direction[i][3 * k] = normalVector[i][0];
                    direction[i][3 * k + 1] = normalVector[i][1];
                    if (groupNums != null)
                        groupNums[i][k] = k + 1;
                }
                total += n;
            }
            return total;
        }
    }
}
