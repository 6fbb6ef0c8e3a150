using System;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Represents a segment in 3D space.
	/// </summary>
	public class RbcrSegment : RbcrVector
    {
        private RbcrPoint mStart;            // Start point of the segment
        private RbcrPoint mEnd;              // End point of the segment  
        private RbcrPoint mMid;              // Mid point of the segment

        /// <summary>
		/// Initialize a new instance of the RbcrSegment class.
		/// </summary>
		public RbcrSegment()
        {
            if (!Set(RbcrPoint.Zero, RbcrPoint.Zero))
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }
        }

        /// <summary>
		/// Initialize a new instance of the RbcrSegment class.
		/// </summary>
        /// <param name="start">The start point of the segment.</param>
        /// <param name="end">The end point of the segment.</param>
        public RbcrSegment(RbcrPoint start, RbcrPoint end)
        {
            if (!Set(start, end))
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }
        }

		/// <summary>
		/// Initialize a new instance of the RbcrSegment class.
		/// </summary>
        /// <param name="seg">The segment.</param>
        public RbcrSegment(RbcrSegment seg)
        {
            if (!Set(seg))
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }
        }
        /// <summary>
        /// Sets the values of the segment.
        /// </summary>
        /// <param name="start">The start point of the segment.</param>
        /// <param name="end">The end point of the segment.</param>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool Set(RbcrPoint start, RbcrPoint end)
        {
            if (null == start || null == end)
            {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			
            // Copies are taken so that callers later changing their points do not move the
            // segment.
            mStart = new RbcrPoint(start);
            mEnd = new RbcrPoint(end);
            // The midpoint is cached from copies when the segment is set. Changing Start or End in
            // place through their getters does not update it.
            mMid = mStart + 0.5 * (new RbcrVector(mStart, mEnd));

            // The base vector is set from the original arguments, so the vector part is the
            // difference end minus start.
            return base.Set(start, end);
        }
        /// <summary>
        /// Sets the values of the segment from another one.
        /// </summary>
        /// <param name="seg">The segment to set from.</param>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool Set(RbcrSegment seg)
        {
            if (null == seg)
            {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			return Set(seg.Start, seg.End);
        }
        
        /// <summary>
        /// Returns a segment addition.
        /// </summary>
        /// <param name="seg">A segment</param>
        /// <param name="vec">A vector</param>
        /// <returns>A new segment.</returns>
        public static RbcrSegment operator +(RbcrSegment seg, RbcrVector vec)
        {
            // A null segment throws here, unlike the point operators. A null vector makes the
            // point sum null, so the constructor throws.
            return new RbcrSegment(seg.mStart + vec, seg.mEnd + vec);
        }

		/// <summary>
		/// Returns a segment subtraction.
		/// </summary>
        /// <param name="seg">A segment</param>
        /// <param name="vec">A vector</param>
        /// <returns>A new segment.</returns>
        public static RbcrSegment operator -(RbcrSegment seg, RbcrVector vec)
		{
            return new RbcrSegment(seg.mStart - vec, seg.mEnd - vec);
		}

        /// <summary>
        /// Returns a segment scaled by a scalar number.
        /// </summary>
        /// <param name="seg">A segment</param>
        /// <param name="dval">A scalar</param>
        /// <returns>A new segment.</returns>
        public static RbcrSegment operator *(RbcrSegment seg, double dval)
        {
            return dval * seg;
        }

        /// <summary>
        /// Returns a segment scaled by a scalar number.
        /// </summary>
        /// <param name="seg">A segment</param>
        /// <param name="dval">A scalar</param>
        /// <returns>A new segment.</returns>
        public static RbcrSegment operator *(double dval, RbcrSegment seg)
        {
            // Scaling keeps the start fixed and stretches the direction, e.g. a segment from
            // (1,0,0) to (3,0,0) scaled by 2 gives one from (1,0,0) to (5,0,0).
            return new RbcrSegment(seg.mStart, seg.mStart + dval * (RbcrVector)seg);
        }

        /// <summary>
        /// Returns a segment shrinked by a scalar number.
        /// </summary>
        /// <param name="seg">A segment</param>
        /// <param name="dval">A scalar</param>
        /// <returns>A new segment.</returns>
        public static RbcrSegment operator /(RbcrSegment seg, double dval)
        {
            // A divisor near zero returns null with DivisionByZero set, instead of giving a huge
            // segment.
            if (Math.Abs(dval) < RbcrGeom.EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.DivisionByZero;
                return null;
            }
            return 1 / dval * seg;
        }

        /// <summary>
        /// Returns a segment negation.
        /// </summary>
        /// <param name="seg">A segment</param>
        /// <returns>A new segment.</returns>
        public static RbcrSegment operator -(RbcrSegment seg)
		{
			// Negation mirrors the end through the start; the start point is not changed.
			return -1 * seg;
		}

        
        /// <summary>
        /// Returns the segment as a line.
        /// </summary>
        public new RbcrLine asLine()
        {
            RbcrLine line = base.asLine();
            if(null == line)
            {
                return null;
            }
            // The base line is then anchored at this segment's start point.
            line.MoveTo(mStart);
            return line;
        }
        
        /// <summary>
        /// Gets the mid point of the segment.
        /// </summary>
        public new RbcrPoint Mid
        {
            get { return mMid; }
        }
		
		  /// <summary>
		  /// Rotete the segment about the specific axis and the given center with the specific angle
		  /// </summary>
		  /// <param name="axis">Rotation axis</param>
		  /// <param name="center">Rotation center</param>
		  /// <param name="angle">Rotation angle</param>
        /// <returns>True if succeeded, otherwise false.</returns>
		  public bool Rotate(ERbcrAxis axis, RbcrPoint center, double angle)
        {
            if (null == center)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // The vector runs from center to the origin. The matrix steps move the centre to the
            // origin, rotate, and then move back, so the rotation is about center.
            RbcrVector v = new RbcrVector(center, RbcrPoint.Zero);

            RbcrMatrixUcs mat = new RbcrMatrixUcs();
            mat.AddTranslation(v);
            mat.AddRotation(axis, angle);
            mat.AddTranslation(-v);
            // Both ends are replaced through Set, so the cached midpoint and the base vector are
            // rebuilt.
            return Set(mat.ToGlobal(Start), mat.ToGlobal(End));
        }

		/// <summary>
		/// Returns a string which represents the current segment values
		/// </summary>
		public string ToString()
		{
			return Start.ToString() + ":" + End.ToString() + " > " + base.ToString();
		}
        /// <summary>
        /// Gets the start point of the segment.
        /// </summary>
        public RbcrPoint Start
        {
            get { return mStart; }
        }
        /// <summary>
        /// Gets the end point of the segment.
        /// </summary>
        public RbcrPoint End
        {
            get { return mEnd; }
        }
    }
}
