/*
 * Describes a floor as a slab. Its section is the outer loop of the analytical model's raw curves,
 * moved edge by edge onto the nearest matching planar face of the physical solid. Its start and
 * end points run across the box at mid-thickness. The frame comes from the first non-level raw
 * curve, or from the first curve, and everything ends in that frame with the origin at
 * mid-thickness. Floors without an analytical model, a usable solid or at least two raw curves
 * give null.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    class REXAnalyseStructSlab : REXElement
    {
        public REXAnalyseStructSlab(Autodesk.Revit.DB.Element familyInst, Autodesk.Revit.UI.ExternalCommandData CommandData)
            : base(familyInst, CommandData)
        {
            m_typeElement = REXElementType.FLOOR;
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Floor fam_ist, REXAnalizeType AnalizeType)
        {
            m_anlizeType = AnalizeType;

            return GetElemSlab(opt, fam_ist);
        }

        REXElement GetElemSlab(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Floor floor)
        {
            Autodesk.Revit.DB.Structure.AnalyticalModel anal = floor.GetAnalyticalModel();
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (anal != null && geomElem != null && geomElem.Objects.Size != 0)
            {
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();

                foreach (Autodesk.Revit.DB.GeometryObject geomObj in geomElem.Objects)
                {
                    Autodesk.Revit.DB.Solid solid = geomObj as Autodesk.Revit.DB.Solid;
                    // Only solids with volume, faces and edges contribute, and each becomes one
                    // face array.
                    if (solid != null && solid.Volume != 0.0 && solid.Faces.Size != 0 && solid.Edges.Size != 0)
                    {
                        Autodesk.Revit.DB.FaceArray faces = solid.Faces;
                        Autodesk.Revit.DB.Face[] arrFace = new Autodesk.Revit.DB.Face[faces.Size];
                        for (int i = 0; i < faces.Size; i++)
                        {
                            arrFace[i] = faces[i];
                        }
                        if (arrFace.Length != 0)
                        {
                            listFace.Add(arrFace);
                        }
                    }
                }

                // Raw analytical curves supply the outline; at least two are needed for a result.
                IList<Autodesk.Revit.DB.Curve> listCurve = anal.GetCurves(AnalyticalCurveType.RawCurves);
                if (listCurve.Count >= 2 && listFace.Count != 0)
                {
                    m_transform = CreateTransformFromSlabCurves(listCurve);

                    XYZArray arrSect = GetSectionForSlab(listCurve, listFace, m_transform);
                    // An empty section, or one that cannot be created, leaves the floor
                    // unrecognised.
                    if (arrSect.Size > 0 && CreateGeomSection(arrSect, REXSectionTypeCut.BASE))
                    {
                        // The box is measured in global coordinates and moved into the frame only
                        // afterwards.
                        m_Box = GetBox(listFace);

                        m_StartPoint = m_Box.get_Item(0).Copy();
                        m_EndPoint = m_Box.get_Item(1).Copy();

                        // Start and end sit at the box's mid-height: a box with Z 0..0.2 gives Z
                        // 0.1 for both.
                        m_StartPoint = new XYZ(m_StartPoint.X, m_StartPoint.Y, m_StartPoint.Z + (m_EndPoint.Z - m_StartPoint.Z) / 2.0);
                        m_EndPoint = new XYZ(m_EndPoint.X, m_EndPoint.Y, m_StartPoint.Z);

                        // The frame origin takes that same mid-height before the box and points
                        // are moved into the frame.
                        m_transform.Origin = new XYZ(m_transform.Origin.X, m_transform.Origin.Y, m_StartPoint.Z);

                        m_Box = REXGeomUtility.TransformManyPt2Local(m_Box, m_transform);
                        m_StartPoint = REXGeomUtility.TransformSinglePt2Local(m_StartPoint, m_transform);
                        m_EndPoint = REXGeomUtility.TransformSinglePt2Local(m_EndPoint, m_transform);

                        // Thickness is the box's Z extent after it has been moved into the frame.
                        m_sectionBase.Dimens.tw = m_Box.get_Item(1).Z - m_Box.get_Item(0).Z;

                        m_typeCurveObj = REXCurveType.IS_OTHER;
                        return this;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// For each edge from vertex i to i+1, finds the planar face whose normal runs along the
        /// edge's in-plane normal and lies closest to vertex i+1 along it. If that distance exceeds
        /// m_Eps, the edge is shifted by it, and vertices i and i+1 become the shifted edge's
        /// intersections with the previous and next edges. Changes are made in place, so later
        /// edges see the moved vertices.
        /// </summary>
        XYZArray GetSectionForSlab(IList<Autodesk.Revit.DB.Curve> listCurve, List<Autodesk.Revit.DB.Face[]> listFace, TransformRvt transform)
        {
            XYZArray arrSect = GetContourFromCurves(listCurve, transform);

            for (int i = 0; i < arrSect.Size; i++)
            {
                int idPrev = REXGeomUtilityBase.GetIndxSect(arrSect.Size, i - 1);
                int idNext = REXGeomUtilityBase.GetIndxSect(arrSect.Size, i + 1);
                int idNext2 = REXGeomUtilityBase.GetIndxSect(arrSect.Size, i + 2);

                XYZ ptPrev = arrSect.get_Item(idPrev);
                XYZ ptCurr = arrSect.get_Item(i);
                XYZ ptNext = arrSect.get_Item(idNext);
                XYZ ptNext2 = arrSect.get_Item(idNext2);

                XYZ orient = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(ptNext, ptCurr));
                // Turning the edge direction a quarter turn in plane gives the normal that faces
                // must match.
                orient = REXGeomUtility.TransofrmSinglePtFlat2Local(orient, Math.PI / 2.0);

                // A large starting distance so that the first matching face replaces it.
                double minDist = 1.0e8;
                XYZ normalRes = null;

                foreach (Autodesk.Revit.DB.Face[] faces in listFace)
                {
                    foreach (Autodesk.Revit.DB.Face face in faces)
                    {
                        Autodesk.Revit.DB.PlanarFace planarFace = face as Autodesk.Revit.DB.PlanarFace;
                        if (planarFace != null)
                        {
                            XYZ normal = REXGeomUtility.TransformVector2Local(planarFace.Normal, transform);
                            double dot = Math.Abs(REXGeomUtility.DotProduct(normal, orient));
                            // Testing |dot| against 1 accepts faces whose normal points either way
                            // along the edge normal.
                            if (Math.Abs(dot - 1.0) < m_Eps)
                            {
                                XYZ ptLine = REXGeomUtility.AddXYZ(ptNext, normal);
                                XYZArray arrFacePts = new XYZArray(planarFace.Triangulate().Vertices);
                                // Faces need more than three triangulation vertices; the first,
                                // middle and last are passed to PointCrossFlat with the line from
                                // ptNext along the normal.
                                if (arrFacePts.Size > 3)
                                {
                                    arrFacePts = REXGeomUtility.TransformManyPt2Local(arrFacePts, transform);
                                    XYZ ptCross = REXGeomUtility.PointCrossFlat(arrFacePts.get_Item(0), arrFacePts.get_Item(arrFacePts.Size / 2), arrFacePts.get_Item(arrFacePts.Size - 1), ptNext, ptLine);
                                    double dist = REXGeomUtility.GetLength(ptCross, ptNext);
                                    if (minDist > dist)
                                    {
                                        minDist = dist;
                                        normalRes = normal;
                                    }
                                }
                            }
                        }
                    }
                }

                // Edges with no matching face, or already within m_Eps of one, keep their
                // vertices.
                if (normalRes != null && minDist > m_Eps)
                {
                    XYZ ptStartMoved = REXGeomUtility.AddXYZ(ptCurr, REXGeomUtility.MultiplyVector(normalRes, minDist));
                    XYZ ptEndMoved = REXGeomUtility.AddXYZ(ptNext, REXGeomUtility.MultiplyVector(normalRes, minDist));
                    XYZ ptCross1 = null;
                    XYZ ptCross2 = null;
                    if (REXGeomUtility.PointCorssLine3D(ptStartMoved, ptEndMoved, ptPrev, ptCurr, false, out ptCross1))
                    {
                        arrSect[i] = ptCross1;
                    }
                    if (REXGeomUtility.PointCorssLine3D(ptStartMoved, ptEndMoved, ptNext, ptNext2, false, out ptCross2))
                    {
                        arrSect[idNext] = ptCross2;
                    }
                }
            }
            return arrSect;
        }

        /// <summary>
        /// Splits the tessellated curves into closed loops and returns the loop that contains every
        /// point of every other loop, or an empty array when none does. A loop starts at the first
        /// point after a reset, and the first point of each later curve is skipped as a repeat of
        /// the previous curve's end. A point equal to the loop's first point closes the loop and is
        /// not stored.
        /// </summary>
        XYZArray GetContourFromCurves(IList<Autodesk.Revit.DB.Curve> listCurve, TransformRvt transform)
        {
            int cntCurr = 1;
            int cntLoop = 1;
            XYZ ptFirst = new XYZ();
            XYZArray arrCurr = new XYZArray();
            List<XYZArray> listLoops = new List<XYZArray>();

            if (listCurve.Count > 0)
            {
                foreach (Autodesk.Revit.DB.Curve curve in listCurve)
                {
                    cntCurr = 1;
                    XYZArray arrTess = REXGeomUtility.TransformManyPt2Local(curve.Tessellate(), transform);
                    for (int j = 0; j < arrTess.Size; j++)
                    {
                        XYZ pt = arrTess.get_Item(j);
                        if (cntCurr == 1 && cntLoop == 1)
                        {
                            XYZArray arrNew = new XYZArray();
                            listLoops.Add(arrNew);
                            arrCurr = arrNew;
                            ptFirst = arrTess.get_Item(j);
                            AddPt(pt, arrCurr);
                            cntCurr++;
                        }
                        else if (cntCurr == 1)
                        {
                            cntCurr++;
                            cntLoop++;
                        }
                        else if (REXGeomUtility.CheckTheSamePoint(arrTess.get_Item(j), ptFirst))
                        {
                            // Resetting cntLoop makes the next curve open a new loop.
                            cntLoop = 1;
                        }
                        else
                        {
                            XYZ ptCopy = new XYZ(pt.X, pt.Y, pt.Z);
                            AddPt(ptCopy, arrCurr);
                            cntCurr++;
                            cntLoop++;
                        }
                    }
                }

                XYZArray arrRes = new XYZArray();
                // A single loop is returned directly, since there are no other loops to test. For
                // an outline with one hole, the hole's points lie inside the outer loop but not
                // the reverse, so the outer loop is chosen.
                for (int i = 0; i < listLoops.Count; i++)
                {
                    bool boolOuter = true;
                    arrRes = listLoops[i];
                    for (int k = 0; k < listLoops.Count; k++)
                    {
                        if (k != i)
                        {
                            foreach (XYZ pt in listLoops[k])
                            {
                                if (!REXGeomUtility.InsideObjectXY(arrRes, pt))
                                {
                                    boolOuter = false;
                                    break;
                                }
                            }
                            if (!boolOuter)
                            {
                                break;
                            }
                        }
                    }
                    if (boolOuter)
                    {
                        break;
                    }
                    arrRes = new XYZArray();
                }
                return arrRes;
            }
            return new XYZArray();
        }

        /// <summary>
        /// The first curve whose ends differ in Z by more than m_Eps sets the frame; if every curve
        /// is level, the first curve is used.
        /// </summary>
        TransformRvt CreateTransformFromSlabCurves(IList<Autodesk.Revit.DB.Curve> listCurve)
        {
            for (int i = 0; i < listCurve.Count; i++)
            {
                Autodesk.Revit.DB.Curve curve = listCurve[i];
                XYZ pt1 = curve.get_EndPoint(0);
                XYZ pt2 = curve.get_EndPoint(1);
                if (Math.Abs(pt1.Z - pt2.Z) > m_Eps)
                {
                    return CreateTransformFromCurve(curve);
                }
            }
            return CreateTransformFromCurve(listCurve[0]);
        }
    }
}
