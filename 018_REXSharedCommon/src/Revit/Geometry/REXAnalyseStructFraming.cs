/*
 * Describes a structural beam from its geometry or from the analytical swept profile. Each path
 * builds the base section and then sets start and end with RefineLine or RefineLineFromModel. It
 * then derives the element frame from the start point with CalcTransFormObj, re-axes the base
 * section's face frame, and moves box and end points into that frame. That order matters because
 * CalcTransFormObj reads the start point. Arc sections are recentred on their bounding box, and
 * five-point sections may be replaced by a rectangle from the type's b and h parameters. Arc beams
 * become a REXElementArc, straight ones a REXElementLine, and others return this analyser.
 */
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Structure;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    class REXAnalyseStructFraming: REXElement
    {
        public REXAnalyseStructFraming(Autodesk.Revit.DB.Element familyInst, Autodesk.Revit.UI.ExternalCommandData CommandData)
            : base(familyInst, CommandData)
        {
            m_typeElement = REXElementType.BEAM;
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.FamilyInstance fam_ist, REXAnalizeType AnalizeType)
        {
            return GetElem(opt, fam_ist, AnalizeType, false);
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.FamilyInstance fam_ist, REXAnalizeType AnalizeType, bool IgnoreAnalModel)
        {
            m_anlizeType = AnalizeType;

            // A failure reading the swept profile is swallowed and counts as no profile.
            Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile = null;
            Autodesk.Revit.DB.Structure.AnalyticalModel anal = fam_ist.GetAnalyticalModel();
            try
            {
                if (anal != null) { sweptProfile = anal.GetSweptProfile(); }
            }
            catch { }

            // IgnoreAnalModel forces the geometry-only path; this is the path used for the second
            // attempt in REXAnalyseElement.
            if (sweptProfile == null || IgnoreAnalModel)
            {
                return GetElemBeam(opt);
            }
            else if (sweptProfile != null)
            {
                return GetElemBeam(opt, sweptProfile);
            }
            return null;
        }

        REXElement GetElemBeam(Autodesk.Revit.DB.Options opt)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                TransformRvt transformBox = null;
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();
                List<Autodesk.Revit.DB.Curve> miscObj = new List<Autodesk.Revit.DB.Curve>();

                m_typeCurveObj = GetGeomElement(geomElem, miscObj, listFace, ref transformBox, ref boolIsBoxTransform, true);

                if (boolIsBoxTransform == true)
                {
                    m_Box = GetBox(listFace);
                }
                else
                {
                    m_Box = GetBox(listFace, transformBox);
                }

                // Faces, curves and a box frame are all required for a result.
                if (transformBox != null && listFace.Count != 0 && miscObj.Count != 0)
                {
                    XYZArray ptsArr = new XYZArray();
                    
                    if(m_typeCurveObj == REXCurveType.IS_ARC)
                    {
                        Autodesk.Revit.DB.Arc arc = GetArc(miscObj);

                        // Arc beams use index 2 of the solid sections, recentred so its bounding
                        // box sits on the origin.
                        ptsArr = GetSectionForArc(listFace, arc, transformBox, boolIsBoxTransform);

                        if (ptsArr.Size > 2 && CreateGeomSection(ptsArr, REXSectionTypeCut.BASE))
                        {
                            // Even for arcs, start and end come from the first and last curves and
                            // are projected onto the frame's X axis.
                            RefineLine(miscObj, transformBox);

                            m_transform = CalcTransFormObj(transformBox);

                            // The base section's face frame goes through ReplaceTransformAixsZ and
                            // then ReplaceTransformAixsX.
                            m_sectionBase.transformFace = ReplaceTransformAixsZ(m_sectionBase.transformFace);
                            m_sectionBase.transformFace = ReplaceTransformAixsX(m_sectionBase.transformFace);

                            m_Box = TransfomArray(m_Box, transformBox, m_transform);

                            m_EndPoint = TransfomPoint(m_EndPoint, m_transform);
                            m_StartPoint = TransfomPoint(m_StartPoint, m_transform);

                            REXElementArc elemArc = new REXElementArc(this);
                            // Unlike the wall and footing arcs, the centre keeps its Z in the
                            // frame.
                            XYZ ptCenter = REXGeomUtility.TransformSinglePt2Local(arc.Center, m_transform);
                            elemArc.rvtCenterPoint = ptCenter;
                            elemArc.radius = arc.Radius;
                            elemArc.Length = arc.Length;
                            elemArc.sideOrient = GetOrientSetionArc(arc);
                            return elemArc;
                        }
                    }
                    else
                    {
                        // Other beams also take index 2 but pass it through RefineSection_09_2017
                        // with a zero start point, so a rebuilt rectangle is centred on the
                        // origin.
                        ptsArr = GetSectionForSolid(listFace, m_Box, transformBox, boolIsBoxTransform, opt);
                        if (ptsArr.Size > 2 && CreateGeomSection(ptsArr, REXSectionTypeCut.BASE))
                        {
                            RefineLine(miscObj, transformBox);
                            m_faces = GetPatternFaces(listFace, m_Box, null, transformBox, boolIsBoxTransform);

                            m_transform = CalcTransFormObj(transformBox);

                            m_sectionBase.transformFace = ReplaceTransformAixsZ(m_sectionBase.transformFace);
                            m_sectionBase.transformFace = ReplaceTransformAixsX(m_sectionBase.transformFace);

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

        REXElement GetElemBeam(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile)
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
                    if (boolIsBoxTransform == true)
                    {
                        m_Box = GetBox(listFace);
                    }
                    else
                    {
                        m_Box = GetBox(listFace, transformBox);
                    }

                    // The profile section is placed around the driving curve's start, taken into
                    // the box frame.
                    XYZArray ptsArr = GetSectionFromModel(sweptProfile, transformBox, opt);

                    if (ptsArr.Size > 2 && CreateGeomSection(ptsArr, REXSectionTypeCut.BASE))
                    {
                        // Ends come from the analytical driving curve rather than the geometry
                        // curves.
                        RefineLineFromModel(sweptProfile, transformBox);
                        m_faces = GetPatternFaces(listFace, m_Box, null, transformBox, boolIsBoxTransform);

                        // The frame origin takes its X and Z from the driving curve's start.
                        m_transform = CalcTransFormObj(transformBox, sweptProfile);

                        m_sectionBase.transformFace = ReplaceTransformAixsZ(m_sectionBase.transformFace);
                        m_sectionBase.transformFace = ReplaceTransformAixsX(m_sectionBase.transformFace);

                        m_Box = TransfomArray(m_Box, transformBox, m_transform);

                        m_EndPoint = TransfomPoint(m_EndPoint, m_transform);
                        m_StartPoint = TransfomPoint(m_StartPoint, m_transform);

                        // Curve type is checked only after the section and frame work, which all
                        // three outcomes share.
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
            return null;
        }

        /// <summary>
        /// Returns an empty array when the profile object holds no profile, which fails the
        /// caller's size check.
        /// </summary>
        XYZArray GetSectionFromModel(Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile, TransformRvt transformBox, Autodesk.Revit.DB.Options opt)
        {
            Autodesk.Revit.DB.Profile fSectBase = sweptProfile.GetSweptProfile();
            if (fSectBase != null)
            {
                XYZArray arrBase = GetSectionForProfile(fSectBase);
                Autodesk.Revit.DB.Curve dl = sweptProfile.GetDrivingCurve();
                XYZ ptStart = dl.get_EndPoint(0);
                ptStart = REXGeomUtility.TransformSinglePt2Local(ptStart, transformBox);
                return RefineSection_09_2017(arrBase, ptStart, opt);
            }
            return new XYZArray();
        }

        /// <summary>
        /// Index 2 of the solid sections, recentred; empty if fewer than three exist.
        /// </summary>
        XYZArray GetSectionForArc(List<Autodesk.Revit.DB.Face[]> listFace, Autodesk.Revit.DB.Arc arc, TransformRvt transform, bool boolIsBoxTransform)
        {
            List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, arc, transform, boolIsBoxTransform);
            if (arrSectLS.Count >= 3)
            {
                return RefineSection_10_2017(arrSectLS[2]);
            }
            return new XYZArray();
        }

        XYZArray GetSectionForSolid(List<Autodesk.Revit.DB.Face[]> listFace, XYZArray arrBox, TransformRvt transform, bool boolIsBoxTransform, Autodesk.Revit.DB.Options opt)
        {
            List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, arrBox, transform, boolIsBoxTransform);
            if (arrSectLS.Count >= 3)
            {
                return RefineSection_09_2017(arrSectLS[2], new XYZ(), opt);
            }
            return new XYZArray();
        }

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
        /// Projects both ends onto the frame's X axis: each end goes into the frame, loses its Y
        /// and Z, and comes back to global coordinates. A local end at (2, 0.3, -0.5) becomes (2,
        /// 0, 0).
        /// </summary>
        void RefineLine(List<Autodesk.Revit.DB.Curve> listCurve, TransformRvt transform)
        {
            XYZ pt1 = listCurve[0].get_EndPoint(0);
            XYZ pt2 = listCurve[listCurve.Count - 1].get_EndPoint(1);

            XYZ pt11 = REXGeomUtility.TransformSinglePt2Local(pt1, transform);
            XYZ pt22 = REXGeomUtility.TransformSinglePt2Local(pt2, transform);

            pt11 = new XYZ(pt11.X, 0.0, 0.0);
            pt22 = new XYZ(pt22.X, 0.0, 0.0);

            pt1 = pt11;
            pt2 = pt22;

            m_StartPoint = REXGeomUtility.TransformSinglePt2Global(pt1, transform);
            m_EndPoint = REXGeomUtility.TransformSinglePt2Global(pt2, transform);
        }

        /// <summary>
        /// Like RefineLine, but keeps local Z and drops only Y, so an end at local (2, 0.3, -0.5)
        /// becomes (2, 0, -0.5).
        /// </summary>
        void RefineLineFromModel(Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile, TransformRvt transform)
        {
            Autodesk.Revit.DB.Curve dl = sweptProfile.GetDrivingCurve();
            XYZ pt1 = dl.get_EndPoint(0);
            XYZ pt2 = dl.get_EndPoint(1);

            XYZ pt11 = REXGeomUtility.TransformSinglePt2Local(pt1, transform);
            XYZ pt22 = REXGeomUtility.TransformSinglePt2Local(pt2, transform);

            pt11 = new XYZ(pt11.X, 0.0, pt11.Z);
            pt22 = new XYZ(pt22.X, 0.0, pt22.Z);

            pt1 = pt11;
            pt2 = pt22;

            m_StartPoint = REXGeomUtility.TransformSinglePt2Global(pt1, transform);
            m_EndPoint = REXGeomUtility.TransformSinglePt2Global(pt2, transform);
        }

        /// <summary>
        /// Shifts every point so the bounding-box centre lands on the origin: a box from (1,2) to
        /// (3,6) has centre (2,4), and point (1,2) becomes (-1,-2). If the bounding box does not
        /// come back as two points, the result is empty.
        /// </summary>
        XYZArray RefineSection_10_2017(XYZArray arrPts)
        {
            Autodesk.Revit.DB.XYZArray arrRes = new Autodesk.Revit.DB.XYZArray();
            XYZArray arrPts2 = new XYZArray(REXGeomUtility.GetBoundaryBox(arrPts));
            if (arrPts2.Size == 2)
            {
                double dx = arrPts2[0].X + (arrPts2[1].X - arrPts2[0].X) * 0.5;
                double dy = arrPts2[0].Y + (arrPts2[1].Y - arrPts2[0].Y) * 0.5;

                for (int i = 0; i < arrPts.Size; i++)
                {
                    XYZ ptCurr = arrPts[i];
                    ptCurr = new XYZ(ptCurr.X - dx, ptCurr.Y - dy, ptCurr.Z);
                    AddPt(ptCurr, arrRes);
                }
            }
            return arrRes;
        }

        /// <summary>
        /// Only a five-point input, a closed four-sided outline, is rebuilt; other sizes are
        /// returned unchanged. The rectangle is centred on (ptStart.Y, -ptStart.Z) and sized by the
        /// type's b and h: b = 0.3, h = 0.5 and a zero start give (-0.15,-0.25), (-0.15,0.25),
        /// (0.15,0.25), (0.15,-0.25) and the first point again. When b or h reads as zero the input
        /// is returned; when the type element is not found the result is empty.
        /// </summary>
        XYZArray RefineSection_09_2017(XYZArray arrPts, XYZ ptStart, Autodesk.Revit.DB.Options opt)
        {
            XYZArray ptArrRes = new XYZArray();
            XYZ ptCenter = new XYZ(ptStart.Y, -ptStart.Z, 0.0);

            if (arrPts.Size == 5)
            {
                // Dimensions come from the element's type, looked up in the active document.
                Autodesk.Revit.DB.ElementId id = m_familyInst.GetTypeId();
                Autodesk.Revit.DB.Element elemType = m_CommandData.Application.ActiveUIDocument.Document.get_Element(id);
                if (elemType != null)
                {
                    double dimB = REXGeomUtility.GetParameterDbl(elemType, "b");
                    double dimH = REXGeomUtility.GetParameterDbl(elemType, "h");

                    if (dimB != 0.0 && dimH != 0.0)
                    {
                        XYZ ptcurr = new XYZ(ptCenter.X - dimB / 2.0, ptCenter.Y - dimH / 2.0, 0.0);
                        AddPt(ptcurr, ptArrRes);
                        ptcurr = new XYZ(ptCenter.X - dimB / 2.0, ptCenter.Y + dimH / 2.0, 0.0);
                        AddPt(ptcurr, ptArrRes);
                        ptcurr = new XYZ(ptCenter.X + dimB / 2.0, ptCenter.Y + dimH / 2.0, 0.0);
                        AddPt(ptcurr, ptArrRes);
                        ptcurr = new XYZ(ptCenter.X + dimB / 2.0, ptCenter.Y - dimH / 2.0, 0.0);
                        AddPt(ptcurr, ptArrRes);
                        ptcurr = new XYZ(ptCenter.X - dimB / 2.0, ptCenter.Y - dimH / 2.0, 0.0);
                        AddPt(ptcurr, ptArrRes, false);
                    }
                    else
                    {
                        return arrPts;
                    }
                }
            }
            else
            {
                return arrPts;
            }

            return ptArrRes;
        }

        /// <summary>
        /// The origin is the start point dropped onto the frame's local Z = 0 plane and returned in
        /// global coordinates; bases are copied from trBase. A start at local (4, 0.2, 1.5) gives
        /// an origin at local (4, 0.2, 0).
        /// </summary>
        TransformRvt CalcTransFormObj(TransformRvt trBase)
        {
            XYZ ptLocal = REXGeomUtility.TransformSinglePt2Local(m_StartPoint, trBase);
            ptLocal = new XYZ(ptLocal.X, ptLocal.Y, 0.0);
            XYZ ptOrigin = REXGeomUtility.TransformSinglePt2Global(ptLocal, trBase);

            TransformRvt trRes = new TransformRvt();
            trRes.BasisX = trBase.BasisX;
            trRes.BasisY = trBase.BasisY;
            trRes.BasisZ = trBase.BasisZ;
            trRes.Origin = ptOrigin;

            return trRes;
        }

        /// <summary>
        /// Same construction, then the origin's X and Z are replaced by the driving curve's start,
        /// keeping only the computed Y.
        /// </summary>
        TransformRvt CalcTransFormObj(TransformRvt trBase, Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile sweptProfile)
        {
            Autodesk.Revit.DB.Curve dl = sweptProfile.GetDrivingCurve();
            XYZ ptStart = dl.get_EndPoint(0);

            XYZ ptLocal = REXGeomUtility.TransformSinglePt2Local(m_StartPoint, trBase);
            ptLocal = new XYZ(ptLocal.X, ptLocal.Y, 0.0);
            XYZ ptOrigin = REXGeomUtility.TransformSinglePt2Global(ptLocal, trBase);
            ptOrigin = new XYZ(ptStart.X, ptOrigin.Y, ptStart.Z);

            TransformRvt trRes = new TransformRvt();
            trRes.BasisX = trBase.BasisX;
            trRes.BasisY = trBase.BasisY;
            trRes.BasisZ = trBase.BasisZ;
            trRes.Origin = ptOrigin;

            return trRes;
        }
    }
}
