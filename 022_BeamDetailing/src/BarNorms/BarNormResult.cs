namespace BarNorms
{
    /// <summary>
    /// One bar record of the bar norm for a bar kind: diameter, bend diameters, hook angles and
    /// lengths, and the host types it maps to. The fields carry the names their callers use: the
    /// short generated names come from the calculator, the drawers and the analysis-program
    /// handler, the readable ones from the BIM-host and detailing-host handlers; where two names stand for the same value
    /// (the two writers fill the one the calculator reads), the readable name is a property over the
    /// generated field.
    /// </summary>
    internal struct BarNormResult // a value: its callers fill fresh array slots and default(BarNormResult)
    {
        public double LYKVC0rCp;
        public double SkZqs7Jkb;
        public string xdQAH0pTv;
        public double Diameter { get { return LYKVC0rCp; } set { LYKVC0rCp = value; } }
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
        public double BendDiameter { get { return SkZqs7Jkb; } set { SkZqs7Jkb = value; } }
        public double HookBendDiameter { get { return UoYhPEtV5; } set { UoYhPEtV5 = value; } }
        public BarItems.BarItem BarInfo { get { return rNLmb31dE; } set { rNLmb31dE = value; } }
        public object EndHook { get { return EndHookType; } set { EndHookType = value; } }
        public int EndHookAngle { get { return (int)lo; } set { lo = value; } }
        public object StartHook { get { return StartHookType; } set { StartHookType = value; } }
        public int StartHookAngle { get { return (int)oieiDr9xW; } set { oieiDr9xW = value; } }
        public string Steel { get { return xdQAH0pTv; } set { xdQAH0pTv = value; } }
        public int nAngleBeg { get { return (int)oieiDr9xW; } set { oieiDr9xW = value; } }
        public int nAngleEnd { get { return (int)lo; } set { lo = value; } }
        public Autodesk.Revit.DB.Structure.RebarBarType revitRebarBarType { get { return BarType as Autodesk.Revit.DB.Structure.RebarBarType; } set { BarType = value; } }
        public Autodesk.Revit.DB.Structure.RebarHookType revitRebarHookType_EndPoint { get { return EndHookType as Autodesk.Revit.DB.Structure.RebarHookType; } set { EndHookType = value; } }
        public Autodesk.Revit.DB.Structure.RebarHookType revitRebarHookType_StartPoint { get { return StartHookType as Autodesk.Revit.DB.Structure.RebarHookType; } set { StartHookType = value; } }
        public RebarHooks.HookItem RjVu2Cc5d;
        public double bendDiam { get { return SkZqs7Jkb; } set { SkZqs7Jkb = value; } }
        public double dLength { get { return LYKVC0rCp; } set { LYKVC0rCp = value; } }
        public double hookBendDiam { get { return UoYhPEtV5; } set { UoYhPEtV5 = value; } }
        public string steel { get { return xdQAH0pTv; } set { xdQAH0pTv = value; } }
        public double dHookLenBeg { get { return mxwHl4KSY; } set { mxwHl4KSY = value; } }
        public double dHookLenEnd { get { return C0ZNNIVp3; } set { C0ZNNIVp3 = value; } }
        public string EndHookFamily;
        public RebarHooks.HookItem keyEnd { get { return RjVu2Cc5d; } set { RjVu2Cc5d = value; } }
        public RebarHooks.HookItem keyStart { get { return Cl6MNZXno; } set { Cl6MNZXno = value; } }
        public string StartHookFamily;
        public BarItems.BarItem zoneDiam { get { return rNLmb31dE; } set { rNLmb31dE = value; } }
    }
}
