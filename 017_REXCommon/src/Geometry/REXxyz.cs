using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace REX.Common.Geometry
{
    using Math = System.Math;
    /// <summary>
    /// Serialization stores only x, y and z; Tag is not written and is null after deserializing.
    /// </summary>
    [Serializable]
    public class REXxyz : ISerializable
    {
        private double m_x;
        private double m_y;
        private double m_z;
        /// <summary>
        /// Tag takes part in neither equality nor arithmetic, and results of operators always start
        /// with no Tag.
        /// </summary>
        private object m_tag;
        #region constructors
        public REXxyz()
        {
            m_x = 0;
            m_y = 0;
            m_z = 0;
        }
        /// <summary>
        /// Two-value points are planar; z is set to 0.
        /// </summary>
        public REXxyz(double x, double y)
        {
            m_x = x;
            m_y = y;
            m_z = 0;
        }
        public REXxyz(double x, double y, double z)
        {
            m_x = x;
            m_y = y;
            m_z = z;
        }
        public REXxyz(REXxyz pt)
        {
            m_x = pt.x;
            m_y = pt.y;
            m_z = pt.z;
        }
        /// <summary>
        /// The array must hold at least three values.
        /// </summary>
        public REXxyz(double[] pt)
        {
            m_x = pt[0];
            m_y = pt[1];
            m_z = pt[2];
        }
        // Implement this constructor to deserialize the object.
        public REXxyz(SerializationInfo info, StreamingContext context)
        {
            m_x = (double)info.GetValue("x", typeof(double));
            m_y = (double)info.GetValue("y", typeof(double));
            m_z = (double)info.GetValue("z", typeof(double));
        }
        #endregion

        #region properties
        public double x
        {
            get { return m_x; }
            set { m_x = value; }
        }
        public double y
        {
            get { return m_y; }
            set { m_y = value; }
        }
        public double z
        {
            get { return m_z; }
            set { m_z = value; }
        }
        public object Tag
        {
            get { return m_tag; }
            set { m_tag = value; }
        }
        #endregion

        #region operators
        /// <summary>
        /// Operators the equal.
        /// </summary>
        /// <param name="xyz1">The XYZ1.</param>
        /// <param name="xyz2">The XYZ2.</param>
        /// <returns></returns>
        public static bool operator ==(REXxyz xyz1, REXxyz xyz2)
        {
            // object.Equals is used because == here would call this operator again and recurse.
            if (object.Equals(xyz1, null) && object.Equals(xyz2, null))
                return true;
            if (object.Equals(xyz1, null) || object.Equals(xyz2, null))
                return false;
            bool equal = false;
            try
            {
                equal = (xyz1.x.Equals(xyz2.x) && xyz1.y.Equals(xyz2.y) && xyz1.z.Equals(xyz2.z));
            }
            catch
            {
                equal = false;
            }
            return equal;
        }

        /// <summary>
        /// Operators the not equal.
        /// </summary>
        /// <param name="xyz1">The XYZ1.</param>
        /// <param name="xyz2">The XYZ2.</param>
        /// <returns></returns>
        public static bool operator !=(REXxyz xyz1, REXxyz xyz2)
        {
            if (object.Equals(xyz1, null) && object.Equals(xyz2, null))
                return false;
            if (object.Equals(xyz1, null) || object.Equals(xyz2, null))
                return true;
            bool notequal = false;
            try
            {
                notequal = (!xyz1.x.Equals(xyz2.x) || !xyz1.y.Equals(xyz2.y) || !xyz1.z.Equals(xyz2.z));
            }
            catch
            {
                notequal = false;
            }
            return notequal;
        }

        /// <summary>
        /// Operators the plus.
        /// </summary>
        /// <param name="xyz1">The XYZ1.</param>
        /// <param name="xyz2">The XYZ2.</param>
        /// <returns></returns>
        public static REXxyz operator +(REXxyz xyz1, REXxyz xyz2)
        {
            return new REXxyz(xyz1.x + xyz2.x, xyz1.y + xyz2.y, xyz1.z + xyz2.z);
        }

        /// <summary>
        /// The opposite vector.
        /// </summary>
        public static REXxyz operator -(REXxyz xyz1)
        {
            return new REXxyz(-xyz1.x, -xyz1.y, -xyz1.z);
        }

        /// <summary>
        /// Operators the multiply.
        /// </summary>
        /// <param name="xyz1">The XYZ1.</param>
        /// <param name="scal">The scal.</param>
        /// <returns></returns>
        public static REXxyz operator *(REXxyz xyz1, double scal)
        {
            return new REXxyz(xyz1.x * scal, xyz1.y * scal, xyz1.z * scal);
        }

        /// <summary>
        /// Operators the multiply.
        /// </summary>
        /// <param name="scal">The scal.</param>
        /// <param name="xyz1">The XYZ1.</param>
        /// <returns></returns>
        public static REXxyz operator *(double scal, REXxyz xyz1)
        {
            return xyz1 * scal;
        }

        /// <summary>
        /// Operators the multiply.
        /// </summary>
        /// <param name="xyz1">The XYZ1.</param>
        /// <param name="xyz2">The XYZ2.</param>
        /// <returns></returns>
        public static REXxyz operator *(REXxyz xyz1, REXxyz xyz2)
        {
            return new REXxyz( xyz1.y*xyz2.z - xyz1.z*xyz2.y,
                               xyz2.x*xyz1.z - xyz2.z*xyz1.x,
                               xyz1.x*xyz2.y - xyz1.y*xyz2.x);
        }

        /// <summary>
        /// Operators the minus.
        /// </summary>
		/// <param name="xyz1">The XYZ1.</param>
        /// <param name="xyz2">The XYZ2.</param>
        /// <returns></returns>
        public static REXxyz operator -(REXxyz xyz1, REXxyz xyz2)
        {
            // Built from + and scaling, so the result is a new point and neither operand changes.
            return xyz1 + (-1.0) * xyz2;
        }
        #endregion

        #region methods
        /// <summary>
        /// Gets the dbl array.
        /// </summary>
        /// <returns></returns>
        public double[] getDblArray()
        {
            double[] rArray;
            // A new array on each call, so changing it leaves the point unchanged.
            double[] tempArray = new double[3] { m_x, m_y, m_z };
            rArray = tempArray;
            return rArray;
        }

        /// <summary>
        /// Substracts the vector.
        /// </summary>
        /// <param name="vec">The vec.</param>
        /// <returns></returns>
        public REXxyz SubstractVector(REXxyz vec)
        {
            return this - vec;
        }

        /// <summary>
        /// Adds the vector.
        /// </summary>
        /// <param name="vec">The vec.</param>
        /// <returns></returns>
        public REXxyz AddVector(REXxyz vec)
        {
            return this + vec;
        }

        /// <summary>
        /// Products the vector.
        /// </summary>
        /// <param name="vec">The vec.</param>
        /// <returns></returns>
        public REXxyz ProductVector(REXxyz vec)
        {
            return this*vec;
        }

        /// <summary>
        /// Gets the length.
        /// </summary>
        /// <returns></returns>
        public double GetLength()
        {
            return System.Math.Sqrt(x *x + y*y + z*z);
        }

        /// <summary>
        /// Gets the unit vector.
        /// </summary>
        /// <returns></returns>
        public REXxyz GetUnitVector()
        {
            double length = this.GetLength();
            return new REXxyz(x / length, y / length, z / length);
        }

        /// <summary>
        /// Dots the product.
        /// </summary>
        /// <param name="vec">The vec.</param>
        /// <returns></returns>
        public double DotProduct(REXxyz vec)
        {
            return x*vec.x + y*vec.y + z*vec.z;
        }
        #endregion

        #region ISerializable Members
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("x", m_x);
            info.AddValue("y", m_y);
            info.AddValue("z", m_z);
        }
        #endregion
    }
}
