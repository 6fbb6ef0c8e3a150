namespace BarNorms
{
    /// <summary>
    /// One bar record of the bar norm for a bar kind: diameter, bend diameters, hook angles and
    /// lengths, and the host types it maps to. The fields carry the names their callers use: the
    /// short generated names come from the calculator, the drawers and the analysis-program
    /// handler, the readable ones from the BIM-host and detailing-host handlers; where two names
    /// stand for the same value they are still separate fields.
    /// </summary>
    internal class BarNormResult
    {
        public double LYKVC0rCp;
        public double SkZqs7Jkb;
        public string xdQAH0pTv;
        public double Diameter;
        public double oieiDr9xW;
        public double lo;
        public double C0ZNNIVp3;
        public RebarHooks.HookItem Cl6MNZXno;
        public double mxwHl4KSY;
        public BarItems.BarItem rNLmb31dE;
        public double UoYhPEtV5;
        public object BarType;
        public object EndHookType;
        public object StartHookType;
        public double BendDiameter;
        public double HookBendDiameter;
        public BarItems.BarItem BarInfo;
        public object EndHook;
        public int EndHookAngle;
        public object StartHook;
        public int StartHookAngle;
        public string Steel;
        public int nAngleBeg;
        public int nAngleEnd;
        public Autodesk.Revit.DB.Structure.RebarBarType revitRebarBarType;
        public Autodesk.Revit.DB.Structure.RebarHookType revitRebarHookType_EndPoint;
        public Autodesk.Revit.DB.Structure.RebarHookType revitRebarHookType_StartPoint;
        public RebarHooks.HookItem RjVu2Cc5d;
        public double bendDiam;
        public double dLength;
        public double hookBendDiam;
        public string steel;
        public double dHookLenBeg;
        public double dHookLenEnd;
        public string EndHookFamily;
        public RebarHooks.HookItem keyEnd;
        public RebarHooks.HookItem keyStart;
        public string StartHookFamily;
        public BarItems.BarItem zoneDiam;
    }
}
