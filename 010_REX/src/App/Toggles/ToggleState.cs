using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

namespace App.Toggles
{
    /// <summary>
    /// Off is zero, so the default value of this enum is Off.
    /// </summary>
    enum ToggleState
    {
        Off  = 0,
        On  = 1,
        // The names below are those the callers use; each has a value of its own.
        bdInside = 2,
        bdOutside = 3
    }
}
