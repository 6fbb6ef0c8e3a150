namespace HookModels
{
    /// <summary>
    /// One longitudinal bar of the computed layout: its points, directions, diameter, hooks and the
    /// record it uses. A value type: callers copy it, change the copy and store it back. The fields
    /// carry the names their callers use: the shape values (BarPoints, Normal, Shape...) come from the calculator,
    /// the drawers and the analysis-program handler, the others from the BIM-host and detailing-host
    /// handlers; where two names stand for the same value
    /// (the record index the calculator writes and the handlers and drawers read), RecordIndex, HookTypeIndex,
    /// BarIndex and BarId are properties over the BarRecordIndex field.
    /// </summary>
    internal struct BarHookData
    {
        public double[] BarPoints;
        public double Diameter;
        public string Material;
        public double ShapeDiameter;
        public int BarRecordIndex;
        public int RecordIndex { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public double[] Directions;
        public string SteelGrade;
        public int ShapeEndHookAngle;
        public int ShapeStartHookAngle;
        public int HookTypeIndex { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public double[] Normal;
        public double ShapeEndHookLength;
        public double ShapeStartHookLength;
        public double Alpha;
        public double Beta;
        public int PointCount;
        public int BarIndex { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public int EndHook;
        public double EndHookLength;
        public double Grade;
        public double ShapeBendDiameter;
        public int StartHook;
        public double StartHookLength;
        public string Steel;
        public double BendDiameter;
        public int EndHookAngle;
        public double Cover;
        public double HookBendDiameter;
        public double ShapeHookBendDiameter;
        public double[] EndHookDirection;
        public int StartHookAngle;
        public int Angle;
        public int Angle2;
        public double BarDiameter;
        public int BarId { get { return BarRecordIndex; } set { BarRecordIndex = value; } }
        public int EndAngle;
        public int EndDirection;
        public string Name;
        public double StandardBendDiamBar;
        public double StandardBendDiamHook;
        public int StartAngle;
        public int StartDirection;
        public string SteelName;
        public int tl;
        public double[] StartHookDirection;
        public string ShapeName;

        /// <summary>
        /// The bar points as x, y, z triples (the same array as BarPoints).
        /// </summary>
        public double[] Points
        {
            get { return BarPoints; }
            set { BarPoints = value; }
        }

        /// <summary>
        /// Moves the bar points and directions by the transform (see
        /// CurvedShapes.ShapeStorage.TransformPoints).
        /// </summary>
        public void Transform(REX.Common.Geometry.TransformDbl transform)
        {
            BarPoints = CurvedShapes.ShapeStorage.TransformPoints(BarPoints, transform);
            Directions = CurvedShapes.ShapeStorage.TransformVectors(Directions, transform);
        }
    }
}
