/*
 * Describes a structural column from its geometry, optionally taking the base section from the
 * analytical model's swept profile. Both paths collect curves, faces and a box frame with
 * GetGeomElement and measure the box. They then build the base section and call RefineLine and
 * CalcTransFormObj in that order, with GetShape between them where used, before moving the box and
 * end points into the resulting frame. The slanted-column flag, read from the instance on each
 * GetElem call, changes how RefineLine orders the ends and whether the frame origin is moved to
 * the start point's height. Arc columns become a REXElementArc, straight ones a REXElementLine,
 * and others return this analyser.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    class REXAnalyseStructColumn: REXElement
    {
        /// <summary>
        /// Holds IsSlantedColumn of the instance being analysed; set in GetElem and read by
        /// RefineLine and CalcTransFormObj.
        /// </summary>
        bool m_boolStructType = false;

        public REXAnalyseStructColumn(Autodesk.Revit.DB.Element familyInst, Autodesk.Revit.UI.ExternalCommandData CommandData)
            : base(familyInst, CommandData)
        {
            m_typeElement = REXElementType.COLUMN;
            m_boolStructType = false;
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.FamilyInstance fam_ist, REXAnalizeType AnalizeType)
        {
            return GetElem(opt, fam_ist, AnalizeType, false);
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.FamilyInstance fam_ist, REXAnalizeType AnalizeType, bool IgnoreAnalModel)
        {
            m_anlizeType = AnalizeType;
            m_boolStructType = fam_ist.IsSlantedColumn;

            Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile = null;
            Autodesk.Revit.DB.Structure.AnalyticalModel anal = fam_ist.GetAnalyticalModel();
            // Any exception while reading the swept profile is swallowed and treated as no
            // profile, which sends the column down the geometry-only path.
            try
            {
                if (anal != null) { sweptProfile = anal.GetSweptProfile(); }
            }
            catch { }

            // IgnoreAnalModel forces the geometry path even when a profile exists; the second
            // attempt in REXAnalyseElement relies on this.
            if (sweptProfile == null || IgnoreAnalModel)
            {
                return GetElemColumn(opt);
            }
            else if (sweptProfile != null)
            {
                return GetElemColumn(opt, sweptProfile);
            }
            return null;
        }

        REXElement GetElemColumn(Autodesk.Revit.DB.Options opt)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                TransformRvt transformBox = null;
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();
                List<Autodesk.Revit.DB.Curve> miscObj = new List<Autodesk.Revit.DB.Curve>();

                // Besides filling the lists, GetGeomElement returns the box frame and whether the
                // box should be measured without it.
                m_typeCurveObj = GetGeomElement(geomElem, miscObj, listFace, ref transformBox, ref boolIsBoxTransform, true);

                // A missing box frame, curve list or face list leaves the column unrecognised.
                if (transformBox != null && miscObj.Count != 0 && listFace.Count != 0)
                {
                    // With boolIsBoxTransform set the box is measured without transformBox;
                    // otherwise it is measured relative to it.
                    if (boolIsBoxTransform == true)
                    {
                        m_Box = GetBox(listFace);
                    }
                    else
                    {
                        m_Box = GetBox(listFace, transformBox);
                    }

                    if (m_typeCurveObj == REXCurveType.IS_ARC)
                    {
                        Autodesk.Revit.DB.Arc arc = GetArc(miscObj);

                        // Arc columns take index 2 of the solid sections as their base section.
                        Autodesk.Revit.DB.XYZArray ptsArr = GetSectionForArc(listFace, arc, transformBox, boolIsBoxTransform);

                        if (ptsArr.Size > 2 && CreateGeomSection(ptsArr, REXSectionTypeCut.BASE))
                        {
                            // RefineLine must come before CalcTransFormObj, which reads the start
                            // point it sets.
                            RefineLine(miscObj, m_Box, ptsArr, transformBox);

                            m_transform = CalcTransFormObj(transformBox);

                            // The box goes from the transformBox frame through global coordinates
                            // into m_transform.
                            m_Box = TransfomArray(m_Box, transformBox, m_transform);

                            m_EndPoint = TransfomPoint(m_EndPoint, m_transform);
                            m_StartPoint = TransfomPoint(m_StartPoint, m_transform);

                            REXElementArc elemArc = new REXElementArc(this);
                            elemArc.rvtCenterPoint = TransfomPoint(arc.Center, m_transform);
                            elemArc.radius = arc.Radius;
                            elemArc.Length = arc.Length;
                            elemArc.sideOrient = GetOrientSetionArc(arc);
                            return elemArc;
                        }
                    }
                    else
                    {
                        // Straight and other columns take index 0 of the solid sections.
                        XYZArray ptsArr = GetSectionForSolid(listFace, m_Box, transformBox, boolIsBoxTransform);

                        if (ptsArr.Size > 2 && CreateGeomSection(ptsArr, REXSectionTypeCut.BASE))
                        {
                            RefineLine(miscObj, m_Box, ptsArr, transformBox);
                            // GetShape branches on sectionBase.type and changes ptsArr in place.
                            m_faces = GetShape(listFace, m_Box, ptsArr, transformBox, boolIsBoxTransform);

                            m_transform = CalcTransFormObj(transformBox);

                            m_Box = TransfomArray(m_Box, transformBox, m_transform);

                            m_EndPoint = TransfomPoint(m_EndPoint, m_transform);
                            m_StartPoint = TransfomPoint(m_StartPoint, m_transform);

                            if (m_typeCurveObj == REXCurveType.IS_LINE)
                            {
                                return new REXElementLine(this);
                            }
                            return this;
                        }
                    }
                }
            }
            return null;
        }

        REXElement GetElemColumn(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                TransformRvt transformBox = null;
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();
                List<Autodesk.Revit.DB.Curve> miscObj = new List<Autodesk.Revit.DB.Curve>();

                m_typeCurveObj = GetGeomElement(geomElem, miscObj, listFace, ref transformBox, ref boolIsBoxTransform, true);

                if (transformBox != null && miscObj.Count != 0 && listFace.Count != 0)
                {
                    // The base section comes from the analytical profile rather than the solid;
                    // fewer than three points leaves the column unrecognised.
                    XYZArray arrBase = GetSectionFromModel(sweptProfile);

                    if (arrBase.Size > 2)
                    {
                        if (boolIsBoxTransform == true)
                        {
                            m_Box = GetBox(listFace);
                        }
                        else
                        {
                            m_Box = GetBox(listFace, transformBox);
                        }

                        if (CreateGeomSection(arrBase, REXSectionTypeCut.BASE))
                        {
                            RefineLine(miscObj, m_Box, arrBase, transformBox);
                            m_faces = GetShape(listFace, m_Box, arrBase, transformBox, boolIsBoxTransform);

                            m_transform = CalcTransFormObj(transformBox);

                            m_Box = TransfomArray(m_Box, transformBox, m_transform);

                            m_EndPoint = TransfomPoint(m_EndPoint, m_transform);
                            m_StartPoint = TransfomPoint(m_StartPoint, m_transform);

                            // Curve type is checked only after the frame is settled, so arc, line
                            // and other columns share the same section and frame work.
                            if (m_typeCurveObj == REXCurveType.IS_ARC)
                            {
                                Autodesk.Revit.DB.Arc arc = GetArc(miscObj);
                                REXElementArc elemArc = new REXElementArc(this);
                                elemArc.rvtCenterPoint = TransfomPoint(arc.Center, m_transform);
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                            if (m_typeCurveObj == REXCurveType.IS_LINE)
                            {
                                return new REXElementLine(this);
                            }
                            return this;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns an empty array when the profile object holds no profile, which the caller's size
        /// check then rejects.
        /// </summary>
        XYZArray GetSectionFromModel(Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile)
        {
            Autodesk.Revit.DB.Profile fSectBase = sweptProfile.GetSweptProfile();
            if (fSectBase != null)
            {
                return GetSectionForProfile(fSectBase);
            }
            return new XYZArray();
        }

        /// <summary>
        /// Index 2 of the solid sections, or an empty array if fewer than three were produced.
        /// </summary>
        XYZArray GetSectionForArc(List<Autodesk.Revit.DB.Face[]> listFace, Autodesk.Revit.DB.Arc arc, TransformRvt transform, bool boolIsBoxTransform)
        {
            List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, arc, transform, boolIsBoxTransform);
            if (arrSectLS.Count >= 3)
            {
                return arrSectLS[2];
            }

            return new XYZArray();
        }

        /// <summary>
        /// Index 0 of the solid sections, with the same empty fallback.
        /// </summary>
        XYZArray GetSectionForSolid(List<Autodesk.Revit.DB.Face[]> listFace, XYZArray arrBox, TransformRvt transform, bool boolIsBoxTransform)
        {
            List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, arrBox, transform, boolIsBoxTransform);
            if (arrSectLS.Count >= 3)
            {
                return arrSectLS[0];
            }

            return new XYZArray();
        }

        /// <summary>
        /// Rectangular sections go straight to GetPatternFaces. For other shapes the outline is
        /// reoriented and restarted at a vertex matching a bounding-box corner chosen below. Then
        /// one pattern face is searched per edge with an in-plane normal, and one per box point
        /// with normal +Z. Any exception ends the search and returns the faces found so far.
        /// </summary>
        List<PatternFace> GetShape(List<Face[]> listFace, XYZArray arrBox, XYZArray arrSect, TransformRvt transform, bool boolIsBoxTransform)
        {
            if (sectionBase.type == REXSectionType.RECTANGLE)
            {
                return GetPatternFaces(listFace, arrBox, arrSect, transform, boolIsBoxTransform);
            }

            List<PatternFace> listPatternFace = new List<PatternFace>();
            List<XYZArray> listRes3d;
            XYZ ptNormal = new XYZ(0.0, 0.0, 1.0);

            try
            {
                // ptsArr is the caller's array itself, so removing the closing point and reversing
                // also change the caller's section.
                XYZArray ptsArr = arrSect;

                if (REXGeomUtility.CheckTheSamePoint(ptsArr[ptsArr.Count - 1], ptsArr[0]))
                {
                    // A closing point equal to the first is removed so each vertex appears once.
                    ptsArr.RemoveAt(ptsArr.Count - 1);
                }
                bool boolOrient = REXGeomUtility.OrientSection(ptsArr);
                if (boolOrient == false)
                {
                    // Reversing from index 1 keeps the first vertex in place while flipping the
                    // winding.
                    ptsArr.Reverse(1, ptsArr.Count - 1);
                }

                XYZArray listTwoPt = REXGeomUtility.GetBoundaryBox(ptsArr);

                XYZArray arr4Pts1 = new XYZArray();
                // The four corners of the outline's bounding box, in the order (minX,minY),
                // (minX,maxY), (maxX,maxY), (maxX,minY).
                arr4Pts1.Add(new XYZ(listTwoPt[0].X, listTwoPt[0].Y, listTwoPt[0].Z));
                arr4Pts1.Add(new XYZ(listTwoPt[0].X, listTwoPt[1].Y, listTwoPt[0].Z));
                arr4Pts1.Add(new XYZ(listTwoPt[1].X, listTwoPt[1].Y, listTwoPt[0].Z));
                arr4Pts1.Add(new XYZ(listTwoPt[1].X, listTwoPt[0].Y, listTwoPt[0].Z));

                /* Find points not insite Section polyline */
                XYZArray arrPts1 = new XYZArray();
                for (int i = 0; i < arr4Pts1.Count; i++)
                {
                    bool boolCheckInsite = REXGeomUtility.InsideObjectXY(ptsArr, arr4Pts1[i]);
                    if (boolCheckInsite == false)
                    {
                        int id2 = i;
                        // Stepping twice with wrap-around picks the diagonally opposite corner: a
                        // corner at index 3 outside the outline adds the corner at index 1.
                        for (int j = 1; j <= 2; j++)
                        {
                            ++id2;
                            if (id2 == arr4Pts1.Count)
                            {
                                id2 = 0;
                            }
                        }
                        arrPts1.Add(arr4Pts1[id2]);
                    }
                }
                // If every corner lies inside the outline, corner 0 is used.
                if (arrPts1.Count == 0)
                {
                    arrPts1.Add(arr4Pts1[0]);
                }
                /* Find index point polyline for start new polyline */
                List<int> lstIndx1 = new List<int>();
                // Collects every outline index whose vertex coincides with one of the chosen
                // corners, in outline order.
                for (int i = 0; i < ptsArr.Count; i++)
                {
                    for (int j = 0; j < arrPts1.Count; j++)
                    {
                        if (REXGeomUtility.CheckTheSamePoint(arrPts1[j], ptsArr[i]))
                        {
                            lstIndx1.Add(i);
                        }
                    }
                }
                int resIndx = lstIndx1.Count > 0 ? lstIndx1[0] : 0;
                // With two hits, indices more than one apart give the smaller as the start, and
                // adjacent indices give the larger. Hits at 0 and 5 start at 0; hits at 2 and 3
                // start at 3. With no hit the start is 0.
                if (lstIndx1.Count > 1)
                {
                    if (Math.Abs(lstIndx1[0] - lstIndx1[1]) > 1)
                    {
                        resIndx = Math.Min(lstIndx1[0], lstIndx1[1]);
                    }
                    else
                    {
                        resIndx = Math.Max(lstIndx1[0], lstIndx1[1]);
                    }
                }

                XYZArray otherPts = new XYZArray();
                // Rotates the outline so it begins at resIndx, then closes it by repeating the
                // first point.
                for (int i = 0; i < ptsArr.Count; i++)
                {
                    int currIndx = i + resIndx;
                    if (currIndx >= ptsArr.Count)
                    {
                        currIndx = currIndx - ptsArr.Count;
                    }
                    otherPts.Add(ptsArr[currIndx]);
                }

                if (otherPts.Count > 0)
                {
                    otherPts.Add(otherPts[0]);
                }

                int indx = 0;
                for (int i = 0; i < otherPts.Count - 1; i++)
                {
                    double[] dArr = REXGeomUtilityBase.SubXYZ(otherPts.get_Item(i + 1).ToDouble(), otherPts.get_Item(i).ToDouble());
                    XYZ pt1 = REXGeomUtilityBase.UnitVector(dArr).ToXYZ();
                    // The edge direction crossed with +Z gives its in-plane normal with signs
                    // dropped: an edge along +X gives (0,-1,0), which is stored as (0,1,0).
                    XYZ orient = REXGeomUtility.CrossProduct(pt1, ptNormal);
                    orient = new XYZ(Math.Abs(orient.X), Math.Abs(orient.Y), Math.Abs(orient.Z));
                    XYZ ptCurr = otherPts.get_Item(i);

                    // indx keeps counting across edges and then box points, so face types are
                    // assigned over that single sequence.
                    REXFaceType typeFace = GetFaceType(sectionBase.type, indx);
                    indx++;

                    Autodesk.Revit.DB.Face resFace = SearchFaceList(listFace, ptCurr, orient, transform, boolIsBoxTransform, out listRes3d, true);

                    if (resFace != null)
                    {
                        PatternFace pattFace = new PatternFace(ptCurr, orient, resFace, typeFace, transform, listRes3d);
                        listPatternFace.Add(pattFace);
                    }
                }

                // Box points are matched with normal +Z and the last search argument false.
                for (int j = 0; j < arrBox.Size; j++)
                {
                    XYZ orient = ptNormal;
                    XYZ ptCurr = arrBox.get_Item(j);

                    REXFaceType typeFace = GetFaceType(sectionBase.type, indx);
                    indx++;

                    Autodesk.Revit.DB.Face resFace = SearchFaceList(listFace, ptCurr, orient, transform, boolIsBoxTransform, out listRes3d, false);

                    if (resFace != null)
                    {
                        PatternFace pattFace = new PatternFace(ptCurr, orient, resFace, typeFace, transform, listRes3d);
                        listPatternFace.Add(pattFace);
                    }
                }
            }
            catch (Exception)
            {
            }

            return listPatternFace;
        }

        /// <summary>
        /// Points relative to transofmBox go to global coordinates and then into transformObj's
        /// frame.
        /// </summary>
        XYZArray TransfomArray(XYZArray arrBox, TransformRvt transofmBox, TransformRvt transformObj)
        {
            XYZArray arrPointATR = REXGeomUtility.TransformManyPt2Global(arrBox, transofmBox);

            arrPointATR = REXGeomUtility.TransformManyPt2Local(arrPointATR, transformObj);

            return arrPointATR;
        }

        XYZ TransfomPoint(XYZ pt, TransformRvt transform)
        {
            return REXGeomUtility.TransformSinglePt2Local(pt, transform);
        }

        /// <summary>
        /// The axis runs from the first curve's start to the last curve's end. If the end is
        /// higher, the vector points from start to end; otherwise a slanted column swaps its ends,
        /// a vertical one keeps them, and the vector is pt1 minus pt2. A non-slanted column with a
        /// two-point box is then rebuilt from the box bottom by the box height: pt1 (1,1,5), pt2
        /// (1,1,0) and box Z 0..4 give start (1,1,0) and end (1,1,4).
        /// </summary>
        void RefineLine(List<Autodesk.Revit.DB.Curve> listCurve, XYZArray arrBox, XYZArray arrSect, TransformRvt transform)
        {
            XYZ vect;
            XYZ pt1 = listCurve[0].get_EndPoint(0).Copy();
            XYZ pt2 = listCurve[listCurve.Count - 1].get_EndPoint(1).Copy();

            if (pt2.Z > pt1.Z)
            {
                vect = REXGeomUtility.SubXYZ(pt2, pt1);
            }
            else
            {
                if (m_boolStructType)
                {
                    XYZ ptTemp = pt1;
                    pt1 = pt2;
                    pt2 = ptTemp;
                }
                vect = REXGeomUtility.SubXYZ(pt1, pt2);
            }

            if (!m_boolStructType && arrBox.Size == 2)
            {
                double height = arrBox.get_Item(1).Z - arrBox.get_Item(0).Z;
                pt1 = new XYZ(pt1.X, pt1.Y, arrBox.get_Item(0).Z);
                pt2 = REXGeomUtility.MultiplyVector(REXGeomUtility.UnitVector(vect), height);
                pt2 = REXGeomUtility.AddXYZ(pt1, pt2);
            }

            m_StartPoint = pt1;
            m_EndPoint = pt2;
        }

        /// <summary>
        /// Copies trBase's bases. A non-slanted column moves the origin to the start point's Z,
        /// while a slanted one keeps trBase's origin.
        /// </summary>
        TransformRvt CalcTransFormObj(TransformRvt trBase)
        {
            XYZ ptStart = m_StartPoint;
            TransformRvt trRes = new TransformRvt(trBase);
            trRes.BasisX = trBase.BasisX;
            trRes.BasisY = trBase.BasisY;
            trRes.BasisZ = trBase.BasisZ;
            if (!m_boolStructType)
            {
                trRes.Origin = new XYZ(trBase.Origin.X,
                                       trBase.Origin.Y,
                                       ptStart.Z);
            }
            return trRes;
        }
    }
}
