using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using BarItems;
using RebarHooks;

namespace CoverTypes
{
    /// <summary>
    /// Turns what the bar lookup finds in the BIM host into the bar and hook items the handlers
    /// copy names from: a bar the document has a bar type for, a hook type as a hook item.
    /// </summary>
    internal static class CoverDistanceConverter
    {
        /// <summary>
        /// The bar when the document holds a bar type of its name; otherwise an empty bar (no name,
        /// no materials), which leaves the caller's names as they are.
        /// </summary>
        public static BarItem ResolveBar(Document document, BarItem bar)
        {
            if (document != null && bar != null && bar.GetName() != "")
            {
                foreach (Element element in new FilteredElementCollector(document).OfClass(typeof(RebarBarType)))
                {
                    if (element.Name == bar.GetName())
                        return bar;
                }
            }
            return new BarItem();
        }

        /// <summary>
        /// The hook type as a hook item (its name and angle); an empty hook item for none.
        /// </summary>
        public static HookItem ResolveHook(RebarHookType hookType)
        {
            return hookType == null ? new HookItem() : new HookItem(hookType.Name, hookType.HookAngle, 0.0);
        }
    }
}
