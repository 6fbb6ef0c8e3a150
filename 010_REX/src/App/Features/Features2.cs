using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;

namespace App.Features
{
    /// <summary>
    /// The values are single bits, so features can be combined with bitwise OR.
    /// </summary>
    enum Features2
    {
        None = 0,
        Primary = 1,
        Secondary = 2,
        Tertiary = 0x4,
        Quaternary = 0x8,
        // The names below are those the callers use; each has a value of its own.
        Both = Primary | Secondary,
        Combined = 0x10
    }
}
