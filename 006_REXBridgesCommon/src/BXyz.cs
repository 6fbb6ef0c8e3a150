/*
 * Holds a 3D vector used as either a point or a direction, with arithmetic, tolerance-based
 * equality, mapping to pixel coordinates and single-axis shifts. Every constructor derives the
 * rounded length up front. Where it differs from the vector itself, each constructor also caches a
 * unit vector and a copy flattened to z = 0, so each operation returning a new BXyz pays that cost
 * at once. Comparisons and lengths go through BComparer's length rounding and tolerance, not exact
 * doubles. Only X, Y and Z are serialized, and the mutable Station starts at zero after every
 * construction.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Runtime.Serialization;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common
{
    /// <summary>
    ///   A general 3D representation of a vertex. It can be use to represent a position or direction.
    /// </summary>
    [Serializable]
    public struct BXyz : ISerializable
    {
        #region Constructors

        /// <summary>
        ///   Constructs a position representation from the coordinates of the vertex.
        /// </summary>
        public BXyz(double x, double y, double z)
            : this(x, y, z, true) { }

        /// <summary>
        /// Shared by the public constructor (normalize true) and GetNormalized (normalize false).
        /// Passing false stops a freshly built unit vector from computing a unit vector of its own.
        /// </summary>
        private BXyz(double x, double y, double z, bool normalize)
        {
            this.x = x;
            this.y = y;
            this.z = z;
            // Length comes from rounded components, see GetLength. For example, (3, 4, 12) gives
            // 13 when rounding leaves these values unchanged.
            this.length = GetLength(x, y, z);
            
            // The unit vector is cached only when it would differ from this vector. A zero length
            // has no direction and a length of 1 already is a unit vector; in both cases the field
            // stays null and Normalized returns this.
            normalized = null;
            if (normalize && !BComparer.EqualsLength(length, 0) && !BComparer.EqualsLength(length, 1))
            {
                normalized = GetNormalized(x, y, z);
            }

            // The flattened copy has z = 0, so its own constructor leaves its horizontal field
            // null and nesting stops after one level. For example, (3, 4, 12) caches (3, 4, 0),
            // while (3, 4, 0) caches nothing and Horizontal returns itself.
            horizontal = null;
            if (!BComparer.EqualsLength(z, 0))
            {
                horizontal = new BXyz(x, y, 0);
            }

            // Station does not follow from the coordinates and is reset on every construction, so
            // arithmetic results do not carry it over.
            station = 0;
        }

        /// <summary>
        /// A null SpaceXYZ yields the zero vector and a null Z yields 0, so 2D input becomes a
        /// point in the z = 0 plane. Caches are built with normalization on.
        /// </summary>
        public BXyz(RoadDataModel.Common.SpaceXYZ value)
        {
            var isNull = value == null;
            var lvalue = isNull ? 0 : value.X;
            var rvalue = isNull ? 0 : value.Y;
            var zvalue = isNull ? 0 : value.Z == null ? 0 : value.Z.GetValueOrDefault();

            x = lvalue;
            y = rvalue;
            z = zvalue;
            
            this.length = GetLength(x, y, z);

            normalized = null;
            if (!BComparer.EqualsLength(length, 0) && !BComparer.EqualsLength(length, 1))
            {
                normalized = GetNormalized(x, y, z);
            }

            horizontal = null;
            if (!BComparer.EqualsLength(z, 0))
            {
                horizontal = new BXyz(x, y, 0);
            }

            station = 0;
        }

        private BXyz(SerializationInfo info, StreamingContext context)
        {
            x = info.GetValueOrDefault<double>(coordinateX);
            y = info.GetValueOrDefault<double>(coordinateY);
            z = info.GetValueOrDefault<double>(coordinateZ);
            this.length = GetLength(x, y, z);

            normalized = null;
            if (!BComparer.EqualsLength(length, 0) && !BComparer.EqualsLength(length, 1))
            {
                normalized = GetNormalized(x, y, z);
            }

            horizontal = null;
            if (!BComparer.EqualsLength(z, 0))
            {
                horizontal = new BXyz(x, y, 0);
            }

            station = 0;
        }

        #endregion

        #region Static

        /// <summary>
        /// This is the default struct value, and no constructor runs for it. Length is 0 and both
        /// cache fields are null, so Normalized and Horizontal return Zero itself.
        /// </summary>
        public static readonly BXyz Zero = new BXyz();

        /// <summary>
        /// Each component and the final root are rounded by BComparer.RoundLength, so lengths stay
        /// consistent with EqualsLength comparisons.
        /// </summary>
        public static double GetLength(double x, double y, double z)
        {
            x = BComparer.RoundLength(x);
            y = BComparer.RoundLength(y);
            z = BComparer.RoundLength(z);
            var result = Math.Sqrt((x * x) + (y * y) + (z * z));
            result = BComparer.RoundLength(result);
            return result;
        }

        /// <summary>
        /// A near-zero length returns Zero rather than dividing by it. Otherwise each component is
        /// divided by the length; for example, (0, 3, 4) gives (0, 0.6, 0.8).
        /// </summary>
        public static BXyz GetNormalized(double x, double y, double z)
        {
            var length = GetLength(x, y, z);
            if (BComparer.EqualsLength(length, 0))
            {
                return BXyz.Zero;
            }

            return new BXyz(x / length, y / length, z / length, false);
        }

        #endregion

        #region Operators

        /// <summary>
        /// Compares component by component within the length tolerance, so values that differ only
        /// by rounding noise are equal. Station and the cached fields are ignored.
        /// </summary>
        public static bool operator ==(BXyz value, BXyz other)
        {
            return
                BComparer.EqualsLength(value.X, other.X) &&
                BComparer.EqualsLength(value.Y, other.Y) &&
                BComparer.EqualsLength(value.Z, other.Z);
        }

        public static bool operator !=(BXyz value, BXyz other)
        {
            return !(value == other);
        }

        public static BXyz operator +(BXyz value, BXyz other)
        {
            return value.Add(other);
        }

        public static BXyz operator -(BXyz value, BXyz other)
        {
            return value.Subtract(other);
        }

        public static BXyz operator *(BXyz value, double other)
        {
            return value.Multiply(other);
        }

        public static BXyz operator /(BXyz value, double other)
        {
            return value.Divide(other);
        }

        public static implicit operator BXyz(global::RoadDataModel.Common.SpaceXYZ value)
        {
            return new BXyz(value);
        }

        public static implicit operator global::RoadDataModel.Common.SpaceXYZ(BXyz value)
        {
            return new global::RoadDataModel.Common.SpaceXYZ(value.X, value.Y, value.Z);
        }

        #endregion

        #region Methods

        public BXyz Add(BXyz value)
        {
            return new BXyz( X + value.X, Y + value.Y, Z + value.Z);
        }
        /// <summary>
        /// Right-handed cross product: for example, (1, 0, 0) crossed with (0, 1, 0) gives x = 0, y
        /// = 0, z = 1*1 - 0*0 = 1.
        /// </summary>
        public BXyz Cross(BXyz value)
        {
            var x = (Y * value.Z) - (value.Y * Z);
            var y = (value.X * Z) - (X * value.Z);
            var z = (X * value.Y) - (value.X * Y);

            return new BXyz(x, y, z);
        }

        public double Dot(BXyz value)
        {
            return (X * value.X) + (Y * value.Y) + (Z * value.Z);
        }

        /// <summary>
        /// Only an exact zero is rejected. Any other divisor, however small, is applied as a
        /// multiplication by its reciprocal.
        /// </summary>
        public BXyz Divide(double value)
        {
            if (value == 0)
            {
                BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
            }

            return Multiply(1 / value);
        }

        /// <summary>
        /// Divides this by value component-wise.
        /// </summary>
        public BXyz Divide(BXyz value)
        {
            return new BXyz(X / value.X, Y / value.Y, Z / value.Z);
        }

        /// <summary>
        /// Uses the same per-component tolerance as operator ==, so both forms of comparison agree.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (object.ReferenceEquals(this, obj))
            {
                return true;
            }

            if (obj is BXyz)
            {
                var other = (BXyz)obj;
                return
                    BComparer.EqualsLength(X, other.X) &&
                    BComparer.EqualsLength(Y, other.Y) &&
                    BComparer.EqualsLength(Z, other.Z);
            }
            return false;
        }
        /// <summary>
        /// It should always return zero since this customly defined 
        /// structure is used as a key in a dictionary for settings.
        /// </summary>
        public override int GetHashCode()
        {
            return 0;
        }

        public BXyz Multiply(double value)
        {
            return new BXyz(X * value, Y * value, Z * value);
        }

        public BXyz Multiply(BXyz value)
        {
            return new BXyz(X * value.X, Y * value.Y, Z * value.Z);
        }

        /// <summary>
        /// Adds the negated value, so subtraction shares Add's construction path.
        /// </summary>
        public BXyz Subtract(BXyz value)
        {
            return Add(value.Multiply(-1));
        }

        public override string ToString()
        {
            return string.Format(Resources.Strings.Formats.BXyz,
                BComparer.RoundLength(X),
                BComparer.RoundLength(Y),
                BComparer.RoundLength(Z)
                );
        }

        public BXyz Negate()
        {
            var result = Multiply(-1);
            return result;
        }

        #endregion

        #region Properties


        /// <summary>
        /// Station is the only mutable field. Callers set it after construction; it takes no part
        /// in equality or serialization.
        /// </summary>
        private double station;
        public double Station { 
            get{
                return station;
            }
            set{
                station = value;
            }
        }

        private readonly double length;
        public double Length
        {
            get
            {
                return length;
            }
        }

        /// <summary>
        /// Typed as object because a struct cannot hold a field of its own type. Null means no
        /// separate unit vector was cached.
        /// </summary>
        private readonly object normalized;
        public BXyz Normalized
        {
            get {
                if (object.ReferenceEquals(normalized, null))
                {
                    return this;
                }

                return (BXyz)normalized;
            }
        }

        private readonly double x;
        public double X { 
            get {
                return x; 
            }
        }

        private readonly double y;
        public double Y { 
            get {
                return y; 
            }
        }

        private readonly double z;
        public double Z { 
            get {
                return z; 
            }
        }

        /// <summary>
        /// Boxed for the same reason as normalized. Null means z was already about 0.
        /// </summary>
        private readonly object horizontal;
        public BXyz Horizontal { 
            get {
                if (object.ReferenceEquals(horizontal, null))
                {
                    return this;
                }

                return (BXyz)horizontal;
            }
        }

        public bool IsHorizontal { 
            get {
                var result = BComparer.EqualsLength(z, 0);
                return result;
            }
        }

        /// <summary>
        /// True when x and y are both about 0, so the zero vector counts as both vertical and
        /// horizontal.
        /// </summary>
        public bool IsVertical { 
            get {
                var result = BComparer.EqualsLength(x, 0);
                result = result && BComparer.EqualsLength(y, 0);
                return result;
            }
        }

        #endregion

        #region ISerializable

        private const string coordinateX = "X";
        private const string coordinateY = "Y";
        private const string coordinateZ = "Z";

        void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(coordinateX, x);
            info.AddValue(coordinateY, y);
            info.AddValue(coordinateZ, z);
        }

        #endregion

        #region Drawable

        /// <summary>
        /// Maps this point into a pixel rectangle by the ratio of its offset from topLeft to the
        /// rectangle's extent, truncating toward zero. For example, topLeft (0, 10), bottomRight
        /// (20, 0), size 200x100 and this (5, 5) give dim (20, -10), diff (5, -5) and the point
        /// (50, 50). A bottomRight below topLeft therefore makes pixel y grow as world Y falls.
        /// </summary>
        public Point AsDrawable(System.Drawing.Size size, BXyz topLeft, BXyz bottomRight)
        {
            var dim = bottomRight.Subtract(topLeft);
            var diff = Subtract(topLeft);

            // Each extent is checked for an exact zero just before it is used as a divisor.
            if (dim.X == 0)
            {
                BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
            }
            var x = diff.X / dim.X * size.Width;
            if (dim.Y == 0)
            {
                BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
            }
            var y = diff.Y / dim.Y * size.Height;
            var result = new Point((int)x, (int)y);
            return result;
        }

        /// <summary>
        /// Same mapping as AsDrawable but in the Y-Z plane: world Y becomes pixel x and world Z
        /// becomes pixel y.
        /// </summary>
        public Point AsDrawableYZ(System.Drawing.Size size, BXyz topLeft, BXyz bottomRight)
        {
            var dim = bottomRight.Subtract(topLeft);
            var diff = Subtract(topLeft);

            if (dim.Y == 0)
            {
                BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
            }
            var x = diff.Y / dim.Y * size.Width;
            if (dim.Z == 0)
            {
                BException.ThrowDivideByZeroException(BException.ArgumentName.Xyz);
            }
            var y = diff.Z / dim.Z * size.Height;
            var result = new Point((int)x, (int)y);
            return result;
        }
        #endregion

        #region Rotation

        /// <summary>
        /// Each axis rotation puts the angle into one slot of a vector and passes it with this
        /// point to CrossSectionHelper.Rotate2. RotateX uses the Z slot and RotateZ uses the X
        /// slot.
        /// </summary>
        public BXyz RotateX(double angle)
        {
            var diff = new BXyz(0, 0, angle);
            var result = RotateVector(diff);
            return result;
        }

        public BXyz RotateY(double angle)
        {
            var diff = new BXyz(0, angle, 0);
            var result = RotateVector(diff);
            return result;
        }

        public BXyz RotateZ(double angle)
        {
            var diff = new BXyz(angle, 0, 0);
            var result = RotateVector(diff);
            return result;
        }

        private BXyz RotateVector(BXyz diff)
        {
            var xyz = RoadDataModel.Road.CrossSectionHelper.Rotate2(this, diff);
            var result = (BXyz)xyz;
            return result;
        }
        #endregion


        /// <summary>
        /// Each shift builds a new vector, so length and caches are recomputed and Station is
        /// reset. For example, (1, 2, 3).AddZ(-3) gives (1, 2, 0), whose Horizontal is itself.
        /// </summary>
        public BXyz AddX(double value)
        {
            var result = new BXyz(x + value, y, z);
            return result;
        }

        public BXyz AddY(double value)
        {
            var result = new BXyz(x, y + value, z);
            return result;
        }

        public BXyz AddZ(double value)
        {
            var result = new BXyz(x, y, z + value);
            return result;
        }


        public BXyz SubtractX(double value)
        {
            var result = new BXyz(x - value, y, z);
            return result;
        }

        public BXyz SubtractY(double value)
        {
            var result = new BXyz(x, y - value, z);
            return result;
        }

        public BXyz SubtractZ(double value)
        {
            var result = new BXyz(x, y, z - value);
            return result;
        }
    }
}
