using System;
using Autodesk.SOLRADEX.Common;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// Represents a plane in 3D space.
	/// </summary>
	public class RbcrPlane
    {
        private double mA;  /// <summary>Coeff. A of the Cartesian plane</summary>  
        private double mB;  /// <summary>Coeff. B of the Cartesian plane</summary>
        private double mC;  /// <summary>Coeff. C of the Cartesian plane</summary>
        private double mD;  /// <summary>Coeff. D of the Cartesian plane</summary>

        /// <summary>
        /// The three coordinate planes are built once in the static constructor and shared, so
        /// every caller gets the same instance.
        /// </summary>
        private static RbcrPlane mXY;   // Plane through the origin with normal Z
        private static RbcrPlane mYZ;   // Plane through the origin with normal X
        private static RbcrPlane mZX;   // Plane through the origin with normal Y

        /// <summary>
        /// Throws RbcrException carrying RbcrError.Code when Set rejects the inputs, so an instance
        /// never holds coefficients that were not normalised.
        /// </summary>
        public RbcrPlane(RbcrPoint point, RbcrVector vector)
        {
            if (!Set(point, vector))
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }
        }

        public RbcrPlane(RbcrPoint point1, RbcrPoint point2, RbcrPoint point3)
        {
            if (!Set(point1, point2, point3))
            {
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ConstructionFailed(), RbcrError.Code);
            }
        }

        static RbcrPlane()
        {
            // These constructions rely on RbcrPoint.Zero and the unit vectors already being set
            // when this static constructor runs.
            mXY = new RbcrPlane(RbcrPoint.Zero, RbcrVector.VersorZ);
            mYZ = new RbcrPlane(RbcrPoint.Zero, RbcrVector.VersorX);
            mZX = new RbcrPlane(RbcrPoint.Zero, RbcrVector.VersorY);
        }
        
        /// <summary>
        /// Sets the properties of the plane from four double values of the Cartesian plane.
        /// </summary>
        /// <param name="a">coeff. A</param>
        /// <param name="b">coeff. B</param>
        /// <param name="c">coeff. C</param>
        /// <param name="d">coeff. D</param>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool Set(double a, double b, double c, double d)
        {
            // All three normal components near zero means there is no direction to normalise, and
            // the magnitude below would be zero or close to it.
            if (Math.Abs(a) < RbcrGeom.EpsylonPoint
                && Math.Abs(b) < RbcrGeom.EpsylonPoint
                && Math.Abs(c) < RbcrGeom.EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZeroAll;
                return false;
            }
            // Dividing every coefficient by |(a,b,c)| keeps the plane the same set of points and
            // leaves (A,B,C) a unit normal, e.g. (0,0,2,-4) becomes (0,0,1,-2), which is the plane
            // z = 2.
            double magnitude = Math.Sqrt(a * a + b * b + c * c);
            // Normalized
            mA = a / magnitude;
            mB = b / magnitude;
            mC = c / magnitude;
            mD = d / magnitude;
            return true;
        }

        /// <summary>
        /// Sets the properties of the plane from a point and a vector.
        /// </summary>
        /// <param name="point">3D point</param>
        /// <param name="vector">3D vector</param>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool Set(RbcrPoint point, RbcrVector vector)
        {
            if (null == point || null == vector)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // A zero-length normal would reach the coefficient overload as all zeros; rejecting it
            // here reports ParameterZero rather than ParameterZeroAll.
            if (vector.Len < RbcrGeom.EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }

            // Dot product of the normal with the given point; negating it gives D, so that A*x +
            // B*y + C*z + D = 0 holds at that point before normalising.
            double magnitude = vector.X * point.X + vector.Y * point.Y + vector.Z * point.Z;
            return Set(vector.X, vector.Y, vector.Z, -magnitude);
        }

        /// <summary>
        /// Sets the properties of the plane from three point.
        /// </summary>
        /// <param name="point1">3D point</param>
        /// <param name="point2">3D point</param>
        /// <param name="point3">3D point</param>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool Set(RbcrPoint point1, RbcrPoint point2, RbcrPoint point3)
        {
            if (null == point1 || null == point2 || null == point3)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }

            RbcrVector v1 = new RbcrVector(point1, point2);
            RbcrVector v2 = new RbcrVector(point1, point3);

            // The cross product of two edge vectors is normal to the plane through the three
            // points; it is zero when the points lie on one line or two of them coincide.
            RbcrVector normal = RbcrVector.crossProduct(v1, v2);
            // The comparison uses RbcrVector equality, so what counts as zero depends on that
            // operator's tolerance.
            if (normal == RbcrVector.Zero)
            {
                RbcrError.Code = ERbcrErrorCode.PointsCollinear;
                return false;
            }

            // point1 lies on the plane by construction, so it is a valid anchor for the normal.
            return Set(point1, normal);
        }
        /// <summary>
        /// Gets the A coefficient of the plane in the Cartesian form.
        /// </summary>
		public double A
		{
			get { return mA; }
		}
        /// <summary>
        /// Gets the B coefficient of the plane in the Cartesian form.
        /// </summary>
        public double B
        {
            get { return mB; }
        }
        /// <summary>
        /// Gets the C coefficient of the plane in the Cartesian form.
        /// </summary>
        public double C
        {
            get { return mC; }
        }
        /// <summary>
        /// Gets the D coefficient of the plane in the Cartesian form.
        /// </summary>
        public double D
        {
            get { return mD; }
        }
        /// <summary>
        /// Gets the normal of the plane.
        /// </summary>
        public RbcrVector Normal
        {
            // Normalisation in Set makes this a unit vector.
            get { return new RbcrVector(A, B, C); }
        }
        /// <summary>
        /// Gets the XY axises.
        /// </summary>
        public static RbcrPlane XY
        {
            get { return mXY; }
        }
        /// <summary>
        /// Gets the YZ axises.
        /// </summary>
        public static RbcrPlane YZ
        {
            get { return mYZ; }
        }
        /// <summary>
        /// Gets the ZX axises.
        /// </summary>
        public static RbcrPlane ZX
        {
            get { return mZX; }
        }
        /// <summary>
        /// Returns true if this plane equals the given plane
        /// </summary>
        /// <param name="plane1">plane 1</param>
        /// <param name="plane2">plane 2</param>
        /// <returns>true if the planes are the same.</returns>
        public static bool operator ==(RbcrPlane plane1, RbcrPlane plane2)
        {
            // The casts to object keep the null checks from calling this operator again and
            // recursing.
            bool isnull1 = null == (object)plane1;
            bool isnull2 = null == (object)plane2;

            // At least one is null
            if (isnull1 || isnull2)
            {
                // Both are null
                if (isnull1) return isnull2;
                // One is null
                return false;
            }

            // Compare plane1 and plane2
            return ((Math.Abs(plane1.A - plane2.A) < RbcrGeom.EpsylonVector)
                && (Math.Abs(plane1.B - plane2.B) < RbcrGeom.EpsylonVector)
                && (Math.Abs(plane1.C - plane2.C) < RbcrGeom.EpsylonVector)
                && (Math.Abs(plane1.D - plane2.D) < RbcrGeom.EpsylonPoint));
        }
        /// <summary>
        /// Returns true if this plane is different from the given plane
        /// </summary>
        /// <param name="plane1">plane 1</param>
        /// <param name="plane2">plane 2</param>
        /// <returns>true if the planes are different.</returns>
        public static bool operator !=(RbcrPlane plane1, RbcrPlane plane2)
        {
            return !(plane1 == plane2);
        }

        /// <summary>
        /// Projects a given vector into this plane.
        /// </summary>
        /// <param name="vector">The vector to project.</param>
        /// <param name="projection">The projection of vector on this plane.</param>
        /// <returns>True if succeeded, otherwise false.</returns>
        public bool ProjectVector(RbcrVector vector, out RbcrVector projection)
        {
            // projection is set to null before anything else, so it is null on every failure path.
            projection = null;
            if (null == vector)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            return RbcrGeom.ProjectVectorToPlane(vector, this, out projection);
        }

        /// <summary>
        /// Projects a given vector into this plane.
        /// </summary>
        /// <param name="vector">The vector to project.</param>
        /// <returns>The projection of vector on this plane.</returns>
        public RbcrVector ProjectVector(RbcrVector vector)
        {
            if (null == vector)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }

            RbcrVector projection;
            // On failure this overwrites any error code that ProjectVectorToPlane set with
            // ProjectionNull.
            if (!RbcrGeom.ProjectVectorToPlane(vector, this, out projection))
            {
                RbcrError.Code = ERbcrErrorCode.ProjectionNull;
                return null;
            }
            return projection;
        }

        /// <summary>
        /// Determines whether the specified object is equal to the current one.
        /// </summary>
        /// <param name="obj">The specified object.</param>
        /// <returns>true if the specified object is equal to the current one; otherwise false.</returns>
        public override bool Equals(object obj)
        {
			if (!(obj is RbcrPlane))
			{
				return false;
			}
			
            return (this == (RbcrPlane)obj);
        }

        /// <summary>
        /// Serves as a hash function for a particular type.
        /// </summary>
        /// <returns>A hash code for the current System.Object.</returns>
        public override int GetHashCode()
        {
            // The base hash is per reference, so two planes that compare equal can still hash
            // differently.
            return base.GetHashCode();
        }

        /// <summary>
        /// Returns a System.String that represents the current plane.
        /// </summary>
        /// <returns>A System.String that represents the current plane.</returns>
        public override string ToString()
        {
            return "(" + A
                + ", " + B
                + ", " + C
                + ", " + D
                + ")";
        }
    }
}
