namespace BarNorms
{
    /// <summary>
    /// One bar record of the bar norm for a bar kind: diameter, bend diameters, hook angles and
    /// lengths, and the host types it maps to. The calculator, the drawers and the analysis-program
    /// handler use the fields; the BIM-host and detailing-host handlers use the properties over
    /// them, under their own names. The hook angles are in degrees.
    /// </summary>
    internal struct BarNormResult // a value: its callers fill fresh array slots and default(BarNormResult)
    {
        public double BarDiameter;
        public double BarBendDiameter;
        public string SteelName;
        public double Diameter { get { return BarDiameter; } set { BarDiameter = value; } }
        public double StartHookDegrees;
        public double EndHookDegrees;
        public double EndHookLength;
        public RebarHooks.HookItem StartHookItem;
        public double StartHookLength;
        public BarItems.BarItem Bar;
        public double BarHookBendDiameter;
        public object BarType;
        public object EndHookType;
        public object StartHookType;
        public double BendDiameter { get { return BarBendDiameter; } set { BarBendDiameter = value; } }
        public double HookBendDiameter { get { return BarHookBendDiameter; } set { BarHookBendDiameter = value; } }
        public BarItems.BarItem BarInfo { get { return Bar; } set { Bar = value; } }
        public object EndHook { get { return EndHookType; } set { EndHookType = value; } }
        public int EndHookAngle { get { return (int)EndHookDegrees; } set { EndHookDegrees = value; } }
        public object StartHook { get { return StartHookType; } set { StartHookType = value; } }
        public int StartHookAngle { get { return (int)StartHookDegrees; } set { StartHookDegrees = value; } }
        public string Steel { get { return SteelName; } set { SteelName = value; } }
        public int nAngleBeg { get { return (int)StartHookDegrees; } set { StartHookDegrees = value; } }
        public int nAngleEnd { get { return (int)EndHookDegrees; } set { EndHookDegrees = value; } }
        public Autodesk.Revit.DB.Structure.RebarBarType revitRebarBarType { get { return BarType as Autodesk.Revit.DB.Structure.RebarBarType; } set { BarType = value; } }
        public Autodesk.Revit.DB.Structure.RebarHookType revitRebarHookType_EndPoint { get { return EndHookType as Autodesk.Revit.DB.Structure.RebarHookType; } set { EndHookType = value; } }
        public Autodesk.Revit.DB.Structure.RebarHookType revitRebarHookType_StartPoint { get { return StartHookType as Autodesk.Revit.DB.Structure.RebarHookType; } set { StartHookType = value; } }
        public RebarHooks.HookItem EndHookItem;
        public double bendDiam { get { return BarBendDiameter; } set { BarBendDiameter = value; } }
        public double dLength { get { return BarDiameter; } set { BarDiameter = value; } }
        public double hookBendDiam { get { return BarHookBendDiameter; } set { BarHookBendDiameter = value; } }
        public string steel { get { return SteelName; } set { SteelName = value; } }
        public double dHookLenBeg { get { return StartHookLength; } set { StartHookLength = value; } }
        public double dHookLenEnd { get { return EndHookLength; } set { EndHookLength = value; } }
        public string EndHookFamily;
        public RebarHooks.HookItem keyEnd { get { return EndHookItem; } set { EndHookItem = value; } }
        public RebarHooks.HookItem keyStart { get { return StartHookItem; } set { StartHookItem = value; } }
        public string StartHookFamily;
        public BarItems.BarItem zoneDiam { get { return Bar; } set { Bar = value; } }
    }
}
