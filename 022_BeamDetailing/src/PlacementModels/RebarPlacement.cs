namespace PlacementModels
{
    /// <summary>
    /// One stirrup or link of the computed layout: its outline points, diameter, hooks and the
    /// record it uses. A value type: callers copy it, change the copy and store it back. The fields
    /// carry the names their callers use: the shape values (Points, Normal, Shape...) come from the calculator,
    /// the drawers and the analysis-program handler, the others from the BIM-host and detailing-host
    /// handlers; where two names stand for the same value
    /// (the index of the record the bar uses, which the builders write and the handlers and drawers read),
    /// RecordIndex, HookTypeIndex, BarIndex and BarId are properties over the BarRecordIndex field.
    /// </summary>
    internal struct RebarPlacement
    {
        public double[] Points;
        public double BarDiameter;
        public double[] DistributionDirection;
        public double ShapeDiameter;
        public double[] Normal;
        public int ShapeEndHookAngle;
        public int ShapeStartHookAngle;
        public double ShapeEndHookLength;
        public int BarRecordIndex;
        public double ShapeStartHookLength;
        public double Diameter;
        public string SteelGrade;
        public string Steel;
        public double[] HookVector;
        public double EndHookLength;
        public double[] OutlinePoints;
        public int RecordIndex { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public double StartHookLength;
        public int HookTypeIndex { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public double ShapeBendDiameter;
        public double ShapeHookBendDiameter;
        public double[] Direction;
        public int PointCount;
        public double BendDiameter;
        public int EndHook;
        public int EndHookAngle;
        public double Grade;
        public double HookBendDiameter;
        public int StartHook;
        public int StartHookAngle;
        public int BarIndex { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public int EndDirection;
        public double Cover;
        public int StartDirection;
        public int BarId { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public int EndAngle;
        public int mxwHl4KSY;
        public string Name;
        public bool Closed;
        public int StartAngle;
        public string SteelName;
        public string ShapeName;

        /// <summary>
        /// The outline points as x, y, z triples (the same array as Points).
        /// </summary>
        public double[] Coordinates
        {
            get { return Points; }
            set { Points = value; }
        }

        public int HookStart
        {
            get { return StartHook; }
            set { StartHook = value; }
        }

        public int HookEnd
        {
            get { return EndHook; }
            set { EndHook = value; }
        }

        /// <summary>
        /// Moves the outline points and the direction vectors by the transform (see
        /// CurvedShapes.ShapeStorage.TransformPoints).
        /// </summary>
        public void Transform(REX.Common.Geometry.TransformDbl transform)
        {
            Points = CurvedShapes.ShapeStorage.TransformPoints(Points, transform);
            OutlinePoints = CurvedShapes.ShapeStorage.TransformPoints(OutlinePoints, transform);
            DistributionDirection = CurvedShapes.ShapeStorage.TransformVectors(DistributionDirection, transform);
            Normal = CurvedShapes.ShapeStorage.TransformVectors(Normal, transform);
        }
    }
}
