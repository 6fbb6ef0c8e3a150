/*
 * Holds one outline as a point list, together with the curves it was built from, and tests points
 * against it in the XY plane. The containment test flattens the outline to x,y,0 triples and hands
 * them to InsideObjectXY.
 */
using System.Collections.Generic;
using REX.Common.Geometry;
using Autodesk.Revit.DB;

namespace REX.ModelSynch.Rvt
{
    public class PlateItem
    {
        public List<REXxyz> globalCoords;
        public List<Curve> Curves;

        public PlateItem(List<REXxyz> in_ptlist)
        {
            globalCoords = in_ptlist;
            Curves = new List<Curve>();
        }

        /// <summary>
        /// Пустой элемент, для удобного заполнения из контуров, контур будет в Curves.
        /// </summary>
        public PlateItem()
        {
            globalCoords = new List<REXxyz>();
            Curves = new List<Curve>();
        }

        public bool IsPointInsideMe(REXxyz pt)
        {
            return REXGeomUtilityBase.InsideObjectXY(GetXYZArray(), pt.getDblArray());
        }

        /// <summary>
        /// An empty list counts as inside, and a single outside point makes the whole contour count
        /// as outside.
        /// </summary>
        public bool IsContourInsideMe(List<REXxyz> argList)
        {
            foreach (REXxyz pt in argList)
            {
                if (!IsPointInsideMe(pt))
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Перевод координат из списка точек в double[] (Z обнуляется)
        /// </summary>
        public double[] GetXYZArray()
        {
            // Uses three slots per point; for example, (1,2,5) and (3,4,6) give [1,2,0,3,4,0].
            double[] arrPoint = new double[globalCoords.Count * 3];
            int arrCount = 0;
            foreach (REXxyz pt in globalCoords)
            {
                arrPoint[arrCount] = pt.x;
                arrCount++;
                arrPoint[arrCount] = pt.y;
                arrCount++;
                arrPoint[arrCount] = 0;
                arrCount++;
            }
            return arrPoint;
        }
    }
}
