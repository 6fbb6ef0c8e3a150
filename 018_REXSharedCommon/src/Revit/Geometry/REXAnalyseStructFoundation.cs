/*
 * Describes structural foundations. An isolated footing with an analytical model is boxed in its
 * geometry frame and gets four sections, turned a quarter turn when its rectangle has h below b.
 * It becomes a vertical REXElementLine through the analytical point, running from box bottom to
 * box top. A continuous footing with an analytical model is framed by its curves: an arc footing
 * becomes a REXElementArc, and others take their ends from the first and last curves.
 * Family-instance foundations without an analytical model go to GetElemFoundSlab, which collects
 * geometry but always returns null.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    class REXAnalyseStructFoundation : REXElement
    {
        public REXAnalyseStructFoundation(Autodesk.Revit.DB.Element familyInst, Autodesk.Revit.UI.ExternalCommandData CommandData)
            : base(familyInst, CommandData)
        {
            m_typeElement = REXElementType.FOUNDATION;
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.FamilyInstance fam_ist, REXAnalizeType AnalizeType)
        {
            m_anlizeType = AnalizeType;

            Autodesk.Revit.DB.Structure.AnalyticalModel anal = fam_ist.GetAnalyticalModel();
            if (anal != null)
            {
                return GetElemFoundCount(opt, anal);
            }
            // Without an analytical model the result is null through GetElemFoundSlab.
            return GetElemFoundSlab(opt);
        }

        public REXElement GetElemFoundWall(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.ContFooting fam_wal, REXAnalizeType AnalizeType)
        {
            m_anlizeType = AnalizeType;

            Autodesk.Revit.DB.Structure.AnalyticalModel anal = fam_wal.GetAnalyticalModel();
            if (anal != null)
            {
                return GetElemFoundWall(opt, anal);
            }

            return null;
        }

        REXElement GetElemFoundCount(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Structure.AnalyticalModel elemInst)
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
                    // The box frame from GetGeomElement becomes the element frame directly.
                    m_transform = transformBox;

                    if (boolIsBoxTransform == true)
                    {
                        m_Box = GetBox(listFace);
                    }
                    else
                    {
                        m_Box = GetBox(listFace, m_transform);
                    }
                    List<XYZArray> arrSectLS = GetSectionListForSolid(listFace, m_Box, m_transform, boolIsBoxTransform);
                    // Only base and top must succeed; width and along are created next, but their
                    // results are ignored.
                    if (arrSectLS.Count >= 4 && CreateGeomSection(arrSectLS[0], REXSectionTypeCut.BASE) && CreateGeomSection(arrSectLS[1], REXSectionTypeCut.TOP))
                    {
                        CreateGeomSection(arrSectLS[2], REXSectionTypeCut.WIDTH);
                        CreateGeomSection(arrSectLS[3], REXSectionTypeCut.ALONG);

                        // When RotateSections turns the sections, the frame is turned about Z as
                        // well, so the two stay consistent.
                        if (RotateSections(arrSectLS))
                        {
                            m_transform = RotateTransformAixsZ(m_transform);
                        }

                        // Start and end share the analytical point's local X and Y and take the
                        // box's bottom and top Z, giving a vertical axis.
                        Autodesk.Revit.DB.XYZ lp = elemInst.GetPoint();
                        m_StartPoint = TransfomPoint(lp, m_transform);
                        m_EndPoint = TransfomPoint(lp, m_transform);

                        m_StartPoint = new XYZ(m_StartPoint.X, m_StartPoint.Y, m_Box.get_Item(0).Z);
                        m_EndPoint = new XYZ(m_EndPoint.X, m_EndPoint.Y, m_Box.get_Item(1).Z);

                        // Unlike base and top, these two sections were not required to succeed, so
                        // they are checked for null before their frames are adjusted.
                        if (m_sectionLong != null)
                        {
                            m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                        }
                        if (m_sectionWidth != null)
                        {
                            m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                        }
                        if (m_sectionWidth != null)
                        {
                            m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);
                        }

                        // This class's SetSectionOriginZ has no null check, so base and top
                        // sections must exist when it is reached.
                        SetSectionOriginZ(m_sectionBase, m_Box.get_Item(0));
                        SetSectionOriginZ(m_sectionTop, m_Box.get_Item(1));

                        // An isolated footing is always reported as a line, whatever
                        // GetGeomElement classified.
                        m_typeCurveObj = REXCurveType.IS_LINE;

                        return new REXElementLine(this);
                    }
                }
            }
            return null;
        }

        #region Wall found

        REXElement GetElemFoundWall(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Structure.AnalyticalModel elemInst)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();
                List<Autodesk.Revit.DB.Curve> listCurve = new List<Autodesk.Revit.DB.Curve>();

                // This GetGeomElement overload supplies no box frame; the frame comes from the
                // curves instead.
                m_typeCurveObj = GetGeomElement(geomElem, listCurve, listFace, true);

                if (listFace.Count != 0 && listCurve.Count != 0)
                {
                    m_transform = CreateTransformFromCurves(listCurve);

                    if (m_typeCurveObj == REXCurveType.IS_ARC)
                    {
                        Autodesk.Revit.DB.Arc arc = GetArc(listCurve);
                        if (boolIsBoxTransform == true)
                        {
                            m_Box = GetBox(listFace);
                        }
                        else
                        {
                            m_Box = GetBox(listFace, m_transform);
                        }
                        // Arc footings cut their sections along the arc, and their start and end
                        // are the arc's endpoints taken into the frame.
                        List<XYZArray> listSect = GetSectionListForSolid(listFace, arc, m_transform, boolIsBoxTransform);
                        if (listSect.Count >= 4 && CreateGeomSection(listSect[0], REXSectionTypeCut.BASE) && CreateGeomSection(listSect[1], REXSectionTypeCut.TOP))
                        {
                            CreateGeomSection(listSect[2], REXSectionTypeCut.WIDTH);
                            CreateGeomSection(listSect[3], REXSectionTypeCut.ALONG);

                            m_StartPoint = TransfomPoint(arc.get_EndPoint(0), m_transform);
                            m_EndPoint = TransfomPoint(arc.get_EndPoint(1), m_transform);

                            if (m_sectionLong != null)
                            {
                                m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                            }
                            if (m_sectionWidth != null)
                            {
                                m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                            }
                            if (m_sectionWidth != null)
                            {
                                m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);
                            }

                            SetSectionOriginZ(m_sectionBase, m_Box.get_Item(0));
                            SetSectionOriginZ(m_sectionTop, m_Box.get_Item(1));

                            REXElementArc elemArc = new REXElementArc(this);
                            XYZ ptCenter = REXGeomUtility.TransformSinglePt2Local(arc.Center, m_transform);
                            // The arc centre is flattened to Z = 0 in the frame.
                            ptCenter = new XYZ(ptCenter.X, ptCenter.Y, 0.0);
                            elemArc.rvtCenterPoint = ptCenter;
                            elemArc.radius = arc.Radius;
                            elemArc.Length = arc.Length;
                            elemArc.sideOrient = GetOrientSetionArc(arc);
                            return elemArc;
                        }
                    }
                    else
                    {
                        // Non-arc footings refine the curve frame from the solid and pass an extra
                        // true to the section cut.
                        m_transform = CreateTransformFromSolid(listFace, m_transform);

                        if (boolIsBoxTransform == true)
                        {
                            m_Box = GetBox(listFace);
                        }
                        else
                        {
                            m_Box = GetBox(listFace, m_transform);
                        }

                        List<XYZArray> listSect = GetSectionListForSolid(listFace, m_Box, m_transform, boolIsBoxTransform, true);
                        if (listSect.Count >= 4 && CreateGeomSection(listSect[0], REXSectionTypeCut.BASE) && CreateGeomSection(listSect[1], REXSectionTypeCut.TOP))
                        {
                            CreateGeomSection(listSect[2], REXSectionTypeCut.WIDTH);
                            CreateGeomSection(listSect[3], REXSectionTypeCut.ALONG);

                            // Ends come from the first curve's start and the last curve's end, so
                            // the list order of the curves decides which ends are used.
                            m_StartPoint = TransfomPoint(listCurve[0].get_EndPoint(0), m_transform);
                            m_EndPoint = TransfomPoint(listCurve[listCurve.Count - 1].get_EndPoint(1), m_transform);

                            if (m_sectionLong != null)
                            {
                                m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                            }
                            if (m_sectionWidth != null)
                            {
                                m_sectionWidth.transformFace = ReplaceTransformAixsZ(m_sectionWidth.transformFace);
                            }
                            if (m_sectionWidth != null)
                            {
                                m_sectionWidth.transformFace = ReplaceTransformAixsX(m_sectionWidth.transformFace);
                            }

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
            return null;
        }

        #endregion

        /// <summary>
        /// Collects geometry and the curve classification, setting m_typeCurveObj, then returns
        /// null in every case.
        /// </summary>
        REXElement GetElemFoundSlab(Autodesk.Revit.DB.Options opt)
        {
            Autodesk.Revit.DB.GeometryElement geomElem = m_familyInst.get_Geometry(opt);
            if (geomElem != null && geomElem.Objects.Size != 0)
            {
                bool boolIsBoxTransform = false;
                TransformRvt transformBox = null;
                List<Autodesk.Revit.DB.Face[]> listFace = new List<Autodesk.Revit.DB.Face[]>();
                List<Autodesk.Revit.DB.Curve> miscObj = new List<Autodesk.Revit.DB.Curve>();

                m_typeCurveObj = GetGeomElement(geomElem, miscObj, listFace, ref transformBox, ref boolIsBoxTransform, true);
            }
            return null;
        }

        /// <summary>
        /// Applies only to a rectangular base section with h smaller than b, for example b = 2 and
        /// h = 1. Base and top are turned a quarter turn in plane, width and along swap places, and
        /// all four sections are created again. Returns whether it turned them.
        /// </summary>
        bool RotateSections(List<XYZArray> listSect)
        {
            if (sectionBase.Dimens.h < sectionBase.Dimens.b && sectionBase.type == REXSectionType.RECTANGLE)
            {
                listSect[0] = REXGeomUtility.TransofrmManyPtFlat2Local(listSect[0], Math.PI / 2.0);
                listSect[1] = REXGeomUtility.TransofrmManyPtFlat2Local(listSect[1], Math.PI / 2.0);

                XYZArray arrTemp = listSect[2];
                listSect[2] = listSect[3];
                listSect[3] = arrTemp;

                CreateGeomSection(listSect[0], REXSectionTypeCut.BASE);
                CreateGeomSection(listSect[1], REXSectionTypeCut.TOP);
                CreateGeomSection(listSect[2], REXSectionTypeCut.WIDTH);
                CreateGeomSection(listSect[3], REXSectionTypeCut.ALONG);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Moves a section's face origin to the given point's height and keeps its X and Y.
        /// </summary>
        void SetSectionOriginZ(ParamSection section, XYZ ptBottom)
        {
            section.transformFace.Origin = new XYZ(section.transformFace.Origin.X,
                                                   section.transformFace.Origin.Y,
                                                   ptBottom.Z);
        }

        /// <summary>
        /// Takes a global point into the frame's local coordinates.
        /// </summary>
        XYZ TransfomPoint(XYZ pt, TransformRvt transform)
        {
            return REXGeomUtility.TransformSinglePt2Local(pt, transform);
        }
    }
}
