/*
 * A mutable point with three coordinates, read and written through getter and setter methods; the
 * default constructor leaves all three at zero.
 */
namespace Point3Model
{
    internal class Point3D
    {
        private double x;
        private double y;
        private double z;

        public Point3D()
        {
        }

        /// <summary>
        /// Copies the coordinates through the source's getters, so source must not be null.
        /// </summary>
        public Point3D(Point3D source)
        {
            this.x = source.GetX();
            this.y = source.GetY();
            this.z = source.GetZ();
        }

        public double GetX()
        {
            return x;
        }

        public void SetX(double value)
        {
            x = value;
        }

        public double GetY()
        {
            return y;
        }

        public void SetY(double value)
        {
            y = value;
        }

        public double GetZ()
        {
            return z;
        }

        public void SetZ(double value)
        {
            z = value;
        }
    }
}
