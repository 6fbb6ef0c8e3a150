/*
 * Holds x, y and z coordinates plus a RobotPoint orientation; anyone can read them, but only code
 * in this assembly can set them. Equality compares only the three coordinates, within a 0.001
 * tolerance, so points with different orientations can still compare equal.
 */
using System;
using REX.Common.Geometry;

namespace App.Geometry
{
    class Point3D
    {
        double x;
        public double GetX()
        {
            return x;
        }
        internal void SetX(double value)
        {
            this.x = value;
        }

        double y;
        public double GetY()
        {
            return y;
        }
        internal void SetY(double value)
        {
            this.y = value;
        }

        double z;
        public double GetZ()
        {
            return z;
        }
        internal void SetZ(double value)
        {
            this.z = value;
        }

        RobotGeometry.RobotPoint orientation;
        public RobotGeometry.RobotPoint GetOrientation()
        {
            return orientation;
        }
        internal void SetOrientation(RobotGeometry.RobotPoint value)
        {
            this.orientation = value;
        }

        public Point3D()
        {
        }

        /// <summary>
        /// Copies the coordinates and builds a new RobotPoint from the source orientation rather
        /// than reusing the source reference.
        /// </summary>
        public Point3D(Point3D source)
        {
            this.x = source.GetX();
            this.y = source.GetY();
            this.z = source.GetZ();
            this.orientation = new RobotGeometry.RobotPoint(source.GetOrientation());
        }

        public static bool operator ==(Point3D a, Point3D b)
        {
            double precision = 0.001;
            // Any null operand gives false, even when both are null. Otherwise every axis must
            // differ by less than 0.001: an x of 1.0 matches 1.0009 but not 1.001.
            if (object.ReferenceEquals(a, null) ||
                object.ReferenceEquals(b, null) ||
                Math.Abs(b.GetX() - a.GetX()) >= precision ||
                Math.Abs(b.GetY() - a.GetY()) >= precision ||
                Math.Abs(b.GetZ() - a.GetZ()) >= precision)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// A null operand gives true here, so two nulls are both != and not ==.
        /// </summary>
        public static bool operator !=(Point3D a, Point3D b)
        {
            return object.ReferenceEquals(a, null) ||
                object.ReferenceEquals(b, null) ||
                !(a == b);
        }

        /// <summary>
        /// An argument that is not a Point3D fails the cast and is caught as false; a null argument
        /// casts cleanly and then == returns false.
        /// </summary>
        public override bool Equals(object obj)
        {
            try
            {
                Point3D point = (Point3D)obj;
                return this == point;
            }
            catch
            {
                return false;
            }
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
