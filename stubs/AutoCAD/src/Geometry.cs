// Stand-in for the CAD host's geometry types (Autodesk.AutoCAD.Geometry): plain points and vectors.
using System;

namespace Autodesk.AutoCAD.Geometry
{
    public struct Point3d
    {
        private readonly double m_X, m_Y, m_Z;

        public Point3d(double x, double y, double z)
        {
            m_X = x;
            m_Y = y;
            m_Z = z;
        }

        public double X { get { return m_X; } }

        public double Y { get { return m_Y; } }

        public double Z { get { return m_Z; } }

        /// <summary>Coordinate 0 (X), 1 (Y) or 2 (Z).</summary>
        public double get_Coordinate(int index)
        {
            switch (index)
            {
                case 0: return m_X;
                case 1: return m_Y;
                case 2: return m_Z;
                default: throw new ArgumentOutOfRangeException("index");
            }
        }

        public override string ToString()
        {
            return "(" + m_X + "," + m_Y + "," + m_Z + ")";
        }
    }

    public struct Point2d
    {
        private readonly double m_X, m_Y;

        public Point2d(double x, double y)
        {
            m_X = x;
            m_Y = y;
        }

        public double X { get { return m_X; } }

        public double Y { get { return m_Y; } }

        /// <summary>Coordinate 0 (X) or 1 (Y).</summary>
        public double get_Coordinate(int index)
        {
            switch (index)
            {
                case 0: return m_X;
                case 1: return m_Y;
                default: throw new ArgumentOutOfRangeException("index");
            }
        }

        public override string ToString()
        {
            return "(" + m_X + "," + m_Y + ")";
        }
    }

    public struct Vector3d
    {
        private readonly double m_X, m_Y, m_Z;

        public Vector3d(double x, double y, double z)
        {
            m_X = x;
            m_Y = y;
            m_Z = z;
        }

        public double X { get { return m_X; } }

        public double Y { get { return m_Y; } }

        public double Z { get { return m_Z; } }

        public override string ToString()
        {
            return "(" + m_X + "," + m_Y + "," + m_Z + ")";
        }
    }
}
