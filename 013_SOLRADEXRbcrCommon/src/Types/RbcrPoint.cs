using System;
using System.Reflection;
using Autodesk.SOLRADEX.Common;
using SOLRADEX.RbcrCommon.Main;

namespace SOLRADEX.RbcrCommon.Types
{
    /// <summary>
    /// Represents a point in 3D space.
    /// </summary>
    public class RbcrPoint : Rbcr3DItem 
    {
        private static RbcrPoint mZero;     // Point at the origin

		/// <summary>
		/// Initialize a new instance of the RbcrPoint class, that defines a zero 3D point.
		/// </summary>
		public RbcrPoint()
            : base()
        { 
		}

		/// <summary>
		/// Initialize a new instance of the RbcrPoint class with the given x, y, z.
		/// </summary>
		/// <param name="x">The X value.</param>
        /// <param name="y">The Y value.</param>
        /// <param name="z">The Z value.</param>
		public RbcrPoint(double x, double y, double z)
            : base(x, y, z) 
		{ 
		}

        /// <summary>
        /// Initialize a new instance of the RbcrPoint class with the given RbcrPoint.
        /// </summary>
        /// <param name="pt">The 3D point.</param>
        public RbcrPoint(RbcrPoint pt)
            : base(pt) 
		{ 
		}

        /// <summary>
        /// Initialize a new instance of the RbcrPoint class with the given double array.
        /// </summary>
        /// <param name="ptarr">The 3D point as a double array.</param>
        public RbcrPoint(double[] ptarr)
            : base(ptarr) 
		{ 
		}
        /// <summary>
        /// Initialize a new instance of the RbcrPoint class with the given RbctDotPoint3d.
        /// </summary>
        /// <param name="pt3d">The 3D point.</param>
        public RbcrPoint(RbctDotPoint3d pt3d)
            : base(pt3d) 
        { 
        }

        static RbcrPoint()
        {
            // Shared instance. Because RbcrPoint has settable coordinates, changing Zero would
            // affect every user of it, including the segment default constructor.
            mZero = new RbcrPoint();
        }

        /// <summary>
        /// Returns a point addition.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <param name="vec">A vector.</param>
        /// <returns>A new point.</returns>
        public static RbcrPoint operator +(RbcrPoint pt, RbcrVector vec)
		{
			if(null == pt || null == vec)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}
			return new RbcrPoint(pt.X + vec.X, pt.Y + vec.Y, pt.Z + vec.Z);
		}

        /// <summary>
        /// Returns a point scaled by a scalar number.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <param name="d">A scalar.</param>
        /// <returns>A new point.</returns>
        public static RbcrPoint operator *(RbcrPoint pt, double d)
        {
            if (null == pt)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            // Delegates to the scalar-first operator so that the multiplication lives in one
            // place.
            return d * pt;
        }
        /// <summary>
        /// Returns a point scaled by a scalar number.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <param name="d">A scalar.</param>
        /// <returns>A new point.</returns>
        public static RbcrPoint operator *(double d, RbcrPoint pt)
        {
            if (null == pt)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            return new RbcrPoint(d * pt.X, d * pt.Y, d * pt.Z);
        }

