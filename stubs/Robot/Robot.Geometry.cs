// Stand-in for the analysis program's geometry objects (RobotOM.RobotGeoPoint3D, RobotGeoSegmentLine/Arc,
// RobotGeoContour, RobotGeoPolyline, RobotGeoLayer) that the modules build and hand to the program.
using System;

namespace RobotOM
{
    public partial class RobotGeoPoint3DClass
    {
        public void Set(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }
    }

    /// <summary>A contour (closed) or polyline (open): segments, each from its P1 to the next one's.</summary>
    public partial class RobotGeoContourClass
    {
        private readonly RobotGeoSegmentCollectionClass segments = new RobotGeoSegmentCollectionClass();

        public RobotGeoSegmentCollection Segments { get { return segments; } }

        public void Add(IRobotGeoSegment segment) { segments.Add(segment); }

        public void Clear() { segments.Clear(); }

        public void Initialize() { }
    }
}
