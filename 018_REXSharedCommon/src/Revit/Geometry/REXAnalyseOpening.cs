/*
 * Describes a wall or floor opening from its boundary rectangle. Two corners set a horizontal axis
 * for the local frame. The rectangle is boxed in a frame that depends on the host, and a single
 * ALONG section is built from that box. The result, typed IS_OTHER, is returned only when the host
 * is a wall or floor and the section can be created; otherwise null.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    /// <summary>
    /// Describes an opening by its boundary rectangle. Only openings hosted in walls or floors
    /// produce a result.
    /// </summary>
    class REXAnalyseOpening: REXElement
    {
        public REXAnalyseOpening(Autodesk.Revit.DB.Element familyInst, Autodesk.Revit.UI.ExternalCommandData CommandData)
            : base(familyInst, CommandData)
        {
            m_typeElement = REXElementType.OPENING;
        }

        public REXElement GetElem(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Opening fam_ist, REXAnalizeType AnalizeType)
        {
            m_anlizeType = AnalizeType;

            return GetElemOpening(opt, fam_ist);
        }

        REXElement GetElemOpening(Autodesk.Revit.DB.Options opt, Autodesk.Revit.DB.Opening opening)
        {
            // A missing or empty boundary rectangle gives null straight away.
            if (opening.BoundaryRect != null && opening.BoundaryRect.Count != 0)
            {
                REXElementType hostType = REXElementType.NULL;

                Autodesk.Revit.DB.Wall hostWall = opening.Host as Autodesk.Revit.DB.Wall;
                if (hostWall != null)
                {
                    hostType = REXElementType.WALL;
                }
                Autodesk.Revit.DB.Floor hostFloor = opening.Host as Autodesk.Revit.DB.Floor;
                if (hostFloor != null)
                {
                    hostType = REXElementType.FLOOR;
                }

                Autodesk.Revit.DB.XYZ pt1 = opening.BoundaryRect[0].Copy();
                Autodesk.Revit.DB.XYZ pt2 = opening.BoundaryRect[1].Copy();
                // The second corner takes the first corner's Z, so the axis is horizontal: corners
                // (0,0,0) and (2,0,3) give (2,0,0), an axis of length 2 along X. Corners that
                // coincide in plan give a length below m_Eps and no result.
                pt2 = new Autodesk.Revit.DB.XYZ(pt2.X, pt2.Y, pt1.Z);

                Autodesk.Revit.DB.XYZArray arrPts = new Autodesk.Revit.DB.XYZArray();
                TransformRvt transformHost = new TransformRvt();
                AddPt(pt1, arrPts);
                AddPt(pt2, arrPts);

                if (REXGeomUtility.GetLength(pt1, pt2) < m_Eps)
                {
                    return null;
                }

                m_transform = CreateTransformFromArray(arrPts);
                // Only wall hosts get a reoriented box frame; floor openings are boxed in a
                // default TransformRvt.
                if (hostType == REXElementType.WALL)
                {
                    transformHost = ReplaceTransformAixsX(m_transform);
                }

                Autodesk.Revit.DB.XYZArray arrLocal = REXGeomUtility.TransformManyPt2Local(opening.BoundaryRect, transformHost);
                m_Box = REXGeomUtility.GetBoundaryBox(arrLocal);
                Autodesk.Revit.DB.XYZArray ptArr = GetSectionForBox(m_Box);

                // The box is built in the host frame, then taken to global and into m_transform,
                // so m_Box ends in the element's own frame while ptArr stays in the host frame.
                m_Box = REXGeomUtility.TransformManyPt2Global(m_Box, transformHost);
                m_Box = REXGeomUtility.TransformManyPt2Local(m_Box, m_transform);

                // An opening whose host is neither a wall nor a floor keeps hostType NULL and is
                // rejected here even when its section is valid.
                if (ptArr.Size > 2 && hostType != REXElementType.NULL && CreateGeomSection(ptArr, REXSectionTypeCut.ALONG))
                {
                    if (hostType == REXElementType.WALL)
                    {
                        m_sectionLong.transformFace = ReplaceTransformAixsX(m_sectionLong.transformFace);
                    }
                    m_typeCurveObj = REXCurveType.IS_OTHER;
                    return this;
                }
            }
            return null;
        }
    }
}
