/*
 * Pairs an opening category with a REXShapeAdvanced built from the opening's edge loop, so its
 * box, corner points and winding are computed at construction.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace REX.Common.Revit.Geometry
{
    public class REXOpeningAdvanced
    {
        public REXOpeningAdvancedType Type { get; private set; }
        public REXShapeAdvanced Shape { get; private set; }
        public REXOpeningAdvanced(List<XYZ> edgeloop, REXOpeningAdvancedType type)
        {
            Type = type;
            Shape = new REXShapeAdvanced(edgeloop);
        }
    }
}
