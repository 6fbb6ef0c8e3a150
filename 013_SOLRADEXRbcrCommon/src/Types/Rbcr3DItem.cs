/*
 * Stores three doubles as X, Y and Z for use as either a point or a vector. Each constructor that
 * takes input passes it to a matching Set overload. A Set overload returns false and sets
 * RbcrError.Code when its input is null, and the constructor then throws RbcrException. Equality
 * compares each coordinate against the shared tolerance Epsylon. Conversions produce an array, an
 * RbcrPoint, an RbcrVector or an RbctDotPoint3d.
 */
using System;
using System.Reflection;
using Autodesk.SOLRADEX.Common;
using SOLRADEX.RbcrCommon.Main;

namespace SOLRADEX.RbcrCommon.Types
{
    /// <summary>
    /// Represents a vector or a point in 3D-space.
    /// </summary>
    public class Rbcr3DItem
    {
        #region private members

        private double m_val0;
        private double m_val1;
        private double m_val2;

		/// <summary>
		/// Set once by the static constructor and used by ToString, so (1, 2, 3) prints as "(1, 2,
		/// 3)".
		/// </summary>
		private static string m_delimiter;

        /// <summary>
        /// Per-component tolerance used by the == operator, taken from RbcrGeom.EpsylonPoint; it is
        /// protected, so derived types share it.
        /// </summary>
        protected static double Epsylon;

        #endregion

        #region constructors

		static Rbcr3DItem()
		{
			m_delimiter = ",";
			Epsylon = RbcrGeom.EpsylonPoint;
		}

        /// <summary>
        /// Leaves X, Y and Z at their default of 0.0.
        /// </summary>
        public Rbcr3DItem()
        { }

        public Rbcr3DItem(double x, double y, double z)
        {
            if (!Set(x, y, z))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
        }

        public Rbcr3DItem(Rbcr3DItem val)
        {
            if (!Set(val))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
        }

        public Rbcr3DItem(double[] ptarr)
        {
            if (!Set(ptarr))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
        }

		public Rbcr3DItem(RbctDotPoint3d pt3d)
		{
			if (!Set(pt3d))
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

        #endregion constructors

        #region public access

		public double X { get { return m_val0; } set { m_val0 = value; } }

		public double Y { get { return m_val1; } set { m_val1 = value; } }

		public double Z { get { return m_val2; } set { m_val2 = value; } }

        #endregion

        #region public methods

        /// <summary>
        /// Always returns true; the other overloads route through this one and can fail only on
        /// null input.
        /// </summary>
        public bool Set(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
            return true;
        }

        public bool Set(Rbcr3DItem val)
        {
            if (null == val)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            return Set(val.X, val.Y, val.Z);
        }

        public bool Set(double[] ptarr)
        {
            if (null == ptarr)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // Missing entries become 0.0 and entries past the third are ignored, so {4, 5} gives
            // (4, 5, 0).
            return Set(ptarr.Length > 0 ? ptarr[0] : 0.0, ptarr.Length > 1 ? ptarr[1] : 0.0, ptarr.Length > 2 ? ptarr[2] : 0.0);
        }

		public bool Set(RbctDotPoint3d pt3d)
		{
			// Casting to object makes this a plain reference test that skips any == overload on
			// RbctDotPoint3d.
			if (null == (object)pt3d)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			return Set(pt3d.x, pt3d.y, pt3d.z);
		}

		internal RbctDotPoint3d asDotPoint3d()
		{
			return new RbctDotPoint3d(X, Y, Z);
		}

        public double[] asArray()
        {
            double[] ret = new double[3];
            ret[0] = X;
            ret[1] = Y;
            ret[2] = Z;
            return ret;
        }

        public RbcrPoint asPoint()
        {
            return new RbcrPoint(X, Y, Z);
        }

        public RbcrVector asVector()
        {
            return new RbcrVector(X, Y, Z);
        }

        public override bool Equals(object obj)
        {
            // Relies on the tolerant == operator, so two items that differ by less than Epsylon on
            // every axis count as equal.
            return (obj is Rbcr3DItem && this == ((Rbcr3DItem)obj));
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public override string ToString()
        {
            string ret = "(" + X + m_delimiter + " " + Y + m_delimiter + " " + Z + ")";
            return ret;
        }

        #endregion

        #region public operators

        public static bool operator ==(Rbcr3DItem obj1, Rbcr3DItem obj2)
        {
            // The object casts keep these null tests from calling this operator again. Two nulls
            // are equal, and exactly one null is unequal.
            bool n1 = (null == (object)obj1);
            bool n2 = (null == (object)obj2);
            if (n1 || n2)
            {
                if (n1)
                    return n2;
                return false;
            }
            // The test is strict, so a difference of exactly Epsylon on any axis makes the items
            // unequal.
            return (Math.Abs(obj1.X - obj2.X) < Epsylon && Math.Abs(obj1.Y - obj2.Y) < Epsylon && Math.Abs(obj1.Z - obj2.Z) < Epsylon);
        }

        public static bool operator !=(Rbcr3DItem obj1, Rbcr3DItem obj2)
        {
            return (!(obj1 == obj2));
        }

        #endregion
    }
}
