/*
 * Six single-bit flags plus None; each bit is distinct, so Flag1 | Flag4 gives 5, which no other
 * combination produces.
 */
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;

using REX.API;

namespace App.OptionFlags
{
    enum Options2
    {
        None = 0,
        Flag1 = 1,
        Flag2 = 2,
        Flag4 = 0x4,
        Flag8 = 0x8,
        Flag16 = 0x10,
        Flag32 = 0x20
    }
}
