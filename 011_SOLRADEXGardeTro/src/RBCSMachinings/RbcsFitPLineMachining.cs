/*
 * Stores a polyline-style fit machining: a list of bulge values, a list of start points, an
 * origin, and normal, direction and course vectors, on top of the shared RbcsMachining fields. The
 * properties expose the fields directly, and the copy constructor lets a new machining start from
 * an existing one.
 */
using System;
using SOLRADEX.GardeTro.RBCSGeometry;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    public class RbcsFitPLineMachining : RbcsMachining
    {
        /// <summary>
        /// The two collections start empty, unlike the point and vector fields, which stay null
        /// until set, so entries can be added to a new instance without any setup.
        /// </summary>
        private RbcsCollection<Double> bulge = new RbcsCollection<double>();
        private Point3d origin; // point
        private Vector3d normal; // normale della sezione (x,y,z)
        private Vector3d direction;
        /// <summary>
        /// This field is exposed through the CourseVector property.
        /// </summary>
        private Vector3d course; // normale all'objectFit
        private RbcsCollection<Point3d> startPoint = new RbcsCollection<Point3d>();

        public RbcsFitPLineMachining() { }

        /// <summary>
        /// The base constructor copies the shared machining fields. The point and vectors become
        /// new instances, so changing the copy's vectors does not touch the source's. The Vector3d
        /// copy constructor reads X, Y, Z, so a null Normal, Direction or CourseVector in the
        /// source throws.
        /// </summary>
        public RbcsFitPLineMachining(RbcsFitPLineMachining MachToCopy) : base(MachToCopy)
        {
            this.Origin = new RBCSGeometry.Point3d(MachToCopy.Origin);
            this.Normal = new RBCSGeometry.Vector3d(MachToCopy.Normal);
            this.Direction = new RBCSGeometry.Vector3d(MachToCopy.Direction);
            // The lists are wrapped in new RbcsCollection objects built from the source's
            // collections, not shared as the same collection objects.
            this.Bulge = new RbcsCollection<double>(MachToCopy.Bulge);
            this.StartPoint = new RbcsCollection<Point3d>(MachToCopy.StartPoint);
            this.CourseVector = new RBCSGeometry.Vector3d(MachToCopy.CourseVector);
        }
        /// <summary>
        /// Bulge information
        /// </summary>
        public RbcsCollection<Double> Bulge { get { return bulge; } set { bulge = value; } }
        /// <summary>
        /// Origin information
        /// </summary>
        public Point3d Origin { get { return origin; } set { origin = value; } }
        /// <summary>
        /// Homing information
        /// </summary>
        public Vector3d CourseVector { get { return course; } set { course = value; } }
        /// <summary>
        /// Start point information
        /// </summary>
        public RbcsCollection<Point3d> StartPoint { get { return startPoint; } set { startPoint = value; } }
        /// <summary>
        /// Normal information
        /// </summary>
        public Vector3d Normal { get { return normal; } set { normal = value; } }
        /// <summary>
        /// Direction information
        /// </summary>
        public Vector3d Direction { get { return direction; } set { direction = value; } }
    }
}
