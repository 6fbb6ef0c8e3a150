/*
 * Groups one outer plate outline with the outlines of its holes. Both constructors start with no
 * holes, and addHole wraps a point list in a new PlateItem.
 */
using System.Collections.Generic;
using REX.Common.Geometry;
using Autodesk.Revit.DB;

namespace REX.ModelSynch.Rvt
{
    public class PlateContour
    {
        public PlateItem main_shape;
        public List<PlateItem> holes;

        public PlateContour(List<REXxyz> in_main)
        {
            main_shape = new PlateItem(in_main);
            holes = new List<PlateItem>();
        }

        public PlateContour(PlateItem in_main)
        {
            main_shape = in_main;
            holes = new List<PlateItem>();
        }

        public void addHole(List<REXxyz> in_hole)
        {
            holes.Add(new PlateItem(in_hole));
        }
    }
}
