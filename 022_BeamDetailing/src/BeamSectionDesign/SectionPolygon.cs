using System;

namespace BeamSectionDesign
{
    using PlacementModels;

    /// <summary>
    /// A stirrup (or link) of the section: the outline of the concrete section (x, y, z triples in
    /// the section plane, z along the beam) moved inwards by the cover and half the bar diameter, so
    /// the points are the bar's centre line; closed for a closed stirrup, open for an open one or a
    /// link of two points. GetPlacement gives the stirrup as a placement (points, diameter, bend
    /// diameters, hook angles and lengths, the bar record).
    /// </summary>
    internal class SectionPolygon
    {
        private readonly RebarPlacement placement;

        /// <param name="contour">The section outline points, x, y, z triples.</param>
        /// <param name="count">The number of points of the outline used.</param>
        /// <param name="closed">Whether the outline closes (the last point joins the first).</param>
        /// <param name="diameter">The bar diameter.</param>
        /// <param name="steel">The steel (material) name of the bar.</param>
        /// <param name="cover">The concrete cover to the bar's outer face.</param>
        /// <param name="bendDiameter">The bend diameter of the bar.</param>
        /// <param name="hookBendDiameter">The bend diameter of its hooks.</param>
        /// <param name="startHookAngle">The start hook angle, in degrees.</param>
        /// <param name="endHookAngle">The end hook angle, in degrees.</param>
        /// <param name="record">The index of the bar record.</param>
        /// <param name="startHookLength">The start hook length.</param>
        /// <param name="endHookLength">The end hook length.</param>
        public SectionPolygon(double[] contour, int count, bool closed, double diameter, string steel, double cover,
            double bendDiameter, double hookBendDiameter, double startHookAngle, double endHookAngle, int record,
            double startHookLength, double endHookLength)
        {
            count = Math.Min(count, contour.Length / 3);
            double[] points = OffsetInwards(contour, count, closed, cover + 0.5 * diameter);
            if (closed && count > 2)
            {
                // a closed stirrup's line returns to its first point (its last side)
                Array.Resize(ref points, points.Length + 3);
                Array.Copy(points, 0, points, points.Length - 3, 3);
            }

            placement = new RebarPlacement();
            placement.Points = points;
            placement.OutlinePoints = (double[])points.Clone();
            placement.Normal = new double[] { 0, 0, 1 };
            placement.HookVector = null;
            placement.ShapeDiameter = diameter;
            placement.BarDiameter = diameter;
            placement.Diameter = diameter;
            placement.ShapeBendDiameter = bendDiameter;
            placement.BendDiameter = bendDiameter;
            placement.ShapeHookBendDiameter = hookBendDiameter;
            placement.HookBendDiameter = hookBendDiameter;
            placement.ShapeStartHookAngle = (int)Math.Round(startHookAngle);
            placement.StartHookAngle = placement.ShapeStartHookAngle;
            placement.ShapeStartHookLength = startHookLength;
            placement.StartHookLength = startHookLength;
            placement.ShapeEndHookAngle = (int)Math.Round(endHookAngle);
            placement.EndHookAngle = placement.ShapeEndHookAngle;
            placement.ShapeEndHookLength = endHookLength;
            placement.EndHookLength = endHookLength;
            placement.SteelGrade = steel;
            placement.Steel = steel;
            placement.SteelName = steel;
            placement.mxwHl4KSY = record;
            placement.RecordIndex = record;
            placement.Closed = closed;
        }

        /// <summary>
        /// The stirrup as a placement.
        /// </summary>
        public RebarPlacement GetPlacement()
        {
            return placement;
        }

        /// <summary>
        /// The points of the outline moved by the distance towards its inside (in the x-y plane; z
        /// is kept). Each point moves along the bisector of its two sides so both sides move by
        /// the distance; an end point of an open outline moves square to its one side. The inside
        /// is the left of the outline when it runs anticlockwise (closing an open outline with its
        /// chord decides the sense); a two-point outline moves to its left.
        /// </summary>
        internal static double[] OffsetInwards(double[] contour, int count, bool closed, double distance)
        {
            double[] result = new double[count * 3];
            if (count == 0)
                return result;
            double sense = SignedArea(contour, count) < 0 ? -1.0 : 1.0;
            for (int i = 0; i < count; i++)
            {
                bool hasPrevious = closed || i > 0;
                bool hasNext = closed || i < count - 1;
                int previous = (i + count - 1) % count;
                int next = (i + 1) % count;
                double[] n1 = hasPrevious ? LeftNormal(contour, previous, i) : null;
                double[] n2 = hasNext ? LeftNormal(contour, i, next) : null;
                double nx, ny;
                if (n1 != null && n2 != null)
                {
                    double bx = n1[0] + n2[0], by = n1[1] + n2[1];
                    double dot = n1[0] * n2[0] + n1[1] * n2[1];
                    // Along the bisector, 1 / cos(half angle) times the distance.
                    double scale = 1.0 + dot < 1e-9 ? 0.0 : 2.0 / (1.0 + dot);
                    nx = 0.5 * bx * scale;
                    ny = 0.5 * by * scale;
                }
                else
                {
                    double[] n = n1 ?? n2 ?? new double[] { 0, 0 };
                    nx = n[0];
                    ny = n[1];
                }
                result[3 * i] = contour[3 * i] + sense * distance * nx;
                result[3 * i + 1] = contour[3 * i + 1] + sense * distance * ny;
                result[3 * i + 2] = contour[3 * i + 2];
            }
            return result;
        }

        /// <summary>
        /// The unit normal to the left of the side from point a to point b (indices from 0).
        /// </summary>
        internal static double[] LeftNormal(double[] points, int a, int b)
        {
            double dx = points[3 * b] - points[3 * a];
            double dy = points[3 * b + 1] - points[3 * a + 1];
            double length = Math.Sqrt(dx * dx + dy * dy);
            if (length < 1e-12)
                return new double[] { 0, 0 };
            return new double[] { -dy / length, dx / length };
        }

        /// <summary>
        /// Twice the signed area of the outline closed by its chord; positive when it runs
        /// anticlockwise.
        /// </summary>
        internal static double SignedArea(double[] points, int count)
        {
            double area = 0.0;
            for (int i = 0; i < count; i++)
            {
                int j = (i + 1) % count;
                area += points[3 * i] * points[3 * j + 1] - points[3 * j] * points[3 * i + 1];
            }
            return area;
        }
    }
}
