/*
 * Describes a curve through an ordered list of 3D points and draws it as a GDI+ cardinal spline.
 * The base curve gets the first and last points as its ends and a length from GetLength, which
 * returns 0 for any input. Drawing projects each point into screen space and lets
 * GraphicsPath.AddCurve fit the curve through them. Flipping and the plan intersection test work
 * on the same point list.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace REX.Bridges.Common.Geometry
{
    public class BCardinalSpline : BCurve
    {
        readonly ReadOnlyCollection<BXyz> _points;
        
        /// <summary>
        /// Needs at least one point, since points[0] is read before anything else; a single point
        /// gives a curve whose start and end coincide.
        /// </summary>
        public BCardinalSpline(IList<BXyz> points) :
            base(
                points[0],
                points[points.Count - 1],
                BCardinalSpline.GetLength(points))
        {
            // A ReadOnlyCollection is reused as it is and any other list is wrapped, not copied,
            // so later changes to the caller's list show through Points.
            _points = points as ReadOnlyCollection<BXyz> ??  new ReadOnlyCollection<BXyz>(points);
        }
        
        /// <summary>
        /// The cast selects the IList constructor instead of calling this one again.
        /// </summary>
        public BCardinalSpline(params BXyz[] points) : this((IList<BXyz>)points)
        {
        }
        
        public static double GetLength(IList<BXyz> points)
        {
            return 0;
        }
        
        public override GraphicsPath AsDrawable(Size size, BXyz topLeft, BXyz bottomRight)
        {
            Point[] points = new Point[this.Points.Count];

            for (int i = 0; i < this.Points.Count; i++)
            {
                points[i] = this.Points[i].AsDrawable(size, topLeft, bottomRight);
            }

            GraphicsPath path = new GraphicsPath();

            // AddCurve fits a cardinal spline with the default tension that passes through each
            // projected point in order.
            path.AddCurve(points);

            return path;
        }
        
        public override GraphicsPath AsDrawableYZ(Size size, BXyz topLeft, BXyz bottomRight)
        {
            Point[] points = new Point[this.Points.Count];

            for (int i = 0; i < this.Points.Count; i++)
            {
                points[i] = this.Points[i].AsDrawableYZ(size, topLeft, bottomRight);
            }

            GraphicsPath path = new GraphicsPath();

            path.AddCurve(points);

            return path;
        }
        
        public override BCurve GetFlipped()
        {
            // Reversing a copy leaves this spline's points unchanged, while the new spline's start
            // and end are swapped.
            var reversed = new List<BXyz>(this.Points);
            reversed.Reverse();
            
            var spline = new BCardinalSpline(reversed);
            
            return spline;
        }
        
        /// <summary>
        /// Whether the line crosses the spline in plan, taking the spline through its points piece by piece.
        /// </summary>
        public override bool IntersectsHorizontal(BLine line)
        {
            // Tests the straight chord between each pair of neighbouring points and stops at the
            // first hit; with a single point there is no chord and the result is false.
            for (int i = 1; i < this.Points.Count; i++)
            {
                if (new BLine(this.Points[i - 1], this.Points[i]).IntersectsHorizontal(line))
                {
                    return true;
                }
            }
            return false;
        }

        #region Properties
        public virtual ReadOnlyCollection<BXyz> Points
        {
            get
            {
                return _points;
            }
        }
        #endregion
    }
}
