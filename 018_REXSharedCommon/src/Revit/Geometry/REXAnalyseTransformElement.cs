/*
 * Re-expresses an analysed REXElement in a new frame. GetElem copies the source's data into this
 * analyser and works out a base frame for the section faces. It moves points, box and section face
 * frames out of the source frame into transformToSetGlobal, and only then swaps m_transform for
 * the new frame. The result follows the source's curve type: line and arc sources give new
 * REXElementLine or REXElementArc objects, IS_OTHER returns this analyser, and any other type
 * gives null.
 */
using System;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    class REXAnalyseTransformElement: REXElement
    {
        /// <summary>
        /// Built with no element or command data; everything comes from the element passed to
        /// GetElem.
        /// </summary>
        public REXAnalyseTransformElement()
            : base(null, null)
        {
        }

        public REXElement GetElem(REXElement rexEl, TransformRvt transformToSetGlobal)
        {
            CopyData(rexEl);

            // Must run before the points move, because it reads m_EndPoint and m_transform while
            // they are still in the source frame.
            TransformRvt transformBase = TransformBase(rexEl, transformToSetGlobal);

            // TransfomPoint and TransfomArray use m_transform as the source frame, which is why
            // m_transform is replaced only at the end of each branch.
            m_EndPoint = TransfomPoint(m_EndPoint, transformToSetGlobal);
            m_StartPoint = TransfomPoint(m_StartPoint, transformToSetGlobal);

            m_Box = TransfomArray(m_Box, transformToSetGlobal);

            if (m_sectionTop != null)
            {
                m_sectionTop.transformFace = TransfomTransfrom(m_sectionTop.transformFace, transformBase, transformToSetGlobal);
            }
            if (m_sectionBase != null)
            {
                m_sectionBase.transformFace = TransfomTransfrom(m_sectionBase.transformFace, transformBase, transformToSetGlobal);
            }
            if (m_sectionLong != null)
            {
                m_sectionLong.transformFace = TransfomTransfrom(m_sectionLong.transformFace, transformBase, transformToSetGlobal);
            }
            if (m_sectionWidth != null)
            {
                m_sectionWidth.transformFace = TransfomTransfrom(m_sectionWidth.transformFace, transformBase, transformToSetGlobal);
            }

            if (rexEl.typeCurveObj ==REXCurveType.IS_LINE)
            {
                m_transform = transformToSetGlobal;
                REXElementLine elemLine = new REXElementLine(this);
                return elemLine;
            }
            else if (rexEl.typeCurveObj == REXCurveType.IS_ARC)
            {
                // An IS_ARC source must be a REXElementArc, or this cast throws.
                REXElementArc elemArc = (REXElementArc)rexEl;
                XYZ ptCenter = TransfomPoint(elemArc.rvtCenterPoint, transformToSetGlobal);

                m_transform = transformToSetGlobal;
                REXElementArc elem = new REXElementArc(this);
                // The length, radius and side orientation are carried over, and the centre
                // transformed.
                elem.Length = elemArc.Length;
                elem.radius = elemArc.radius;
                elem.sideOrient = elemArc.sideOrient;
                elem.rvtCenterPoint = ptCenter;
                return elem;
            }
            else if (rexEl.typeCurveObj == REXCurveType.IS_OTHER)
            {
                m_transform = transformToSetGlobal;
                return this;
            }

            return null;
        }

        void CopyData(REXElement rexEl)
        {
            m_Box = rexEl.rvtBox;
            m_EndPoint = rexEl.rvtEndPoint;
            m_StartPoint = rexEl.rvtStartPoint;
            m_transform = rexEl.rvtTransform;

            m_sectionBase = rexEl.sectionBase;
            m_sectionLong = rexEl.sectionLong;
            m_sectionTop = rexEl.sectionTop;
            m_sectionWidth = rexEl.sectionWidth;

            m_familyInst = rexEl.familyInst;
            m_typeCurveObj = rexEl.typeCurveObj;
            m_typeElement = rexEl.typeElement;
            m_typeElement = rexEl.typeElement;
        }

        /// <summary>
        /// If the target X axis already points the source's way, section faces use the target bases
        /// at the source origin. For an arc, the source X axis is turned in plane by start angle
        /// minus end angle minus π. If that matches the target X, the target bases are used with
        /// the origin at the arc's end point in global coordinates. Otherwise section faces keep
        /// the source frame.
        /// </summary>
        TransformRvt TransformBase(REXElement rexEl, TransformRvt transformToSetGlobal)
        {
            Autodesk.Revit.DB.XYZ ptX = transformToSetGlobal.BasisX;
            Autodesk.Revit.DB.XYZ ptRvtX = m_transform.BasisX;

            if (TwoParallelV(ptX, ptRvtX))
            {
                return InvertBaseZAxes(transformToSetGlobal);
            }

            if (rexEl.typeCurveObj == REXCurveType.IS_ARC)
            {
                REXElementArc elArc = rexEl as REXElementArc;
                Autodesk.Revit.DB.XYZ ptCenter = REXGeomUtility.TransformSinglePt2Global(elArc.rvtCenterPoint, m_transform);
                Autodesk.Revit.DB.XYZ ptStartPoint = REXGeomUtility.TransformSinglePt2Global(elArc.rvtStartPoint, m_transform);
                Autodesk.Revit.DB.XYZ ptEndPoint = REXGeomUtility.TransformSinglePt2Global(elArc.rvtEndPoint, m_transform);
                double alpha1 = REXGeomUtility.AngleAlpha(ptCenter, ptStartPoint);
                double alpha2 = REXGeomUtility.AngleAlpha(ptCenter, ptEndPoint);
                // With sideOrient set, both angles are first mapped into 0..2π: angles 0 and -π/2
                // become 0 and 3π/2, so alpha = 0 - 3π/2 - π = -5π/2.
                if (elArc.sideOrient == true)
                {
                    if (alpha1 < 0.0)
                    {
                        alpha1 = alpha1 + Math.PI * 2.0;
                    }
                    if (alpha2 < 0.0)
                    {
                        alpha2 = alpha2 + Math.PI * 2.0;
                    }
                }
                double alpha = alpha1 - alpha2;
                alpha = alpha - Math.PI;
                ptRvtX = REXGeomUtility.TransofrmSinglePtFlat2Local(m_transform.BasisX, alpha);

                if (TwoParallelV(ptX, ptRvtX))
                {
                    TransformRvt tresf = InvertBaseZAxes(transformToSetGlobal);
                    tresf.Origin = REXGeomUtility.TransformSinglePt2Global(m_EndPoint, m_transform);

                    return tresf;
                }
            }
            return m_transform;
        }

        /// <summary>
        /// Copies the given frame's bases and takes its origin from the current m_transform.
        /// </summary>
        TransformRvt InvertBaseZAxes(TransformRvt transformBasis)
        {
            TransformRvt transform = new TransformRvt();

            transform.BasisX = transformBasis.BasisX.Copy();
            transform.BasisY = transformBasis.BasisY.Copy();
            transform.BasisZ = transformBasis.BasisZ.Copy();

            transform.Origin = m_transform.Origin.Copy();

            return transform;
        }

        /// <summary>
        /// Returns true when 1 minus MultiplyScalar(pt1, pt2) is below m_Epsilon, so only values
        /// close to 1 or above it pass.
        /// </summary>
        bool TwoParallelV(XYZ pt1, XYZ pt2)
        {
            double dot = REXGeomUtility.MultiplyScalar(pt1, pt2);
            if (1.0 - dot < m_Epsilon)
            {
                return true;
            }
            return false;
        }

        XYZ TransfomPoint(XYZ pt, TransformRvt transform)
        {
            XYZ ptRes = REXGeomUtility.TransformSinglePt2Global(pt, m_transform);
            return REXGeomUtility.TransformSinglePt2Local(ptRes, transform);
        }

        XYZArray TransfomArray(XYZArray arrBox, TransformRvt transform)
        {
            XYZArray ptRes = REXGeomUtility.TransformManyPt2Global(arrBox, m_transform);
            return REXGeomUtility.TransformManyPt2Local(ptRes, transform);
        }

        /// <summary>
        /// Bases are carried as vectors and the origin as a point; each goes to global coordinates
        /// through transformElemFrom and then into the target frame.
        /// </summary>
        TransformRvt TransfomTransfrom(TransformRvt transformElem, TransformRvt transformElemFrom, TransformRvt transform)
        {
            TransformRvt transformRes = new TransformRvt();

            Autodesk.Revit.DB.XYZ ptBasisX = REXGeomUtility.TransformVector2Global(transformElem.BasisX, transformElemFrom);
            Autodesk.Revit.DB.XYZ ptBasisY = REXGeomUtility.TransformVector2Global(transformElem.BasisY, transformElemFrom);
            Autodesk.Revit.DB.XYZ ptBasisZ = REXGeomUtility.TransformVector2Global(transformElem.BasisZ, transformElemFrom);

            transformRes.BasisX = REXGeomUtility.TransformVector2Local(ptBasisX, transform);
            transformRes.BasisY = REXGeomUtility.TransformVector2Local(ptBasisY, transform);
            transformRes.BasisZ = REXGeomUtility.TransformVector2Local(ptBasisZ, transform);
            transformRes.Origin = REXGeomUtility.TransformSinglePt2Global(transformElem.Origin, transformElemFrom);
            transformRes.Origin = REXGeomUtility.TransformSinglePt2Local(transformRes.Origin, transform);

            return transformRes;
        }

    }
}
