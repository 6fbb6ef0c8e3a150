namespace HookModels
{
    /// <summary>
    /// One longitudinal bar of the computed layout: its points, directions, diameter, hooks and the
    /// record it uses. A value type: callers copy it, change the copy and store it back. The fields
    /// carry the names their callers use: the short generated names come from the calculator, the
    /// drawers and the analysis-program handler, the readable ones from the BIM-host and detailing-
    /// host handlers; where two names stand for the same value
    /// (the record index the calculator writes and the handlers and drawers read), the readable name is a
    /// property over the generated field.
    /// </summary>
    internal struct BarHookData
    {
        public double[] SkZqs7Jkb;
        public double Diameter;
        public string Material;
        public double C0ZNNIVp3;
        public int FsuY0qLRk;
        public int RecordIndex { get { return FsuY0qLRk; } set { FsuY0qLRk = value; } }
        public double[] EjqDPSdW5;
        public string mxwHl4KSY;
        public int Cl6MNZXno;
        public int rNLmb31dE;
        public int HookTypeIndex { get { return FsuY0qLRk; } set { FsuY0qLRk = value; } }
        public double[] QDMWQDanu;
        public double gsUE9OLJM;
        public double RjVu2Cc5d;
        public double Alpha;
        public double Beta;
        public int UoYhPEtV5;
        public int BarIndex { get { return FsuY0qLRk; } set { FsuY0qLRk = value; } }
        public int EndHook;
        public double EndHookLength;
        public double Grade;
        public double ispStMuOT;
        public int StartHook;
        public double StartHookLength;
        public string Steel;
        public double BendDiameter;
        public int EndHookAngle;
        public double GSYekgkro;
        public double HookBendDiameter;
        public double jX05R5X9y;
        public double[] oieiDr9xW;
        public int StartHookAngle;
        public int Angle;
        public int Angle2;
        public double BarDiameter;
        public int BarId { get { return FsuY0qLRk; } set { FsuY0qLRk = value; } }
        public int EndAngle;
        public int EndDirection;
        public string Name;
        public double StandardBendDiamBar;
        public double StandardBendDiamHook;
        public int StartAngle;
        public int StartDirection;
        public string SteelName;
        public int tl;
        public double[] xEx8nlQ3u;
        public string ShapeName;

        /// <summary>
        /// The bar points as x, y, z triples (the same array as SkZqs7Jkb).
        /// </summary>
        public double[] Points
        {
            get { return SkZqs7Jkb; }
            set { SkZqs7Jkb = value; }
        }

        /// <summary>
        /// Moves the bar points and directions by the transform (see
        /// CurvedShapes.ShapeStorage.TransformPoints).
        /// </summary>
        public void LYKVC0rCp(REX.Common.Geometry.TransformDbl transform)
        {
            SkZqs7Jkb = CurvedShapes.ShapeStorage.TransformPoints(SkZqs7Jkb, transform);
            EjqDPSdW5 = CurvedShapes.ShapeStorage.TransformVectors(EjqDPSdW5, transform);
        }
    }
}
