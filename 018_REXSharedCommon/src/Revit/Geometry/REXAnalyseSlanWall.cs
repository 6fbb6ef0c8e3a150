/*
 * Describes a wall as a REXElement with base, top, width and along sections, start and end points
 * and a bounding box, all in a local frame. A Wall is analysed only when it has an analytical
 * model. Its location curve, or failing that the curves collected from its geometry, fixes the
 * frame, and a straight location line forces line classification. Arc walls get sections cut along
 * the arc and end as a REXElementArc; other walls get sections from the solid or from the box,
 * depending on AnalizeInstance. Both branches tidy sections in a fixed order: base and top become
 * their bounding rectangles, the width section is built if empty, and the along section is derived
 * from base and width.
 */
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    class REXAnalyseSlanWall:REXElement
    {
        public REXAnalyseSlanWall(Autodesk.Revit.DB.Element familyInst, Autodesk.Revit.UI.ExternalCommandData CommandData)
            : base(familyInst, CommandData)
        {
            m_typeElement = REXElementType.WALL;
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Wall fam_ist, REXAnalizeType AnalizeType, bool AnalizeInstance)
        {
            m_anlizeType = AnalizeType;

            // Without an analytical model the wall is not analysed and null is returned.
            Autodesk.Revit.DB.Structure.AnalyticalModel anal = fam_ist.GetAnalyticalModel();
            if (anal != null)
            {
                return GetElemWallCount(opt, fam_ist, anal, AnalizeInstance);
            }

            return null;
        }

        /// <summary>
        /// Wall-category family instances skip the analytical model and use geometry only.
        /// </summary>
        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.FamilyInstance fam_ist, REXAnalizeType AnalizeType)
        {
            m_anlizeType = AnalizeType;

            return GetElemWallCount(opt);
        }

        #region Wall found

        REXElement GetElemWallCount(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Wall elemInst, Autodesk.Revit.DB.Structure.AnalyticalModel anal, bool AnalizeInstance)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                List<Autodesk.Revit.DB.Curve> miscObj = new List<Autodesk.Revit.DB.Curve>();
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();

                // GetGeomElement fills the curve and face lists and reports how the curves
                // classify; AnalizeInstance is passed through to it.
                m_typeCurveObj = GetGeomElement(geomElem, miscObj, listFace, AnalizeInstance);

                // Both lists must be non-empty: curves fix the frame, faces give the box and the
                // sections.
                if (miscObj.Count != 0 && listFace.Count != 0)
                {
                    Autodesk.Revit.DB.LocationCurve lc = elemInst.Location as Autodesk.Revit.DB.LocationCurve;
                    if (lc != null)
                    {
                        // The location curve, when the wall has one, sets the frame; otherwise the
                        // frame comes from the geometry curves.
                        m_transform = CreateTransformFromCurve(lc.Curve);
                    }
                    else
                    {
                        m_transform = CreateTransformFromCurves(miscObj);
                    }

                    // lc is null when the fallback transform was used, so no line is taken from it.
                    Autodesk.Revit.DB.Line GeomCurve = (lc != null) ? lc.Curve as Autodesk.Revit.DB.Line : null;
                    // A straight location line overrides whatever GetGeomElement reported, so such
                    // a wall never takes the arc branch.
                    if (GeomCurve != null)
                    {
                        m_typeCurveObj = REXCurveType.IS_LINE;
                    }

                    if (m_typeCurveObj == REXCurveType.IS_ARC)
                    {
                        if (boolIsBoxTransform == true)
                        {
                            m_Box = GetBox(listFace);
                        }
                        else
                        {
                            m_Box = GetBox(listFace, m_transform);
                        }

                        Autodesk.Revit.DB.Arc arc = GetArc(miscObj);

                        // RefineArc reads m_Box to place the arc ends at mid-height, so the box
                        // must be set first; it overwrites the start and end points.
                        RefineArc(m_Box, arc, m_transform);

                        // The list is read as 0 base, 1 top, 2 width, 3 along; fewer than four
                        // entries leaves the wall unrecognised.
                        List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, arc, m_transform, boolIsBoxTransform);
                        if (arrSectLS.Count >= 4)
                        {
                            arrSectLS[0] = RefineSection_10_2017(arrSectLS[0]);
                            arrSectLS[1] = RefineSection_10_2017(arrSectLS[1]);

                            // An empty width section is rebuilt from the base and top extents,
                            // because GetSectionAxisBasis on the next line needs it.
                            if(arrSectLS[2].Size == 0)
                            {
                                arrSectLS[2] = GetSectionAlongByBaseAndTop(arrSectLS[0], arrSectLS[1]);
                            }
                            // The along section is always rebuilt, replacing whatever the solid
                            // produced at index 3.
                            arrSectLS[3] = GetSectionAxisBasis(arrSectLS[0], arrSectLS[2]);

                            // All four sections must be created; the && chain stops at the first
                            // failure and the method falls through to null.
                            if (CreateGeomSection(arrSectLS[0], REXSectionTypeCut.BASE) && CreateGeomSection(arrSectLS[1], REXSectionTypeCut.TOP) &&
                                CreateGeomSection(arrSectLS[2], REXSectionTypeCut.WIDTH) &&
                                CreateGeomSection(arrSectLS[3], REXSectionTypeCut.ALONG))
                            {
                                // The along face frame goes through ReplaceTransformAixsX; the
                                // width face frame goes through ReplaceTransformAixsZ and then
                                // ReplaceTransformAixsX.
                                m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);

                                // Base and top section origins are moved to the box's bottom and
                                // top heights; item 0 of m_Box is read as the lower corner and
                                // item 1 as the upper.
                                SetSectionOriginZ(m_sectionBase, m_Box.get_Item(0));
                                SetSectionOriginZ(m_sectionTop, m_Box.get_Item(1));

                                REXElementArc elemArc = new REXElementArc(this);
                                // The centre is taken into the frame and flattened to Z = 0;
                                // radius and length are copied as they are.
                                XYZ ptCenter = REXGeomUtility.TransformSinglePt2Local(arc.Center, m_transform);
                                ptCenter = new XYZ(ptCenter.X, ptCenter.Y, 0.0);
                                elemArc.rvtCenterPoint = ptCenter;
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                        }
                    }
                    else
                    {
                        // The frame is refined from the solid's faces, starting from the
                        // curve-based frame, and the box is measured in the refined frame.
                        m_transform = CreateTransformFromSolid(listFace, m_transform);
                        if (boolIsBoxTransform == true)
                        {
                            m_Box = GetBox(listFace);
                        }
                        else
                        {
                            m_Box = GetBox(listFace, m_transform);
                        }

                        m_faces = GetPatternFaces(listFace, m_Box, null, m_transform, boolIsBoxTransform);

                        // Runs after the box exists, putting the wall axis through the middle of
                        // the box.
                        CalcStartEndPointsLine(m_Box);

                        List<XYZArray> arrSectLS;
                        // With AnalizeInstance the sections are cut from the real solid; without
                        // it they come from the box corners alone.
                        if (AnalizeInstance)
                        {
                            arrSectLS = GetSectionListForSolid(listFace, m_Box, m_transform, boolIsBoxTransform);
                        }
                        else
                        {
                            arrSectLS = GetSectionListForBox(m_Box);
                        }
                        if (arrSectLS.Count >= 4)
                        {
                            arrSectLS[0] = RefineSection_10_2017(arrSectLS[0]);
                            arrSectLS[1] = RefineSection_10_2017(arrSectLS[1]);

                            if (arrSectLS[2].Size == 0)
                            {
                                arrSectLS[2] = GetSectionAlongByBaseAndTop(arrSectLS[0], arrSectLS[1]);
                            }
                            arrSectLS[3] = GetSectionAxisBasis(arrSectLS[0], arrSectLS[2]);

                            if (CreateGeomSection(arrSectLS[0], REXSectionTypeCut.BASE) && CreateGeomSection(arrSectLS[1], REXSectionTypeCut.TOP) &&
                                CreateGeomSection(arrSectLS[2], REXSectionTypeCut.WIDTH) &&
                                CreateGeomSection(arrSectLS[3], REXSectionTypeCut.ALONG))
                            {
                                m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);

                                SetSectionOriginZ(m_sectionBase, m_Box.get_Item(0));
                                SetSectionOriginZ(m_sectionTop, m_Box.get_Item(1));

                                // Only straight walls come back as REXElementLine; any other curve
                                // type returns this analyser itself as the element.
                                if (m_typeCurveObj == REXCurveType.IS_LINE)
                                {
                                    return new REXElementLine(this);
                                }
                                return this;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// The axis runs along local X at the box's mid Y and mid Z: a box from (0,0,0) to
        /// (5,0.3,3) gives start (0,0.15,1.5) and end (5,0.15,1.5).
        /// </summary>
        void CalcStartEndPointsLine(XYZArray boxAnaliz)
        {
            XYZ pt1 = boxAnaliz.get_Item(0).Copy();
            XYZ pt2 = boxAnaliz.get_Item(1).Copy();

            pt1 = new XYZ(pt1.X, pt1.Y + (pt2.Y - pt1.Y) * 0.5, pt1.Z + (pt2.Z - pt1.Z) * 0.5);
            // pt2 copies pt1's already adjusted Y and Z, so both ends share them.
            pt2 = new XYZ(pt2.X, pt1.Y, pt1.Z);

            m_StartPoint = pt1;
            m_EndPoint = pt2;
        }

        /// <summary>
        /// Null sections are skipped; the origin keeps its X and Y and takes the given point's Z.
        /// </summary>
        void SetSectionOriginZ(ParamSection section, XYZ ptBottom)
        {
            if (section != null)
            {
                section.transformFace.Origin = new XYZ(section.transformFace.Origin.X,
                                                     section.transformFace.Origin.Y,
                                                     ptBottom.Z);
            }
        }

        /// <summary>
        /// Works on the array it is given: the array is cleared and refilled, so the caller's array
        /// changes too. Points (1,2), (3,5) and (2,3) give the closed rectangle (1,2), (1,5),
        /// (3,5), (3,2), (1,2). An empty array comes back unchanged.
        /// </summary>
        XYZArray RefineSection_10_2017(XYZArray arrPts)
        {
            if (arrPts.Size > 0)
            {
                XYZArray ptBoxV = REXGeomUtility.GetBoundaryBox(arrPts);

                arrPts.Clear();

                XYZ pt1ext = new XYZ(ptBoxV[0].X, ptBoxV[1].Y, 0.0);
                XYZ pt2ext = new XYZ(ptBoxV[1].X, ptBoxV[0].Y, 0.0);

                arrPts.Append(ptBoxV[0]);
                arrPts.Append(pt1ext);
                arrPts.Append(ptBoxV[1]);
                arrPts.Append(pt2ext);
                arrPts.Append(ptBoxV[0]);
            }

            return arrPts;
        }

        /// <summary>
        /// Takes the X extent from base points 0 and 2, which after RefineSection_10_2017 are
        /// opposite corners, and the Y extent from the width section's bounding box. Base X 0..5
        /// and width Y 0..3 give (0,0), (0,3), (5,3), (5,0), (0,0). Either input empty yields an
        /// empty array.
        /// </summary>
        XYZArray GetSectionAxisBasis(XYZArray arrBase, XYZArray arrWidth)
        {
            XYZArray arrPts = new XYZArray();
            if (arrBase.Size > 0 && arrWidth.Size > 0)
            {
                XYZArray fm = REXGeomUtility.GetBoundaryBox(arrWidth);

                arrPts.Append(new XYZ(arrBase.get_Item(0).X, fm.get_Item(0).Y, 0.0));
                arrPts.Append(new XYZ(arrBase.get_Item(0).X, fm.get_Item(1).Y, 0.0));
                arrPts.Append(new XYZ(arrBase.get_Item(2).X, fm.get_Item(1).Y, 0.0));
                arrPts.Append(new XYZ(arrBase.get_Item(2).X, fm.get_Item(0).Y, 0.0));
                arrPts.Append(new XYZ(arrBase.get_Item(0).X, fm.get_Item(0).Y, 0.0));
            }
            return arrPts;
        }

        /// <summary>
        /// Builds the width outline from the Y ranges of base and top and the box's Z range, with Y
        /// mapped to X and Z to Y. Base Y 0..0.3, top Y 0..0.2 and box Z 0..3 give (0,0), (0.3,0),
        /// (0.2,3), (0,3), (0,0). It reads m_Box, so it must run after the box is set.
        /// </summary>
        XYZArray GetSectionAlongByBaseAndTop(XYZArray arrBase, XYZArray arrTop)
        {
            XYZArray arrPts = new XYZArray();
            if (arrBase.Size > 0 && arrTop.Size > 0)
            {
                XYZArray fm1 = REXGeomUtility.GetBoundaryBox(arrBase);
                XYZArray fm2 = REXGeomUtility.GetBoundaryBox(arrTop);

                arrPts.Append(new XYZ(fm1.get_Item(0).Y, m_Box.get_Item(0).Z, 0.0));
                arrPts.Append(new XYZ(fm1.get_Item(1).Y, m_Box.get_Item(0).Z, 0.0));
                arrPts.Append(new XYZ(fm2.get_Item(1).Y, m_Box.get_Item(1).Z, 0.0));
                arrPts.Append(new XYZ(fm2.get_Item(0).Y, m_Box.get_Item(1).Z, 0.0));
                arrPts.Append(new XYZ(fm1.get_Item(0).Y, m_Box.get_Item(0).Z, 0.0));
            }

            return arrPts;
        }

        /// <summary>
        /// Moves both arc ends into the frame and gives both the box's mid-height: a box with Z
        /// 0..3 puts each end at Z 1.5.
        /// </summary>
        void RefineArc(XYZArray box, Autodesk.Revit.DB.Arc arcGeo, TransformRvt transform)
        {
            XYZ pt1 = REXGeomUtility.TransformSinglePt2Local(arcGeo.get_EndPoint(0), transform);
            XYZ pt2 = REXGeomUtility.TransformSinglePt2Local(arcGeo.get_EndPoint(1), transform);

            pt1 = new XYZ(pt1.X, pt1.Y, box.get_Item(0).Z);
            pt2 = new XYZ(pt2.X, pt2.Y, box.get_Item(1).Z);

            pt1 = new XYZ(pt1.X, pt1.Y, pt1.Z + (pt2.Z - pt1.Z) * 0.5);
            pt2 = new XYZ(pt2.X, pt2.Y, pt1.Z);

            m_StartPoint = pt1;
            m_EndPoint = pt2;
        }

        #endregion

        #region Just Wall

        /// <summary>
        /// Geometry-only variant for wall family instances: there is no analytical model or
        /// location curve, the frame always comes from the collected curves, and sections come from
        /// the box.
        /// </summary>
        REXElement GetElemWallCount(Autodesk.Revit.DB.Options opt)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                List<Autodesk.Revit.DB.Curve> miscObj = new List<Autodesk.Revit.DB.Curve>();
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();

                m_typeCurveObj = GetGeomElement(geomElem, miscObj, listFace, true);

                // Proceeds only when both lists are filled and the curves classify as IS_OTHER.
                if (miscObj.Count != 0 && listFace.Count != 0 && m_typeCurveObj == REXCurveType.IS_OTHER)
                {
                    m_transform = CreateTransformFromCurves(miscObj);

                    if (m_typeCurveObj == REXCurveType.IS_ARC)
                    {
                        m_Box = GetBox(listFace, m_transform);

                        Autodesk.Revit.DB.Arc arc = GetArc(miscObj);

                        RefineArc(m_Box, arc, m_transform);

                        List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, arc, m_transform, boolIsBoxTransform);
                        if (arrSectLS.Count >= 3)
                        {
                            arrSectLS[0] = RefineSection_10_2017(arrSectLS[0]);
                            arrSectLS[1] = RefineSection_10_2017(arrSectLS[1]);

                            if (arrSectLS[2].Size == 0)
                            {
                                arrSectLS[2] = GetSectionAlongByBaseAndTop(arrSectLS[0], arrSectLS[1]);
                            }
                            arrSectLS[3] = GetSectionAxisBasis(arrSectLS[0], arrSectLS[2]);

                            if (CreateGeomSection(arrSectLS[0], REXSectionTypeCut.BASE) && CreateGeomSection(arrSectLS[1], REXSectionTypeCut.TOP) &&
                                CreateGeomSection(arrSectLS[2], REXSectionTypeCut.WIDTH) &&
                                CreateGeomSection(arrSectLS[3], REXSectionTypeCut.ALONG))
                            {
                                m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);

                                SetSectionOriginZ(m_sectionBase, m_Box.get_Item(0));
                                SetSectionOriginZ(m_sectionTop, m_Box.get_Item(1));

                                REXElementArc elemArc = new REXElementArc(this);
                                XYZ ptCenter = REXGeomUtility.TransformSinglePt2Local(arc.Center, m_transform);
                                ptCenter = new XYZ(ptCenter.X, ptCenter.Y, 0.0);
                                elemArc.rvtCenterPoint = ptCenter;
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                        }
                    }
                    else
                    {
                        // Same frame refinement as the Wall path, with the box always measured in
                        // the refined frame.
                        m_transform = CreateTransformFromSolid(listFace, m_transform);

                        m_Box = GetBox(listFace, m_transform);

                        CalcStartEndPointsLine(m_Box);

                        // Sections here are always built from the box, whatever analysis type the
                        // caller chose.
                        List<XYZArray> arrSectLS = GetSectionListForBox(m_Box);
                        if (arrSectLS.Count >= 4)
                        {
                            arrSectLS[0] = RefineSection_10_2017(arrSectLS[0]);
                            arrSectLS[1] = RefineSection_10_2017(arrSectLS[1]);

                            if (arrSectLS[2].Size == 0)
                            {
                                arrSectLS[2] = GetSectionAlongByBaseAndTop(arrSectLS[0], arrSectLS[1]);
                            }
                            arrSectLS[3] = GetSectionAxisBasis(arrSectLS[0], arrSectLS[2]);

                            if (CreateGeomSection(arrSectLS[0], REXSectionTypeCut.BASE) && CreateGeomSection(arrSectLS[1], REXSectionTypeCut.TOP) &&
                                CreateGeomSection(arrSectLS[2], REXSectionTypeCut.WIDTH) &&
                                CreateGeomSection(arrSectLS[3], REXSectionTypeCut.ALONG))
                            {
                                m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                                m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);

                                SetSectionOriginZ(m_sectionBase, m_Box.get_Item(0));
                                SetSectionOriginZ(m_sectionTop, m_Box.get_Item(1));

                                if (m_typeCurveObj == REXCurveType.IS_LINE)
                                {
                                    return new REXElementLine(this);
                                }

                                return this;
                            }
                        }
                    }
                }
            }
            return null;
        }

        #endregion

    }
}
