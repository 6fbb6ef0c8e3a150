/*
 * Bridges Revit point loops and REXGeomShape outlines in the XZ plane: X and Z serve as the 2D
 * coordinates and Y is dropped. ToEdgeLoop puts the shape's y back into Z.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;
using REX.Common.Geometry;

namespace REX.Common.Revit.Geometry
{
    using Math = System.Math;
    internal static class EdgeLoopExtension
    {
        internal static bool Contains(this List<XYZ> thisEdgeLoop, List<XYZ> edgeloop)
        {
            // The containing loop becomes x, y, z triples with Z as the second coordinate and zero
            // depth, the form InsideObjectXY takes.
            double[] aux = new double[3 * thisEdgeLoop.Count];
            for (int i = 0; i < thisEdgeLoop.Count; i++)
            {
                aux[3 * i] = thisEdgeLoop[i].X;
                aux[3 * i + 1] = thisEdgeLoop[i].Z;
                aux[3 * i + 2] = 0;
            }
            double[] p1 = new double[3];
            p1[2] = 0;
            foreach (XYZ pt in edgeloop)
            {
                p1[0] = pt.X;
                p1[1] = pt.Z;
                // One point outside rejects the whole loop, and an empty edgeloop returns true.
                if (!REXGeomUtilityBase.InsideObjectXY(aux, p1)) return false;
            }
            return true;
        }

        internal static bool IsHeadOrTail(this List<XYZ> thisEdgeLoop, XYZ point)
        {
            int elCount = thisEdgeLoop.Count;
            // Ends are matched with Revit's tolerance comparison, and an empty loop gives false.
            if (elCount > 0 && (thisEdgeLoop[0].IsAlmostEqualTo(point)
                || thisEdgeLoop[elCount - 1].IsAlmostEqualTo(point)))
                return true;
            return false;
        }

        internal static REX.Common.Math.REXGeomShape ToREXGeomShape(this List<XYZ> thisEdgeLoop)
        {
            List<REXxyz> points = new List<REXxyz>();

            foreach (XYZ pt in thisEdgeLoop)
                points.Add(new REXxyz(pt.X, pt.Z, 0));

            return new REX.Common.Math.REXGeomShape(points);
        }

        internal static List<XYZ> ToEdgeLoop(this REX.Common.Math.REXGeomShape thisShape)
        {
            List<REXxyz> ptList = thisShape.PointsList;
            List<XYZ> ptListXYZ = new List<XYZ>();
            foreach (REXxyz pt in ptList)
                ptListXYZ.Add(new XYZ(pt.x, pt.z, pt.y));
            return ptListXYZ;
        }
    }
}
