/*
 * Tells whether the list holds an opening whose shape has an equal 2D bounding box, so openings
 * match by outline extent alone.
 */
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using System.Collections.Generic;

namespace REX.Common.Revit.Geometry
{
    internal static class OpeningsExtension
    {

        internal static bool Exists (this List<REXOpeningAdvanced> thisOpenings, REXOpeningAdvanced opening)
        {
            foreach (REXOpeningAdvanced o in thisOpenings)
                if (o.Shape.BBox2D.Equals((object)opening.Shape.BBox2D)) return true;

            return false;
        }
    }
}
