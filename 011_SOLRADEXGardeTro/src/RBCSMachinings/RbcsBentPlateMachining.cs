/*
 * Stores the settings of a bent-plate machining on top of the shared RbcsMachining state: bend
 * radius, arc angle, an integer location code, an origin point, and normal and direction vectors.
 * The properties get and set their fields directly, with no checks or derived values. The point
 * and vectors are class instances stored by reference, so a caller that later changes the same
 * Vector3d, for example through unitVector or Set, also changes what this object holds.
 */
using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    public class RbcsBentPlateMachining : RbcsMachining
    {
        private double radius;
        private double angle;
        private int location;
        private Point3d origin;
        private Vector3d normal;
        private Vector3d direction;

        /// <summary>
        /// After the default constructor the numbers are zero and the origin, normal and direction
        /// are null until a caller sets them.
        /// </summary>
        public RbcsBentPlateMachining()
        {
        }
        /// <summary>
        /// Radius curvature.
        /// </summary>
        public double Radius
        {
            get { return radius; }
            set { radius = value; }
        }
        /// <summary>
        /// Angle arc.
        /// </summary>
        public double Angle
        {
            get { return angle; }
            set { angle = value; }
        }
        /// <summary>
        /// Curve position.
        /// </summary>
        public int Location
        {
            get { return location; }
            set { location = value; }
        }
        /// <summary>
        /// Origin 3D point.
        /// </summary>
        public Point3d Origin
        {
            get { return origin; }
            set { origin = value; }
        }
        /// <summary>
        /// Normal plate.
        /// </summary>
        public Vector3d Normal
        {
            get { return normal; }
            set { normal = value; }
        }
        /// <summary>
        /// Direction vector.
        /// </summary>
        public Vector3d Direction
        {
            get { return direction; }
            set { direction = value; }
        }
    }
}
