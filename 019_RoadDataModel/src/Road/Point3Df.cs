/*
 * Holds a 3D point in single precision, built from floats, from doubles or from a SpaceXYZ.
 */
namespace RoadDataModel.Road
{
    public class Point3Df
    {
        private float _X;
        private float _Y;
        private float _Z;

        public Point3Df()
        {
            X = 0;
            Y = 0;
            Z = 0;
        }

        public Point3Df(float _x, float _y, float _z)
        {
            X = _x;
            Y = _y;
            Z = _z;
        }

        /// <summary>
        /// Each double is narrowed to float, so digits beyond single precision are lost.
        /// </summary>
        public Point3Df(double x, double y, double z)
            : this((float)x, (float)y, (float)z)
        { }

        /// <summary>
        /// Takes the coordinates of a point; a point without height gets Z 0.
        /// </summary>
        public Point3Df(Common.SpaceXYZ point)
            : this(point.X, point.Y, point.Z ?? 0.0)
        { }

        public float X
        {
            get { return _X; }
            set { _X = value; }
        }
        public float Y
        {
            get { return _Y; }
            set { _Y = value; }
        }
        public float Z
        {
            get { return _Z; }
            set { _Z = value; }
        }
        /// <summary>
        /// The N4 format prints four decimals with group separators, following the current culture.
        /// </summary>
        public override string ToString()
        {
            return "{" + X.ToString("N4") + ", " + Y.ToString("N4") + ", " + Z.ToString("N4") + "}";
        }
    }
}
