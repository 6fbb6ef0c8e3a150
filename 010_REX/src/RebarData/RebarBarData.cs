using Revit = Autodesk.Revit.DB;

namespace RebarData
{
    /// <summary>
    /// Holds per-bar rebar arrays, a description and a lock flag that starts as false, and maps
    /// each bar's item kind to a Revit hook orientation.
    /// </summary>
    internal class RebarBarData : RebarShapes.RebarBase
    {
        public RebarModel.BarSet[] Segments;
        public PlainUnitModel.RebarHook[] Bars;
        public App.ItemKinds.ItemKind[] HookKinds;
        public GroupedUnitModel.RebarBend[] Layouts;
        public bool IsLocked;
        public string Description = "";

        public RebarBarData()
        {
            this.IsLocked = false;
        }

        public Revit.Structure.RebarHookOrientation GetHookOrientation(int indexBar)
        {
            // Kinds First and Fourth give Left, and every other kind gives Right. HookKinds must
            // be set, and indexBar must be a valid index into it.
            if (this.HookKinds[indexBar] == App.ItemKinds.ItemKind.First ||
                this.HookKinds[indexBar] == App.ItemKinds.ItemKind.Fourth)
                return Revit.Structure.RebarHookOrientation.Left;

            return Revit.Structure.RebarHookOrientation.Right;
        }
    }
}
