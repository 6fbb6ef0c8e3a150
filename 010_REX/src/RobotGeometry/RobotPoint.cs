/*
 * Holds a mutable three-axis point of doubles, with component-wise addition and subtraction,
 * tolerance-based equality and ordering by X alone. Equals routes through operator ==, which
 * compares each axis within 0.001. Hashed collections see only the constant hash code, and sorting
 * sees only the X-only CompareTo. Points can be built from coordinates, from another point or from
 * an array, and exported back with ToArray.
 */
using System;
using System.Diagnostics;

namespace RobotGeometry
{
    [DebuggerDisplay("X={m_X}, Y={m_Y}, Z={m_Z}")]
    class RobotPoint : IComparable
    {
        protected double X;
        protected double Y;
        protected double Z;

        public RobotPoint()
        {
            X = 0.0;
            Y = 0.0;
            Z = 0.0;
        }
        public RobotPoint(
          double x,
          double y,
          double z)
        {
            X = x;
            Y = y;
            Z = z;
        }
        public RobotPoint(
          RobotPoint p)
        {
            X = p.GetX();
            Y = p.GetY();
            Z = p.GetZ();
        }
        /// <summary>
        /// Т.к. введение структуры в настоящей задаче
        /// не приводит к решению существующих проблем,
        /// значит, связанные с этим ресурсозатраты
        /// с точки зрения оптимизации непродуктивны
        /// </summary>
        public RobotPoint(
          double[] p)
        {
            // An array that is null or shorter than three leaves the point at the origin, and
            // elements past index 2 are ignored.
            if (p != null && p.Length >= 3)
            {
                X = p[0];
                Y = p[1];
                Z = p[2];
            }
        }

        public static bool operator ==(RobotPoint a, RobotPoint b)
        {
            // Each axis must differ by strictly less than this, so (0,0,0) and (0.0009,0,0)
            // compare equal but (0,0,0) and (0.001,0,0) do not. A null on either side, even on
            // both, yields false.
            const double dif = 0.001;
            if (!ReferenceEquals(a, (RobotPoint)null)
              && !ReferenceEquals(b, (RobotPoint)null)
              && Math.Abs(b.GetX() - a.GetX()) < dif
              && Math.Abs(b.GetY() - a.GetY()) < dif
              && Math.Abs(b.GetZ() - a.GetZ()) < dif)
            {
                return true;
            }
            return false;
        }
        public static bool operator !=(RobotPoint a, RobotPoint b)
        {
            // Any null operand counts as unequal, which matches == returning false when either
            // side is null.
            if (ReferenceEquals(a, (RobotPoint)null))
                return true;

            if (ReferenceEquals(b, (RobotPoint)null))
                return true;

            return !(a == b);

        }
        public override bool Equals(object a)
        {
            // A non-RobotPoint argument makes the cast throw and lands in the catch, giving false,
            // while a null argument casts fine and == then returns false.
            try
            {
                RobotPoint z1 = (RobotPoint)a;
                return (this == z1);
            }
            catch
            {
                return false;
            }
        }
        public override int GetHashCode()
        {
            // Equality allows a tolerance and is not transitive, so any two points may be equal
            // through a chain; only a constant keeps equal points on the same hash code.
            return 0;
        }
        public static RobotPoint operator +(
          RobotPoint a,
          RobotPoint b)
        {
            // Both operands must be non-null, and the result is a new point, so neither operand
            // changes.
            return new RobotPoint(
              a.GetX() + b.GetX(),
              a.GetY() + b.GetY(),
              a.GetZ() + b.GetZ());
        }
        public static RobotPoint operator -(
          RobotPoint a,
          RobotPoint b)
        {
            return new RobotPoint(
              a.GetX() - b.GetX(),
              a.GetY() - b.GetY(),
              a.GetZ() - b.GetZ());
        }

        public double GetX()
        {
            return X;
        }
        public void SetX(double a)
        {
            X = a;
        }
        public double GetY()
        {
            return Y;
        }
        public void SetY(double a)
        {
            Y = a;
        }
        public double GetZ()
        {
            return Z;
        }
        public void SetZ(double a)
        {
            Z = a;
        }
        public double[] ToArray()
        {
            // A fresh array is built on each call, so writing to it does not move the point.
            double[] numArray = new double[3];
            numArray[0] = X;
            numArray[1] = Y;
            numArray[2] = Z;
            return numArray;
        }
        public int CompareTo(object a)
        {
            // Null is not a RobotPoint, so it also throws here.
            if (!(a is RobotPoint))
                throw new ArgumentException("object is not a RobotPoint");
            // Only X decides the order, so points with equal X compare as 0 whatever their Y and
            // Z.
            return X.CompareTo(((RobotPoint)a).GetX());
        }
    }
}