        /// <summary>
        /// Returns a point subtraction.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <param name="vec">A vector.</param>
        /// <returns>A new point.</returns>
        public static RbcrPoint operator -(RbcrPoint pt, RbcrVector vec)
		{
			if(null == pt || null == vec)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}
			return new RbcrPoint(pt.X-vec.X, pt.Y-vec.Y, pt.Z-vec.Z);
		}

        /// <summary>
        /// Returns a point scaled by a scalar number.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <param name="d">A scalar.</param>
        /// <returns>A new point.</returns>
        public static RbcrPoint operator /(RbcrPoint pt, double d)
        {
            if (null == pt)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            // Divisors smaller in magnitude than EpsylonPoint are treated as zero, so the result
            // is null rather than coordinates blown up toward infinity.
            if (Math.Abs(d) < RbcrGeom.EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.DivisionByZero;
                return null;
            }
            // Division is done as multiplication by the reciprocal; for example, dividing (2,4,6)
            // by 2 multiplies by 0.5 and gives (1,2,3).
            return 1 / d * pt;
        }

        /// <summary>
        /// Returns a point negation.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <returns>A new point.</returns>
        public static RbcrPoint operator -(RbcrPoint pt)
		{
			if(null == pt)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return null;
			}
			// Negation is scaling by -1 and always returns a new point.
			return -1 * pt;
		}

        /// <summary>
        /// Does a distance calculation.
        /// </summary>
        /// <param name="pt1">A point.</param>
        /// <param name="pt2">A point.</param>
        /// <returns>A double representing the distance.</returns>
        public static double Dist(RbcrPoint pt1, RbcrPoint pt2)
        {
            if (null == pt1 || null == pt2)
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull);
            }

            // Dist and DistTo throw on null input, unlike the operators, which return null and set
            // RbcrError.Code.
            return Math.Sqrt(
                Math.Pow(pt1.X - pt2.X, 2) +
                Math.Pow(pt1.Y - pt2.Y, 2) +
                Math.Pow(pt1.Z - pt2.Z, 2)
                );
        }

        /// <summary>
        /// Does a distance calculation.
        /// </summary>
        /// <param name="pt">A point.</param>
        /// <returns>A double representing the distance.</returns>
        public double DistTo(RbcrPoint pt)
        {
            if (null == pt)
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ParameterIsNull(), ERbcrErrorCode.ParameterNull);
            }

            return Dist(this, pt);
        }

        /// <summary>
        /// Returns the maximum point from two points.
        /// </summary>
        /// <param name="pt1">A point.</param>
        /// <param name="pt2">A point.</param>
        /// <returns>The maximum point from both.</returns>
        public static RbcrPoint Max(RbcrPoint pt1, RbcrPoint pt2)
        {
            // Only when both points are null does this fail. If one is null the other is returned
            // as the same instance, not a copy.
            if (null == pt1 && null == pt2)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            if (null == pt1) return pt2;
            if (null == pt2) return pt1;

            // Each component is taken on its own, so the result can be a corner that matches
            // neither input, e.g. (1,5,0) and (3,2,0) give (3,5,0).
            return new RbcrPoint(
                Math.Max(pt1.X, pt2.X),
                Math.Max(pt1.Y, pt2.Y),
                Math.Max(pt1.Z, pt2.Z)
                );
        }
        /// <summary>
        /// Returns the minimum point from two points.
        /// </summary>
        /// <param name="pt1">A point.</param>
        /// <param name="pt2">A point.</param>
        /// <returns>The minimum point from both.</returns>
        public static RbcrPoint Min(RbcrPoint pt1, RbcrPoint pt2)
        {
            // Only when both points are null does this fail. If one is null the other is returned
            // as the same instance, not a copy.
            if (null == pt1 && null == pt2)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            if (null == pt1) return pt2;
            if (null == pt2) return pt1;

            return new RbcrPoint(
                Math.Min(pt1.X, pt2.X),
                Math.Min(pt1.Y, pt2.Y),
                Math.Min(pt1.Z, pt2.Z)
                );
        }

        /// <summary>
		/// Gets a point which has the negative infinity as its value
		/// </summary>
		public static RbcrPoint NegativeInfinity()
		{
			// A natural seed for a running Max, because any finite coordinate is larger.
			return new RbcrPoint(double.NegativeInfinity, double.NegativeInfinity, double.NegativeInfinity);
		}

		/// <summary>
		/// Gets a point which has the positive infinity as its value
		/// </summary>
		public static RbcrPoint PositiveInfinity()
		{
			// A natural seed for a running Min, because any finite coordinate is smaller.
			return new RbcrPoint(double.PositiveInfinity, double.PositiveInfinity, double.PositiveInfinity);
		}
        /// <summary>
		/// Rotate the point about the specific axis with the specific angle(radians)
		/// </summary>
		/// <param name="axis">The rotation axis</param>
		/// <param name="angle">The rotation angle</param>
        public bool Rotate(ERbcrAxis axis, double angle)
        {
            // The rotation is about the given axis through the origin, not through this point. The
            // point changes in place.
            RbcrMatrixUcs mat = new RbcrMatrixUcs();
            mat.AddRotation(axis, angle);
            return Set(mat.ToGlobal(this));
        }

		/// <summary>
		/// Returns this 3D item as a 4x1 matrix.
		/// </summary>		
		public RbcrMatrix asMatrix3d()
        {
			RbcrMatrix mat = new RbcrMatrix(4,1);
			mat[0,0] = X;
			mat[1,0] = Y;
			mat[2,0] = Z;
			// The fourth component is 1, the homogeneous form for a point, so translations in a
			// 4x4 matrix apply to it.
			mat[3,0] = 1;
			return mat;
        }
        /// <summary>
        /// Gets a point with coordinates at the origin.
        /// </summary>
        public static RbcrPoint Zero
        {
            get { return mZero; }
        }
    }
}
