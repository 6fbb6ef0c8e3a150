using System;
using System.Collections.Generic;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Represents an ordered list of points in 3D space.
	/// </summary>
	public class RbcrPointArray : RbcrBoundary
    {
        /// <summary>
        /// Add and Add(RbcrPointArray) store copies, but the constructor that takes a point array
        /// goes through Add and so also copies. The indexer setter and asArrayOfPoints share
        /// references with the caller.
        /// </summary>
        private List<RbcrPoint> mPts = new List<RbcrPoint>();
        /// <summary>
        /// false means the bounds held by the base class are stale. Max, Min, Mid and Len rebuild
        /// them lazily, so every mutator must clear this flag.
        /// </summary>
        private bool mUpdated = true;

        /// <summary>
        /// Initialize a new instance of the RbcrPointArray class.
        /// </summary>
        public RbcrPointArray()
        {
        }

		/// <summary>
		/// Initialize a new instance of the RbcrPointArray class with the given double array.
		/// </summary>
        /// <param name="pts">A double array.</param>
        public RbcrPointArray(double[] pts)
        {
            if (null == pts)
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }

            // Three doubles make one point, and a trailing group of one or two values is dropped,
            // e.g. a length of 7 gives two points.
            for (int i = 0; i < pts.Length; i += 3)
            {
                if (i >= (pts.Length - 2)) break;
                Add(new RbcrPoint(pts[i], pts[i + 1], pts[i + 2]));
            }
            UpdateBoundaries();
        }

        /// <summary>
		/// Initialize a new instance of the RbcrPointArray class with the given RbcrPointArray.
		/// </summary>
        /// <param name="arr">A RbcrPointArray.</param>
        public RbcrPointArray(RbcrPointArray arr)
        {
            if (null == arr)
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }

            for (int i = 0; i < arr.mPts.Count; i++)
            {
                Add(arr.mPts[i]);
            }
            UpdateBoundaries();
        }

        /// <summary>
		/// Initialize a new instance of the RbcrPointArray class with the given array of RbcrPoints.
		/// </summary>
        /// <param name="arr">An array of RbcrPoints.</param>
        public RbcrPointArray(RbcrPoint[] arr)
        {
            if (null == arr)
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }

            for (int i = 0; i < arr.Length; i++)
            {
                Add(arr[i]);
            }
            UpdateBoundaries();
        }

        private void UpdateBoundaries()
        {
            // The base bounds are cleared first so that bounds from points that have since been
            // removed or moved do not survive.
            base.Clear();
            // With no points the bounds stay cleared and mUpdated stays as it was, so the next
            // bounds access runs this again.
            if (mPts.Count < 1) return;
            for (int i = 0; i < mPts.Count; i++)
            {
                Update(this[i]);
            }
            mUpdated = true;
        }

        /// <summary>
        /// Adds a point to this array.
        /// </summary>
        /// <param name="point">A RbcrPoint value.</param>
        public void Add(RbcrPoint point)
        {
            if (null == point) return;

            mPts.Add(new RbcrPoint(point));
            mUpdated = false;
        }

        /// <summary>
        /// Adds an array of RbcrPoint to this array.
        /// </summary>
        /// <param name="pts">A RbcrPointArray instance.</param>
        public void Add(RbcrPointArray pts)
        {
            if (null == pts) return;

            for (int i = 0, n = pts.Count; i < n; i++)
            {
                mPts.Add(new RbcrPoint(pts[i]));
            }
            mUpdated = false;
        }

        /// <summary>
        /// Returns an array of doubles with all elements of the array of points.
        /// </summary>
        /// <returns>An array of doubles.</returns>
        public double[] asArray()
        {
            if (mPts.Count < 1) return null;

            double[] arr = new double[3 * mPts.Count];

            for (int i = 0; i < mPts.Count; i++)
            {
                mPts[i].asArray().CopyTo(arr, 3 * i);
            }

            return arr;
        }

        /// <summary>
        /// Returns an array of points with all elements of the array of points.
        /// </summary>
        /// <returns>An array of RbcrPoint.</returns>
        public RbcrPoint[] asArrayOfPoints()
        {
            if (mPts.Count < 1) return null;

            RbcrPoint[] arr = new RbcrPoint[mPts.Count];

            for (int i = 0; i < mPts.Count; i++)
            {
                arr[i] = mPts[i];
            }

            return arr;
        }

        /// <summary>
        /// Reverses the order in place. The bounds do not depend on order, so mUpdated is left
        /// alone.
        /// </summary>
        public void Reverse()
        {
            for (int i = 0; i < mPts.Count / 2; i++)
            {
                RbcrPoint pt = mPts[i];
                mPts[i] = mPts[mPts.Count - i - 1];
                mPts[mPts.Count - i - 1] = pt;
            }
        }

        /// <summary>
        /// This method accumulates the given values to the point array.
        /// </summary>
        /// <param name="x">The X value to be added.</param>
        /// <param name="y">The Y value to be added.</param>
        /// <param name="z">The Z value to be added.</param>
        /// <returns>True if succeds, otherwise false.</returns>
        public bool AddVal(double x, double y, double z)
        {
            return AddVal(new RbcrVector(x, y, z));
        }

        /// <summary>
        /// This method accumulates the given values to the point array.
        /// </summary>
        /// <param name="vec">A RbcrVector instance whose coordinates are added.</param>
        /// <returns>True if succeds, otherwise false.</returns>
        public bool AddVal(RbcrVector vec)
        {
            if (null == vec)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            for (int i = 0; i < mPts.Count; i++)
            {
                // The + operator creates new points, so the stored instances are replaced rather
                // than changed in place.
                mPts[i] = mPts[i] + vec;
            }
            mUpdated = false;
            return true;
        }

        /// <summary>
        /// This method sets the X coordinate of all the points in the point array to the given value.
        /// </summary>
        /// <param name="value">The new X coordinate.</param>
        public void SetX(double value)
        {
            for (int i = 0; i < mPts.Count; i++)
            {
                // The points are changed in place, which also affects any point instances that
                // were shared through the indexer or asArrayOfPoints.
                mPts[i].X = value;
            }
            mUpdated = false;
        }

        /// <summary>
        /// This method sets the Y coordinate of all the points in the point array to the given value.
        /// </summary>
        /// <param name="value">The new Y coordinate.</param>
        public void SetY(double value)
        {
            for (int i = 0; i < mPts.Count; i++)
            {
                mPts[i].Y = value;
            }
            mUpdated = false;
        }

        /// <summary>
        /// This method sets the Z coordinate of all the points in the point array to the given value.
        /// </summary>
        /// <param name="value">The new Z coordinate.</param>
        public void SetZ(double value)
        {
            for (int i = 0; i < mPts.Count; i++)
            {
                mPts[i].Z = value;
            }
            mUpdated = false;
        }

        public void RemoveAt(int idx)
        {
            mPts.RemoveAt(idx);
            mUpdated = false;
        }

        /// <summary>
        /// This method returns the start and the end position (indexes) of the given side of the point array. The array is assumed to be a closed array (the last contour point is not the first). The method projects the point array on the XY plane.
        /// </summary>
        /// <param name="side">Rbc side</param>
        /// <returns>Array of 2 integers: start and end position (idexes) of the given side of the point array. Null if failed.</returns>
        public int[] SideIdx(ERbcrSide side)
        {
            // The input is treated as a closed contour whose last point does not repeat the first.
            // Only the XY bounds decide the side; Z is fixed at Mid.Z.
            if (mPts.Count < 1)
            {
                return null;
            }
            // Null for any side the switch below does not handle.
            RbcrSegment seg = SideFrame(side);
            if (null == seg)
            {
                return null;
            }

            // Declaring variables
            int idx0 = -1;
            int idx1 = -1;
            double minLen0 = double.PositiveInfinity;
            double minLen1 = double.PositiveInfinity;
            // For each end of the side segment, this keeps the index of the nearest point. Because
            // of the strict <, the first index wins a tie. The two indexes can be the same.
            for (int i = 0; i < mPts.Count; i++)
            {
                double len;
                // Start point comparison
                len = new RbcrSegment(mPts[i], seg.Start).Len;
                if(len < minLen0)
                {
                    idx0 = i;
                    minLen0 = len;
                }
                // End point comparison
                len = new RbcrSegment(mPts[i], seg.End).Len;
                if(len < minLen1)
                {
                    idx1 = i;
                    minLen1 = len;
                }
            }
            return new int[]{idx0, idx1};
        }

        /// <summary>
        /// Builds a segment along one edge or diagonal of the bounding box in the Mid.Z plane. The
        /// direction of each segment fixes which end maps to the start index.
        /// </summary>
        private RbcrSegment SideFrame(ERbcrSide side)
        {
            switch(side)
            {
                case ERbcrSide.Top:
                    return new RbcrSegment(new RbcrPoint(Max.X, Max.Y, Mid.Z), new RbcrPoint(Min.X, Max.Y, Mid.Z));
                case ERbcrSide.Right:
                    return new RbcrSegment(new RbcrPoint(Max.X, Min.Y, Mid.Z), new RbcrPoint(Max.X, Max.Y, Mid.Z));
                case ERbcrSide.Bottom:
                    return new RbcrSegment(new RbcrPoint(Min.X, Min.Y, Mid.Z), new RbcrPoint(Max.X, Min.Y, Mid.Z));
                case ERbcrSide.Left:
                    return new RbcrSegment(new RbcrPoint(Min.X, Max.Y, Mid.Z), new RbcrPoint(Min.X, Min.Y, Mid.Z));
                case ERbcrSide.TopLeft:
                    return new RbcrSegment(new RbcrPoint(Max.X, Max.Y, Mid.Z), new RbcrPoint(Min.X, Min.Y, Mid.Z));
                case ERbcrSide.TopRight:
                    return new RbcrSegment(new RbcrPoint(Max.X, Min.Y, Mid.Z), new RbcrPoint(Min.X, Max.Y, Mid.Z));
                case ERbcrSide.BottomRight:
                    return new RbcrSegment(new RbcrPoint(Min.X, Min.Y, Mid.Z), new RbcrPoint(Max.X, Max.Y, Mid.Z));
                case ERbcrSide.BottomLeft:
                    return new RbcrSegment(new RbcrPoint(Min.X, Max.Y, Mid.Z), new RbcrPoint(Max.X, Min.Y, Mid.Z));
                default:
                    return null;
            }
        }
        
        /// <summary>
        /// Sets the relative position of the points in the current frame.
        /// </summary>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool SetSymm(ERbcrAxis axis, double val)
        {
            switch(axis)
            {
                // Shifts the points so that the centre of the bounds along the axis lands on val,
                // e.g. a range from 2 to 6 with val 0 moves by -4.
                case ERbcrAxis.X: return AddVal(new RbcrVector(val - 0.5 * (Min.X + Max.X), 0, 0));
                case ERbcrAxis.Y: return AddVal(new RbcrVector(0, val - 0.5 * (Min.Y + Max.Y), 0));
                case ERbcrAxis.Z: return AddVal(new RbcrVector(0, 0, val - 0.5 * (Min.Z + Max.Z)));
            }
            // Reached for any axis value not handled above, without setting an error code.
            return false;
        }

        /// <summary>
        /// Returns the arithmetic mean of the points' coordinates.
        /// </summary>
        public RbcrPoint Center()
        {
            if (mPts.Count < 1)
            {
                return null;
            }
            // The coordinates are summed into a point starting at the origin and divided by the
            // count, e.g. (0,0,0) and (2,4,6) give (1,2,3).
            RbcrPoint cen = new RbcrPoint();
            for (int i = 0; i < mPts.Count; i++)
            {
                cen += mPts[i].asVector();
            }
            return cen / mPts.Count;
        }
        /// <summary>
        /// Gets and sets a point of the point array at the specified position (index).
        /// </summary>
        /// <param name="pos">The position of the point.</param>
        public RbcrPoint this[int pos]
        {
            get
            {
                if (null == mPts)
                {
                    return null;
                }

                // An index outside 0 to Count-1 throws rather than returning null.
                if (pos < 0 || pos > mPts.Count - 1)
                {
                    throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.IndexPrefix() + RbcrTxt.OutOfRange(), ERbcrErrorCode.IndexOutOfRange);
                }
                return mPts[pos];
            }
            set
            {
                if (null == mPts)
                {
                    return;
                }
                if (pos < 0 || pos > mPts.Count - 1)
                {
                    throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.IndexPrefix() + RbcrTxt.OutOfRange(), ERbcrErrorCode.IndexOutOfRange);
                }
                // The value is stored without a copy, and a null value is accepted.
                mPts[pos] = value;
                mUpdated = false;
            }
        }
        /// <summary>
        /// Gets the count of the points in the point array.
        /// </summary>
        public int Count
        {
            get
            {
                if (null == mPts)
                {
                    return -1;
                }
                return mPts.Count;
            }
        }
        /// <summary>
        /// Gets the maximum point of the point array.
        /// </summary>
        public new RbcrPoint Max
        {
            get
            {
                if (!mUpdated)
                {
                    UpdateBoundaries();
                }
                return base.Max;
            }
        }
        /// <summary>
        /// Gets the minimum point of the point array.
        /// </summary>
        public new RbcrPoint Min
        {
            get
            {
                if (!mUpdated)
                {
                    UpdateBoundaries();
                }
                return base.Min;
            }
        }
        /// <summary>
        /// Gets the length of the array.
        /// </summary>
        public Rbcr3DItem Len
        {
            get
            {
                if (!mUpdated)
                {
                    UpdateBoundaries();
                }
                // This is the base Dim value, the extents of the bounds, not a point count.
                return Dim;
            }
        }
        /// <summary>
        /// Gets the mean value of the array.
        /// </summary>
        public new RbcrPoint Mid
        {
            get
            {
                if (!mUpdated)
                {
                    UpdateBoundaries();
                }
                return base.Mid;
            }
        }
    }
}
