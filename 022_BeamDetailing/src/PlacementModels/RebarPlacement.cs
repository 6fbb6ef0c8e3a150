namespace PlacementModels
{
    /// <summary>
    /// One stirrup or link of the computed layout: its outline points, diameter, hooks and the
    /// record it uses. A value type: callers copy it, change the copy and store it back. The fields
    /// carry the names their callers use: the short generated names come from the calculator, the
    /// drawers and the analysis-program handler, the readable ones from the BIM-host and detailing-
    /// host handlers; where two names stand for the same value (the index of the record the bar
    /// uses, which the builders write and the handlers and drawers read), the readable names are
    /// properties over the generated field.
    /// </summary>
    internal struct RebarPlacement
    {
        public double[] SkZqs7Jkb;
        public double BarDiameter;
        public double[] RjVu2Cc5d;
        public double xEx8nlQ3u;
        public double[] Cl6MNZXno;
        public int EjqDPSdW5;
        public int jbspHMLw5;
        public double GSYekgkro;
        public int mjGxX9gfX;
        public double QDMWQDanu;
        public double Diameter;
        public string gsUE9OLJM;
        public string Steel;
        public double[] C0ZNNIVp3;
        public double EndHookLength;
        public double[] ls;
        public int RecordIndex { get { return mjGxX9gfX; } set { mjGxX9gfX = value; } }
        public double StartHookLength;
        public int HookTypeIndex { get { return mjGxX9gfX; } set { mjGxX9gfX = value; } }
        public double jX05R5X9y;
        public double FyUy9rSRq;
        public double[] Direction;
        public int UoYhPEtV5;
        public double BendDiameter;
        public int EndHook;
        public int EndHookAngle;
        public double Grade;
        public double HookBendDiameter;
        public int StartHook;
        public int StartHookAngle;
        public int BarIndex { get { return mjGxX9gfX; } set { mjGxX9gfX = value; } }
        public int EndDirection;
        public double ispStMuOT;
        public int StartDirection;
        public int BarId { get { return mjGxX9gfX; } set { mjGxX9gfX = value; } }
        public int EndAngle;
        public int mxwHl4KSY;
        public string Name;
        public bool oieiDr9xW;
        public int StartAngle;
        public string SteelName;
        public string ShapeName;

        /// <summary>
        /// The outline points as x, y, z triples (the same array as SkZqs7Jkb).
        /// </summary>
        public double[] Coordinates
        {
            get { return SkZqs7Jkb; }
            set { SkZqs7Jkb = value; }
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
        public void LYKVC0rCp(REX.Common.Geometry.TransformDbl transform)
        {
            SkZqs7Jkb = CurvedShapes.ShapeStorage.TransformPoints(SkZqs7Jkb, transform);
            ls = CurvedShapes.ShapeStorage.TransformPoints(ls, transform);
            RjVu2Cc5d = CurvedShapes.ShapeStorage.TransformVectors(RjVu2Cc5d, transform);
            Cl6MNZXno = CurvedShapes.ShapeStorage.TransformVectors(Cl6MNZXno, transform);
        }
    }
}
