using System;
using System.Collections.Generic;
using System.Linq;

namespace REX.Common.Geometry
{
    using Math = System.Math;
    /// <summary>
    /// defines the function of Section's Geometry;
    /// calculates the section's type;
    /// calculates the section's parameters
    /// </summary>
    public class REXSectionGeometry
    {
        #region Consts

        /// <summary>
        /// Tolerance of 0.005 for coincident points, circle radius and edge-length matching,
        /// bounding-box corner matching in MarkAngleSection, and the segment parameter range in
        /// PointOnLine.
        /// </summary>
        private const double m_Epsilon = 0.005;
        /// <summary>
        /// Tolerance of 0.0001 for equal y levels and equal widths in the shape tests, and for the
        /// dot products that mark segments as perpendicular or collinear in ToVertexContour.
        /// </summary>
        private const double m_Epsilon2 = 0.0001;
        /// <summary>
        /// Tolerance of 0.00001 for axis-aligned edges, rejecting parallel lines in
        /// PointCorssLine2D, near-vertical lines in GetParamLine, x comparison in the C test and
        /// duplicate radii in ListContains.
        /// </summary>
        private const double m_Eps = 0.00001;
        #endregion
        /// <summary>
        /// parameters of section
        /// </summary>
        protected REXSectionParams m_sectionParams;
        /// <summary>
        /// Private list of arccountur's radius
        /// </summary>
        private List<double> m_radArc = new List<double>();

        #region Methods
        /// <summary>
        /// defines the contour's type and calculates section's parameters
        /// </summary>
        /// <param name="contour">section's contour</param>
        /// <param name="anlizeType">type of analize</param>
        /// <returns></returns>
        public bool Analyse(List<REXxyz> contour, REXAnalizeType anlizeType)
        {
            // Rotation handed to TransformPtFlat; it ends as the angle of the pass that matched a
            // shape, or back at its starting value when neither pass finds one.
            double angle = 0;
            // Set only by the L, T, C and double-T tests, true when the bottom level of the
            // rotated outline is narrower than the box width b.
            bool turned = false;
            // Receives the reduced, unrotated corner list; stays empty for empty input and is
            // stored that way as the result contour.
            List<REXxyz> vContour = new List<REXxyz>();
            // Stays NULL only for empty input or when the vertex list has two points or fewer,
            // because every other first pass that matches nothing yields OTHER.
            REXSectionType contourType = REXSectionType.NULL;
            // Shared by both passes: b and h are rewritten each pass, and fields filled by a shape
            // test that matched stay in place.
            REXSectionDimens dimens = new REXSectionDimens();
            // Empty input skips all analysis, so the stored type is NULL and the method returns
            // false.
            if (contour.Count != 0)
            {
                // The count holds only the right-angle corners, including corners rebuilt from
                // fillet arcs; other corners enter vContour uncounted. Together with the vertex
                // count it picks the test, e.g. a plain rectangle gives 4 and 4, a T with a
                // tapering web gives 4 and 8.
                int _Count = ToVertexContour(contour, vContour, anlizeType);
                if (_Count != 0)
                {
                    // With no right-angle corners the angle stays 0; otherwise MarkAngleSection
                    // returns a tilt in (-π/4, π/4] taken from an edge at the lowest vertex.
                    angle = MarkAngleSection(vContour);
                }
                // Copies of the first pass's box, kept when that pass only reached OTHER so they
                // can be restored if the quarter-turned pass also fails.
                double b = 0;
                double h = 0;
                // At most two passes; the second adds a quarter turn, because the tests read
                // flanges and webs from the bottom and top levels and only succeed when the
                // section stands the way they expect.
                for (int i = 0; i < 2; i++)
                {
                    // With likeT true the points turn by minus the angle, bringing the measured
                    // edge level; an edge at 30° to x is turned back by 30°.
                    List<REXxyz> flat = TransformPtFlat(vContour, angle, true);
                    // Width and height of the axis box of the rotated vertices; several tests
                    // compare their bottom level against this b to decide orientation.
                    dimens.b = GetRect_B(flat);
                    dimens.h = GetRect_H(flat);
                    // The first test that matches wins, so order matters: the circle test comes
                    // first, 8 corners try T before C and 12 corners try double-T before I. The
                    // circle test rewrites dimens.rad on every pass, with 0 when no circle is
                    // found.
                    if (CheckCIRCLE(flat, dimens))
                        contourType = REXSectionType.CIRCLE;
                    else if (_Count == 4 && flat.Count == 4)
                        contourType = REXSectionType.RECTANGLE;
                    else if (_Count == 6 && CheckLSection(flat, dimens, ref turned))
                        contourType = REXSectionType.L_SECTION;
                    else if (_Count == 8 && CheckTSection(flat, true, dimens, ref turned))
                        contourType = REXSectionType.T_SECTION;
                    else if (_Count == 8 && CheckCSection(flat, true, dimens, ref turned))
                        contourType = REXSectionType.C_SECTION;
                    else if (_Count == 4 && CheckTSection(flat, false, dimens, ref turned))
                        contourType = REXSectionType.T_SECTION;
                    else if (_Count == 12 && CheckTTSection(flat, true, dimens, ref turned))
                        contourType = REXSectionType.TT_SECTION;
                    else if (_Count == 4 && CheckTTSection(flat, false, dimens, ref turned))
                        contourType = REXSectionType.TT_SECTION;
                    else if (_Count == 12 && CheckISection(flat, dimens, ref turned))
                        contourType = REXSectionType.I_SECTION;
                    else if (_Count == 3 && CheckTrapezium(flat, true, dimens))
                        contourType = REXSectionType.TRAPEZIUM;
                    else if (_Count == 2 && CheckTrapezium(flat, false, dimens))
                        contourType = REXSectionType.TRAPEZIUM;
                    else if (_Count == 0 && CheckPrecast(flat, dimens))
                        contourType = REXSectionType.RECTANGLE;
                    else if (i == 0 && flat.Count > 2)
                        contourType = REXSectionType.OTHER;
                    // Any concrete shape ends the loop at once; OTHER and NULL fall through to
                    // adjust the angle for the next pass or restore it.
                    if (contourType != REXSectionType.NULL && contourType != REXSectionType.OTHER)
                        break;
                    else
                    {
                        // First pass gave only OTHER: keep its box and try again a quarter turn
                        // further.
                        if (i == 0 && contourType == REXSectionType.OTHER)
                        {
                            b = dimens.b;
                            h = dimens.h;
                            angle = angle + Math.PI / 2;
                        }
                        else if (contourType == REXSectionType.OTHER)
                        {
                            // Second pass also gave only OTHER: restore the first pass's box and
                            // angle, so OTHER is reported in the first orientation.
                            dimens.b = b;
                            dimens.h = h;
                            angle = angle - Math.PI / 2;
                        }
                        else
                        {
                            // NULL case: turn a quarter on the first pass and back on the second,
                            // so the angle ends where it began.
                            if (i == 0)
                                angle = angle + Math.PI / 2;
                            else if (i == 1)
                                angle = angle - Math.PI / 2;
                        }
                    }
                }
            }
            // A new params object replaces any earlier result on every call, empty input included.
            m_sectionParams = new REXSectionParams();
            m_sectionParams.type = contourType;
            m_sectionParams.turned = turned;
            m_sectionParams.angle = angle;
            m_sectionParams.Dimens = dimens;
            // A circle keeps the full input point list; every other type stores the reduced vertex
            // list in its original, unrotated position.
            m_sectionParams.Contour = contourType == REXSectionType.CIRCLE ? contour : vContour;
            // Only NULL counts as failure; OTHER is returned as success.
            if (contourType == REXSectionType.NULL)
                return false;
            return true;
        }
        #endregion

        #region Public

        /// <summary>
        /// parameters of section
        /// </summary>
        public REXSectionParams Params { get { return m_sectionParams; } }
        #endregion

        #region Calculations

        /// <summary>
        /// Calculates the Rectangular width of section
        /// </summary>
        /// <param name="section">contour of section</param>
        /// <returns>width</returns>
        protected double GetRect_B(List<REXxyz> section)
        {
            // The box comes back as minimum corner then maximum corner, or as an empty list for
            // empty input, which gives width 0.
            List<REXxyz> bb = MarkBoundaryBox(section);
            if (bb.Count != 0)
            {
                REXxyz max = bb[0];
                REXxyz min = bb[1];
                // Abs makes the width the same whichever corner is taken first.
                return Math.Abs(max.x - min.x);
            }
            return 0;
        }
        /// <summary>
        /// Calculates the Rectangular height of section
        /// </summary>
        /// <param name="section">contour of section</param>
        /// <returns>height</returns>
        protected double GetRect_H(List<REXxyz> section)
        {
            // Recomputes the same box as GetRect_B and takes its y extent; empty input gives 0.
            List<REXxyz> bb = MarkBoundaryBox(section);
            if (bb.Count != 0)
            {
                REXxyz max = bb[0];
                REXxyz min = bb[1];
                return Math.Abs(max.y - min.y);
            }
            return 0;
        }
        #endregion

        #region CheckSection
        /// <summary>
        /// Checks the Circle section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckCIRCLE(List<REXxyz> contour, REXSectionDimens dimens)
        {
            // MarkRadius returns 0 for anything that is not a circle, so rad is reset to 0
            // whenever this test fails.
            dimens.rad = MarkRadius(contour);
            if (dimens.rad != 0)
                return true;
            return false;
        }
        /// <summary>
        /// Checks the L-section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckLSection(List<REXxyz> contour, REXSectionDimens dimens, ref bool turned)
        {
            int size = contour.Count;
            // Row 0 holds x and row 1 holds y, one column per vertex, so sorting columns keeps
            // each point's coordinates together.
            double[,] conPt = new double[2, size];
            for (int i = 0; i < size; i++)
            {
                conPt[0, i] = contour[i].x;
                conPt[1, i] = contour[i].y;
            }
            // Sort the points by y; the order inside one level is not fixed, so the test checks
            // each level as a group and only uses differences that do not depend on that order.
            QuickSortSpec(ref conPt, 1);
            // An L has six corners in three y levels of two points: bottom edge, step, top edge.
            if (size == 6)
            {
                int i = 0;
                // Each block takes the first point of a level and rejects the shape if the next
                // point differs from it in y by more than 0.0001.
                double kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                // Width of the bottom level; if it equals b, the long leg lies at the bottom.
                double d = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                if (Math.Abs(d - dimens.b) < m_Epsilon2)
                {
                    // Example: (0,0),(100,0),(100,10),(10,10),(10,100),(0,100) gives bottom width
                    // 100 = b, so tw = top width 10, tf = 10 − 0 = 10, bf = 100 and w = 100 − 10 =
                    // 90.
                    turned = false;
                    dimens.tw = Math.Abs(conPt[0, 4] - conPt[0, 5]);
                    dimens.tf = Math.Abs(conPt[1, 0] - conPt[1, 2]);
                    dimens.bf = dimens.b;
                    dimens.w = dimens.b - dimens.tw;
                }
                else
                {
                    // Long leg on top: tw comes from the bottom edge, and tf2 is the rise from the
                    // step level to the top level.
                    turned = true;
                    dimens.tw = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                    dimens.tf2 = Math.Abs(conPt[1, 4] - conPt[1, 2]);
                    dimens.bf2 = dimens.b;
                    dimens.w2 = dimens.b - dimens.tw;
                }
                // Fillet radii come from m_radArc in the order ToVertexContour found them; with
                // fewer than two recorded, r and r2 keep their earlier values.
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                return true;
            }
            return false;
        }
        /// <summary>
        /// Checks the T-section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="Type1">is it type1 or type 2</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckTSection(List<REXxyz> contour, bool Type1, REXSectionDimens dimens, ref bool turned)
        {
            int size = contour.Count;
            double[,] conPt = new double[2, size];
            for (int i = 0; i < size; i++)
            {
                conPt[0, i] = contour[i].x;
                conPt[1, i] = contour[i].y;
            }
            // Sort by y so the corners fall into their levels.
            QuickSortSpec(ref conPt, 1);
            // A T has eight corners in levels of 2, 4 and 2: one outer edge, the flange-to-web
            // level, and the other outer edge.
            if (size == 8)
            {
                int i = 0;
                double kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 3; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 4;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                // A bottom level as wide as b means the flange is at the bottom.
                double d = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                if (Math.Abs(d - dimens.b) < m_Epsilon2)
                {
                    turned = false;
                    // tw is the width of the top edge (web end) and tf the rise from the bottom to
                    // the middle level.
                    dimens.tw = Math.Abs(conPt[0, 6] - conPt[0, 7]);
                    dimens.tf = Math.Abs(conPt[1, 0] - conPt[1, 2]);
                    dimens.bf = dimens.b;
                    // The second kind, reached with only four right angles, has a web whose width
                    // changes. Of the four middle points, the two whose x differs from both bottom
                    // corners lie on the web, and tw becomes the mean of that width and the end
                    // width; ends 10 wide and 20 at the flange give 15.
                    if (!Type1)
                    {
                        int count1 = 0;
                        int count2 = 0;
                        for (int j = 2; j < 6; j++)
                        {
                            if (Math.Abs(conPt[0, j] - conPt[0, 0]) > m_Epsilon2
                                && Math.Abs(conPt[0, j] - conPt[0, 1]) > m_Epsilon2)
                            {
                                if (count1 == 0)
                                    count1 = j;
                                else
                                    count2 = j;
                            }
                        }
                        dimens.tw = dimens.tw + Math.Abs(conPt[0, count1] - conPt[0, count2]);
                        dimens.tw = dimens.tw / 2;
                    }
                    // Re-sorted by x, the two smallest x are the flange's left edge points and the
                    // third is the web's left side, so w is the left overhang; a flange 0..100
                    // with web 45..55 gives w = 45.
                    QuickSortSpec(ref conPt, 0);
                    dimens.w = Math.Abs(conPt[0, 0] - conPt[0, 2]);
                }
                else
                {
                    // Flange on top: tw comes from the bottom edge, tf2 from the middle level to
                    // the top, and the second kind excludes points lying under the top corners.
                    turned = true;
                    dimens.tw = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                    dimens.tf2 = Math.Abs(conPt[1, 6] - conPt[1, 2]);
                    dimens.bf2 = dimens.b;
                    if (!Type1)
                    {
                        int count1 = 0;
                        int count2 = 0;
                        for (int j = 2; j < 6; j++)
                        {
                            if (Math.Abs(conPt[0, j] - conPt[0, 6]) > m_Epsilon2
                                && Math.Abs(conPt[0, j] - conPt[0, 7]) > m_Epsilon2)
                            {
                                if (count1 == 0)
                                    count1 = j;
                                else
                                    count2 = j;
                            }
                        }
                        dimens.tw = dimens.tw + Math.Abs(conPt[0, count1] - conPt[0, count2]);
                        dimens.tw = dimens.tw / 2;
                    }
                    QuickSortSpec(ref conPt, 0);
                    dimens.w2 = Math.Abs(conPt[0, 0] - conPt[0, 2]);
                }
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                return true;
            }
            return false;
        }
        /// <summary>
        /// Checks the C-section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="Type1">is it type1 or type 2</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckCSection(List<REXxyz> contour, bool Type1, REXSectionDimens dimens, ref bool turned)
        {
            int size = contour.Count;
            double[,] conPt = new double[2, size];
            for (int i = 0; i < size; i++)
            {
                conPt[0, i] = contour[i].x;
                conPt[1, i] = contour[i].y;
            }
            QuickSortSpec(ref conPt, 1);
            // A C has eight corners in four levels of two: bottom, top of the lower flange,
            // underside of the upper flange, top.
            if (size == 8)
            {
                int i = 0;
                double kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }

                // turned records whether the bottom edge spans b; the measurements below are taken
                // the same way either way.
                double d = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                if (Math.Abs(d - dimens.b) < m_Epsilon2)
                    turned = false;
                else
                    turned = true;
                // tf is the lower flange thickness (first to second level), tf2 the upper one
                // (third to fourth level), and bf and bf2 are the bottom and top edge widths.
                dimens.tf = Math.Abs(conPt[1, 0] - conPt[1, 2]);
                dimens.tf2 = Math.Abs(conPt[1, 5] - conPt[1, 6]);
                dimens.bf = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                dimens.bf2 = Math.Abs(conPt[0, 6] - conPt[0, 7]);
                QuickSortSpec(ref conPt, 0);
                // After sorting by x, four points at the smallest x mean the open side faces left,
                // so the web is measured at the right end from the fifth to the eighth x;
                // otherwise from the first to the third. For
                // (0,0),(100,0),(100,10),(10,10),(10,190),(100,190),(100,200),(0,200) the first
                // case does not hold and tw = 10 − 0 = 10.
                if (Math.Abs(conPt[0, 0] - conPt[0, 3]) < m_Eps)
                    dimens.tw = Math.Abs(conPt[0, 4] - conPt[0, 7]);
                else
                    dimens.tw = Math.Abs(conPt[0, 0] - conPt[0, 2]);
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                return true;
            }
            return false;
        }
        /// <summary>
        /// Checks the TT-section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckTTSection(List<REXxyz> contour, bool Type1, REXSectionDimens dimens, ref bool turned)
        {
            int size = contour.Count;
            double[,] conPt = new double[2, size];
            for (int i = 0; i < size; i++)
            {
                conPt[0, i] = contour[i].x;
                conPt[1, i] = contour[i].y;
            }
            QuickSortSpec(ref conPt, 1);
            // The double-T outline needs levels of 4, 6 and 2 points (or 2, 6 and 4, flange at the
            // bottom) when sorted by y.
            if (size == 12)
            {
                int i = 0;
                double kzn = conPt[1, i];
                // n is how many points share the lowest y: 2 when the flange is at the bottom,
                // because the fourth point already sits higher, and 4 when the two web ends are
                // there.
                int n = Math.Abs(conPt[1, 0] - conPt[1, 3]) > m_Epsilon2 ? 2 : 4;
                for (int j = i; j <= i + n - 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + n;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 5; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 6;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 5 - n; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }

                // A bottom pair spanning b means the flange lies at the bottom.
                double d = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                if (Math.Abs(d - dimens.b) < m_Epsilon2)
                {
                    // The top level then holds the four web ends; sorted by x, the first two are
                    // the edges of the left web, so tw is that web's width, e.g. webs 20..30 and
                    // 70..80 give 10.
                    double[] check = { conPt[0, 8], conPt[0, 9], conPt[0, 10], conPt[0, 11] };
                    QuickSort(ref check);
                    turned = false;
                    dimens.tw = Math.Abs(check[0] - check[1]);
                    dimens.tf = Math.Abs(conPt[1, 0] - conPt[1, 2]);
                    dimens.bf = dimens.b;
                    if (!Type1)
                    {
                        // Second kind: the six x of the middle level sorted put a flange edge
                        // first and the left web's two sides at the flange next; their gap is
                        // averaged with the end width.
                        double[] check2 = { conPt[0, 2], conPt[0, 3], conPt[0, 4], conPt[0, 5], conPt[0, 6], conPt[0, 7] };
                        QuickSort(ref check2);
                        dimens.tw = dimens.tw + Math.Abs(check2[1] - check2[2]);
                        dimens.tw = dimens.tw / 2;
                    }
                }
                else
                {
                    // Flange on top: the web ends are the four lowest points, and tf2 runs from
                    // the last middle-level point to the top edge.
                    double[] check = { conPt[0, 0], conPt[0, 1], conPt[0, 2], conPt[0, 3] };
                    QuickSort(ref check);
                    turned = true;
                    dimens.tw = Math.Abs(check[0] - check[1]);
                    dimens.tf2 = Math.Abs(conPt[1, 9] - conPt[1, 11]);
                    dimens.bf2 = dimens.b;
                    if (!Type1)
                    {
                        double[] check2 = { conPt[0, 4], conPt[0, 5], conPt[0, 6], conPt[0, 7], conPt[0, 8], conPt[0, 9] };
                        QuickSort(ref check2);
                        dimens.tw = dimens.tw + Math.Abs(check2[1] - check2[2]);
                        dimens.tw = dimens.tw / 2;
                    }
                }
                // Sorted by x for rectangular webs, e.g. flange 0..100 and webs 20..30 and 70..80
                // give 0,0,20,20,30,30,70,70,80,80,100,100, so w = 20 (outer overhang) and w2 = 70
                // − 30 = 40 (gap between webs).
                QuickSortSpec(ref conPt, 0);
                dimens.w = Math.Abs(conPt[0, 0] - conPt[0, 2]);
                dimens.w2 = Math.Abs(conPt[0, 5] - conPt[0, 6]);
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                return true;
            }
            return false;
        }
        /// <summary>
        /// Checks the I-section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckISection(List<REXxyz> contour, REXSectionDimens dimens, ref bool turned)
        {
            int size = contour.Count;
            double[,] conPt = new double[2, size];
            for (int i = 0; i < size; i++)
            {
                conPt[0, i] = contour[i].x;
                conPt[1, i] = contour[i].y;
            }
            QuickSortSpec(ref conPt, 1);
            if (size == 12)
            {
                int i = 0;
                double kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 3; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 4;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 3; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 4;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                }
                // This test never reports a turned section.
                turned = false;
                // bf and bf2 are the bottom and top edge widths; tf runs from the bottom to the
                // second level and tf2 from the third level to the top.
                dimens.bf = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                dimens.bf2 = Math.Abs(conPt[0, 11] - conPt[0, 10]);
                dimens.tf = Math.Abs(conPt[1, 0] - conPt[1, 2]);
                dimens.tf2 = Math.Abs(conPt[1, 10] - conPt[1, 6]);
                // Sorted by x, flanges 0..200 with a web 95..105 give four zeros, two 95s, two
                // 105s and four 200s, so tw = 105 − 95 = 10.
                QuickSortSpec(ref conPt, 0);
                dimens.tw = Math.Abs(conPt[0, 4] - conPt[0, 6]);
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                return true;
            }
            return false;
        }
        /// <summary>
        /// Checks the Trapezium section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="Type1">is it type1 or type 2</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckTrapezium(List<REXxyz> contour, bool Type1, REXSectionDimens dimens)
        {
            int size = contour.Count;
            double[,] conPt = new double[2, size];
            for (int i = 0; i < size; i++)
            {
                conPt[0, i] = contour[i].x;
                conPt[1, i] = contour[i].y;
            }
            QuickSortSpec(ref conPt, 1);
            // Five points are accepted only for the first kind (three right angles); the second
            // kind needs six.
            if (size == 5)
            {
                if (Type1)
                {
                    int i = 0;
                    double kzn = conPt[1, i];
                    // Despite their names, max takes the smaller and min the larger x of the
                    // bottom pair, and these bound the span that the other checked points must
                    // stay within, with 0.0001 tolerance.
                    double max = conPt[0, i] < conPt[0, i + 1] ? conPt[0, i] : conPt[0, i + 1];
                    double min = conPt[0, i] > conPt[0, i + 1] ? conPt[0, i] : conPt[0, i + 1];
                    for (int j = i; j <= i + 1; j++)
                    {
                        if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                            return false;
                        if (max > conPt[0, j] && Math.Abs(max - conPt[0, j]) > m_Epsilon2 
                            || min < conPt[0, j] && Math.Abs(min - conPt[0, j]) > m_Epsilon2)
                            return false;
                    }
                    // The single point at index 2 lies between levels and is skipped; the top two
                    // points must share y and sit inside the bottom span.
                    i = i + 3;
                    kzn = conPt[1, i];
                    for (int j = i; j <= i + 1; j++)
                    {
                        if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                            return false;
                        if (max > conPt[0, j] && Math.Abs(max - conPt[0, j]) > m_Epsilon2
                            || min < conPt[0, j] && Math.Abs(min - conPt[0, j]) > m_Epsilon2)
                            return false;
                    }
                    // With (0,0),(100,0),(100,20),(60,50),(0,50) the bottom width 100 equals b, so
                    // b2 = top width 60, w = 40, hadd = full height 50 and hadd2 = 20, the height
                    // of the lone middle point.
                    double d = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                    if (Math.Abs(d - dimens.b) < m_Epsilon2)
                        dimens.b2 = Math.Abs(conPt[0, 4] - conPt[0, 3]);
                    else
                        dimens.b2 = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                    dimens.w = dimens.b - dimens.b2;
                    dimens.hadd = dimens.h;
                    dimens.hadd2 = Math.Abs(conPt[1, 1] - conPt[1, 2]);
                    if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                    if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                    return true;
                }
            }
            else if (size == 6 && !Type1)
            {
                int i = 0;
                double kzn = conPt[1, i];
                // If the two lowest levels are equally wide, the bottom pair sets the span;
                // otherwise the top pair does.
                double d1L = Math.Abs(conPt[0, i] - conPt[0, i + 1]);
                double d2L = Math.Abs(conPt[0, i + 2] - conPt[0, i + 3]);
                double max = 0;
                double min = 0;
                if (Math.Abs(d1L - d2L) < m_Epsilon2)
                {
                    max = conPt[0, i] < conPt[0, i + 1] ? conPt[0, i] : conPt[0, i + 1];
                    min = conPt[0, i] > conPt[0, i + 1] ? conPt[0, i] : conPt[0, i + 1];
                }
                else
                {
                    max = conPt[0, i + 4] < conPt[0, i + 5] ? conPt[0, i + 4] : conPt[0, i + 5];
                    min = conPt[0, i + 4] > conPt[0, i + 5] ? conPt[0, i + 4] : conPt[0, i + 5];
                }

                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                    if (max > conPt[0, j] && Math.Abs(max - conPt[0, j]) > m_Epsilon2
                        || min < conPt[0, j] && Math.Abs(min - conPt[0, j]) > m_Epsilon2)
                        return false;
                }
                // In the second level only the x positions are tested against the span.
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (max > conPt[0, j] && Math.Abs(max - conPt[0, j]) > m_Epsilon2
                        || min < conPt[0, j] && Math.Abs(min - conPt[0, j]) > m_Epsilon2)
                        return false;
                }
                i = i + 2;
                kzn = conPt[1, i];
                for (int j = i; j <= i + 1; j++)
                {
                    if (Math.Abs(kzn - conPt[1, j]) > m_Epsilon2)
                        return false;
                    if (max > conPt[0, j] && Math.Abs(max - conPt[0, j]) > m_Epsilon2
                        || min < conPt[0, j] && Math.Abs(min - conPt[0, j]) > m_Epsilon2)
                        return false;
                }
                // b2 is the top width when the bottom spans b, else the bottom width; hadd and
                // hadd2 are the rises from the bottom to the second and third levels.
                double d = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                if (Math.Abs(d - dimens.b) < m_Epsilon2)
                    dimens.b2 = Math.Abs(conPt[0, 4] - conPt[0, 5]);
                else
                    dimens.b2 = Math.Abs(conPt[0, 0] - conPt[0, 1]);
                dimens.hadd = Math.Abs(conPt[1, 1] - conPt[1, 2]);
                dimens.hadd2 = Math.Abs(conPt[1, 1] - conPt[1, 3]);
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
                // With (0,0),(100,0),(100,20),(80,40),(20,40),(0,20) the sorted x are
                // 0,0,20,80,100,100, so w = 20 and w2 = 20 are the left and right bevel widths, b2
                // = 60 and hadd = hadd2 = 20.
                QuickSortSpec(ref conPt, 0);
                dimens.w = Math.Abs(conPt[0, 0] - conPt[0, 2]);
                dimens.w2 = Math.Abs(conPt[0, 3] - conPt[0, 5]);
                return true;
            }
            return false;
        }
        /// <summary>
        /// Checks the Precast prestressed section
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="dimens">dimensions of section</param>
        /// <returns></returns>
        private bool CheckPrecast(List<REXxyz> contour, REXSectionDimens dimens)
        {
            int size = contour.Count;
            // Unit x axis that each edge direction is compared with.
            REXxyz horizonLine = new REXxyz(1, 0, 0);
            List<REXxyz> bBox = new List<REXxyz>();
            // Only eight-vertex outlines qualify; Analyse calls this when no right angle was
            // found.
            if (size == 8)
            {
                double angle = 0;
                double w = 0;
                double w2 = 0;
                // Two passes: the outline as given, then turned 45° anticlockwise (likeT false),
                // which brings the 45° edges onto the axes.
                for (int j = 0; j < 2; j++)
                {
                    int count = 0;
                    bool maxW = false;
                    List<REXxyz> flat = TransformPtFlat(contour, angle, false);
                    for (int i = 0; i < size; i++)
                    {
                        // The last vertex pairs with the first to close the outline.
                        int bound = (i == size - 1) ? 0 : i + 1;
                        REXxyz pt = flat[i];
                        REXxyz pt2 = flat[bound];
                        REXxyz Vec = UnitVector(SubXYZ(pt2, pt));
                        // |dot| near 1 means a horizontal edge, near 0 a vertical one.
                        if (Math.Abs(Math.Abs(DotProduct(horizonLine, Vec)) - 1) < m_Eps
                            || Math.Abs(DotProduct(horizonLine, Vec)) < m_Eps)
                        {
                            count++;
                            double temp = Length(pt2, pt);
                            // w2 holds the longest axis edge seen over both passes; maxW marks a
                            // pass that raised it, and that pass's rotated box supplies b and h.
                            if (w2 < temp)
                            {
                                w2 = temp;
                                maxW = true;
                            }
                            // w holds the shortest axis edge over both passes, 0 meaning not yet
                            // set.
                            if (w == 0) w = temp;
                            if (w > temp) w = temp;
                        }
                    }
                    // Both orientations must show exactly four axis edges, otherwise the outline
                    // is rejected.
                    if (count != 4) return false;
                    else if (maxW) bBox = this.MarkBoundaryBox(flat);
                    angle = angle + Math.PI / 4;
                }
                // Example: a 100 by 60 box with 10 by 10 corner cuts gives edges 80, 40, 80, 40 in
                // the first pass and four 14.14 edges in the second, so w = 14.14 / √2 = 10, b =
                // 100 and h = 60.
                dimens.w = w / Math.Sqrt(2);
                dimens.w2 = dimens.w;
                // bBox[1] holds the maxima, so these differences are not negative.
                dimens.b = bBox[1].x - bBox[0].x;
                dimens.h = bBox[1].y - bBox[0].y;
                if (m_radArc.Count >= 1) dimens.r = m_radArc[0];
                if (m_radArc.Count >= 2) dimens.r2 = m_radArc[1];
               
                return true;
            }
            return false;
        }
        #endregion

        #region Sub Functions
        /// <summary>
        /// defines boundary box of contour
        /// </summary>
        /// <param name="points">points of contour</param>
        /// <returns></returns>
        private List<REXxyz> MarkBoundaryBox(List<REXxyz> points)
        {
            // Null or empty input gives an empty list, which callers check before indexing.
            List<REXxyz> bBox = new List<REXxyz>();
            if (points != null)
            {
                // ext[0..2] hold running minima of x, y, z and ext[3..5] running maxima, both
                // seeded from the first point.
                double[] ext = new double[6];
                if (points.Count > 0)
                {
                    ext[0] = points[0].x;
                    ext[1] = points[0].y;
                    ext[2] = points[0].z;
                    ext[3] = ext[0];
                    ext[4] = ext[1];
                    ext[5] = ext[2];

                    foreach (REXxyz pt in points)
                    {
                        ext[0] = ext[0] > pt.x ? pt.x : ext[0];
                        ext[1] = ext[1] > pt.y ? pt.y : ext[1];
                        ext[2] = ext[2] > pt.z ? pt.z : ext[2];

                        ext[3] = ext[3] < pt.x ? pt.x : ext[3];
                        ext[4] = ext[4] < pt.y ? pt.y : ext[4];
                        ext[5] = ext[5] < pt.z ? pt.z : ext[5];
                    }
                    // The first element added carries the minima and the second the maxima, so
                    // callers treat element 0 as the lower-left corner and element 1 as the
                    // upper-right one.
                    REXxyz max = new REXxyz(ext[0], ext[1], ext[2]);
                    REXxyz min = new REXxyz(ext[3], ext[4], ext[5]);
                    bBox.Add(max);
                    bBox.Add(min);
                }
            }
            return bBox;
        }
        /// <summary>
        /// Transforms list of points on plane xy
        /// </summary>
        /// <param name="points">list of points</param>
        /// <param name="Ang">angle of turn</param>
        /// <param name="likeT">is it like T-section 
        /// (if it is 4-points return contour to its true position)</param>
        /// <returns></returns>
        private List<REXxyz> TransformPtFlat(List<REXxyz> points, double Ang, bool likeT)
        {
            // Rotates every point; the result keeps the input count and order.
            List<REXxyz> flatContour = new List<REXxyz>();
            for (int i = 0; i < points.Count; i++)
            {
                REXxyz flat = TransformPtFlat(points[i], Ang, likeT);
                flatContour.Add(flat);
            }
            return flatContour;
        }

        /// <summary>
        /// Transforms point to plane xy
        /// </summary>
        /// <param name="points">point</param>
        /// <param name="Ang">angle of turn</param>
        /// <param name="likeT">is it like T-section 
        /// (if it is 4-points return contour to its true position)</param>
        /// <returns></returns>
        private REXxyz TransformPtFlat(REXxyz points, double Ang, bool likeT)
        {
            // likeT true turns clockwise by Ang and false anticlockwise, z unchanged; (1,0) with
            // Ang = π/2 becomes (0,−1) and (0,1) respectively.
            double vCos = Math.Cos(Ang);
            double vSin = Math.Sin(Ang);
            if (likeT)
            {
                return new REXxyz(vCos * points.x + vSin * points.y,
                    -vSin * points.x + vCos * points.y, points.z);
            }
            else return new REXxyz(vCos * points.x - vSin * points.y,
                vSin * points.x + vCos * points.y, points.z);
        }
        /// <summary>
        /// Subtraction of vectors
        /// </summary>
        /// <param name="p1">source point (1)</param>
        /// <param name="p2">sourse point (2)</param>
        /// <returns>point (3)</returns>
        private REXxyz SubXYZ(REXxyz p1, REXxyz p2)
        {
            // p1 minus p2, i.e. the vector from p2 to p1.
            double t0 = p1.x - p2.x;
            double t1 = p1.y - p2.y;
            double t2 = p1.z - p2.z;
            return new REXxyz(t0, t1, t2);
        }
        /// <summary>
        /// Additional of vectors
        /// </summary>
        /// <param name="p1">source point (1)</param>
        /// <param name="p2">sourse point (2)</param>
        /// <returns>point (3)</returns>
        public REXxyz AddXYZ(REXxyz p1, REXxyz p2)
        {
            // Componentwise sum; GetRadArc uses it to step from a point along a direction.
            double t0 = p1.x + p2.x;
            double t1 = p1.y + p2.y;
            double t2 = p1.z + p2.z;
            return new REXxyz(t0, t1, t2);
        }

        /// <summary>
        /// Defines unit vector
        /// </summary>
        /// <param name="vector">vector to be defined</param>
        /// <returns></returns>
        private REXxyz UnitVector(REXxyz vector)
        {
            // A zero-length input returns the zero vector instead of dividing by zero.
            double len = Length(vector);
            if (len != 0)
            {
                double x = vector.x / len;
                double y = vector.y / len;
                double z = vector.z / len;
                return new REXxyz(x, y, z);
            }
            return new REXxyz(0, 0, 0);
        }

        /// <summary>
        /// defines dot product <=> "cos"
        /// </summary>
        /// <param name="Vers1">vector (1)</param>
        /// <param name="Vers2">vector (2)</param>
        /// <returns></returns>
        private double DotProduct(REXxyz Vers1, REXxyz Vers2)
        {
            // For unit vectors this is the cosine of their angle; callers compare its size with 0
            // for perpendicular and 1 for parallel.
            return Vers1.x * Vers2.x + Vers1.y * Vers2.y + Vers1.z * Vers2.z;
        }
        /// <summary>
        /// defines radius of circle contour
        /// </summary>
        /// <param name="points">points of contour</param>
        /// <returns></returns>
        private double MarkRadius(List<REXxyz> points)
        {
            // Fewer than eight points are never taken as a circle.
            if (points.Count >= 8)
            {
                List<REXxyz> bb = MarkBoundaryBox(points);
                // cR is the first point's distance from the box centre and rP the first edge
                // length; every point must match cR and every edge rP within 0.005.
                double cR = MarkRadCirc(points, bb);
                double rP = Length(points[0], points[1]);
                // Despite its name, min here is the centre of the bounding box.
                REXxyz min = new REXxyz(bb[0].x + (bb[1].x - bb[0].x) / 2,
                    bb[0].y + (bb[1].y - bb[0].y) / 2, bb[0].z + (bb[1].z - bb[0].z) / 2);
                for (int i = 0; i < points.Count; i++)
                {
                    // The last point's edge wraps to the first point.
                    int bound = (i == points.Count - 1) ? 0 : i + 1;
                    REXxyz p = points[i];
                    p = SubXYZ(p, min);
                    double lPt = Length(p);
                    double rPpc = Length(points[i], points[bound]);
                    // A mismatch rejects the circle only when the edge leaving that point is
                    // longer than 0.005, so near-duplicate points do not break it.
                    if (Math.Abs(cR - lPt) > m_Epsilon || Math.Abs(rP - rPpc) > m_Epsilon)
                    {
                        if (Math.Abs(rPpc) > m_Epsilon) return 0;
                    }
                }
                // A regular octagon of circumradius 50 centred on the origin gives 50 for every
                // point and equal edges of about 38.27, so 50 is returned.
                return cR;
            }
            return 0;
        }
        /// <summary>
        /// defines angle of polyline
        /// </summary>
        /// <param name="points">points of polyline</param>
        /// <returns></returns>
        private double MarkAngleSection(List<REXxyz> points)
        {
            // Index of the chosen lowest vertex, −1 while none is found.
            int count = -1;
            double ang = 0;
            List<REXxyz> bb = MarkBoundaryBox(points);
            if (bb.Count != 0)
            {
                // A vertex at the box's lower-left corner is taken at once; failing that, the last
                // vertex on the lowest y line is used.
                for (int i = 0; i < points.Count; i++)
                {
                    if (Math.Abs(points[i].x - bb[0].x) < m_Epsilon && Math.Abs(points[i].y - bb[0].y) < m_Epsilon)
                    {
                        count = i;
                        break;
                    }
                    else if (Math.Abs(points[i].y - bb[0].y) < m_Epsilon)
                        count = i;
                }
                if (count != -1)
                {
                    // Neighbours before and after the chosen vertex, wrapping at both ends.
                    int count1 = (count > 0) ? count - 1 : points.Count - 1;
                    int count2 = (count == points.Count - 1) ? 0 : count + 1;
                    // If the previous neighbour lies to the right, the edge towards it sets the
                    // angle.
                    if (Math.Abs(points[count].y - bb[0].y) < m_Epsilon && points[count1].x - points[count].x > m_Epsilon)
                    {
                        REXxyz PVec1 = UnitVector(SubXYZ(points[count1], points[count]));
                        // z is dropped so the angle is measured in the xy plane.
                        PVec1.z = 0;
                        PVec1 = UnitVector(PVec1);
                        REXxyz horizon = new REXxyz(1, 0, 0);
                        // The neighbour is to the right and not lower, so acos gives a value in
                        // [0, π/2); above π/4 a quarter turn is taken off, so an edge at 60°
                        // yields −30° and the smaller rotation is used.
                        ang = Math.Acos(PVec1.x * horizon.x + PVec1.y * horizon.y + PVec1.z * horizon.z);
                        if (ang > Math.PI / 4)
                            ang -= Math.PI / 2;
                    }
                    else if (Math.Abs(points[count].y - bb[0].y) < m_Epsilon && points[count2].x - points[count].x > m_Epsilon)
                    {
                        REXxyz pVec = UnitVector(SubXYZ(points[count2], points[count]));
                        REXxyz horizon = new REXxyz(1, 0, 0);
                        ang = Math.Acos(pVec.x * horizon.x + pVec.y * horizon.y + pVec.z * horizon.z);
                        if (ang > Math.PI / 4)
                            ang -= Math.PI / 2;
                    }
                }
            }
            // 0 when the lowest vertex has no neighbour to its right.
            return ang;
        }
        /// <summary>
        /// defines the radius of circle contour
        /// </summary>
        /// <param name="points"></param>
        /// <param name="bBox"></param>
        /// <returns></returns>
        private double MarkRadCirc(List<REXxyz> points, List<REXxyz> bBox)
        {
            // The first point, shifted by the box centre, gives the radius as its distance from
            // that centre.
            REXxyz center = points[0];
            REXxyz min = new REXxyz(bBox[0].x + (bBox[1].x - bBox[0].x) / 2,
                    bBox[0].y + (bBox[1].y - bBox[0].y) / 2, bBox[0].z + (bBox[1].z - bBox[0].z) / 2);
            center = SubXYZ(center, min);
            return Length(center);
        }
        /// <summary>
        ///  defines the distance between 2 points
        /// </summary>
        /// <param name="p1">point 1</param>
        /// <param name="p2">point 2</param>
        /// <returns></returns>
        private double Length(REXxyz p1, REXxyz p2)
        {
            // Euclidean distance between the points in three dimensions.
            double e1 = p1.x - p2.x;
            double e2 = p1.y - p2.y;
            double e3 = p1.z - p2.z;
            return Math.Sqrt(e1 * e1 + e2 * e2 + e3 * e3);
        }
        /// <summary>
        /// defines the length of vector
        /// </summary>
        /// <param name="vector">vector</param>
        /// <returns></returns>
        private double Length(REXxyz vector)
        {
            // Euclidean norm of the vector.
            double v0 = vector.x;
            double v1 = vector.y;
            double v2 = vector.z;
            return Math.Sqrt(v0 * v0 + v1 * v1 + v2 * v2);
        }
        /// <summary>
        /// Converts the contour to verticies
        /// </summary>
        /// <param name="contour">contour of section</param>
        /// <param name="vContour">vertex contour of section</param>
        /// <param name="analizeType">type of analize</param>
        /// <returns></returns>
        private int ToVertexContour(List<REXxyz> contour, List<REXxyz> vContour, REXAnalizeType analizeType)
        {
           
            // Counts only corners added at right angles; other corners go into vContour uncounted.
            int Count = 0;
            // Index of the last point; lowered below when the outline repeats its first point at
            // the end.
            int cntContour = contour.Count() - 1;
            // The walk starts at the end point of the longest edge, so the first vertex has a
            // straight incoming edge and the walk does not begin inside an arc.
            int indLongLine = StartIndex(contour);
            // m_radArc is class state read later by the shape tests, so radii from an earlier call
            // are cleared first.
            m_radArc.Clear();
            vContour.Clear();
            // A circle-like outline is never collapsed into arcs; each of its vertices becomes an
            // uncounted corner.
            if (MarkRadius(contour) != 0) analizeType = REXAnalizeType.ONLY_LINE;
            // A closing point equal to the first one is dropped, so the start is not processed as
            // two vertices.
            if (CheckTheSamePoint(contour[0], contour[cntContour]))
                cntContour--;
            // Each vertex is visited once, in order, offset to begin at the long edge's end.
            for (int indStartIn = 0; indStartIn <= cntContour; indStartIn++)
            {
                #region vertexes
                // cntIn is the current vertex, cntIn2 the next and cntInP the previous, all
                // wrapped; with 6 points, offset 4 and step 3 they are 1, 2 and 0.
                int cntIn = GetIndxSect(cntContour + 1, indStartIn + indLongLine);
                int cntIn2 = GetIndxSect(cntContour + 1, cntIn + 1);
                int cntInP = GetIndxSect(cntContour + 1, cntIn - 1);
                #endregion

                #region Vector of section's lines
                REXxyz vIn = SubXYZ(contour[cntIn2], contour[cntIn]);
                REXxyz vInP = SubXYZ(contour[cntIn], contour[cntInP]);
                // Length of the outgoing segment, the reference length when an arc is followed.
                double lenPrev = Length(vIn);

                vIn = UnitVector(vIn);
                vInP = UnitVector(vInP);
                #endregion

                #region Checks
                // Incoming and outgoing edges perpendicular: a right-angle corner, counted if it
                // was added.
                if (Math.Abs(DotProduct(vIn, vInP)) < m_Epsilon2)
                {
                    if (AddContour(vContour, contour[cntIn]))
                        Count++;
                }
                else if (Math.Abs(Math.Abs(DotProduct(vIn, vInP)) - 1) > m_Epsilon2)
                {
                    // Neither perpendicular nor collinear; collinear vertices are skipped without
                    // being stored.
                    if (analizeType == REXAnalizeType.WITH_PROBABLE_ARC)
                    {
                        // An arc is taken to be a run of segments of equal length, measured
                        // against the first one.
                        double lenPrev1 = lenPrev;
                        // Scan forward until a segment runs perpendicular to the incoming edge,
                        // marking where the arc has turned a right angle; if the scan ends without
                        // such a segment or a length change, nothing is added.
                        for (int indStartIn1 = indStartIn + 1; indStartIn1 <= cntContour; indStartIn1++)
                        {
                            int bb = GetIndxSect(cntContour + 1, indStartIn1 + indLongLine);
                            cntIn2 = GetIndxSect(cntContour + 1, bb + 1);
                            vIn = SubXYZ(contour[cntIn2], contour[bb]);
                            lenPrev = Length(vIn);
                            vIn = UnitVector(vIn);

                            if (Math.Abs(DotProduct(vIn, vInP)) < m_Epsilon2)
                            {
                                REXxyz pt11;
                                // The corner is rebuilt where the straight incoming line meets the
                                // straight line leaving the arc.
                                PointCorssLine2D(contour[cntInP], contour[cntIn], contour[bb], contour[cntIn2], false, out pt11);
                                if (AddContour(vContour, pt11))
                                    Count++; // insert point in list
                                // Radius from the arc's start, its end and the leaving direction;
                                // values within 0.00001 of one already stored are kept once.
                                double rad = GetRadArc(contour[cntIn], contour[bb], vIn);
                                if (!this.ListContains(m_radArc, rad)) m_radArc.Add(rad);
                                // Jump to the arc's end vertex; the outer loop's increment then
                                // moves past it.
                                indStartIn = indStartIn1;
                                break;
                            }
                            else if (Math.Abs(lenPrev1 - lenPrev) > m_Epsilon2)
                            {
                                // A segment of different length means no uniform arc, so the
                                // vertex is kept as an uncounted corner.
                                AddContour(vContour, contour[cntIn]);
                                break;
                            }
                        }
                    }
                    else AddContour(vContour, contour[cntIn]);
                }
                #endregion
            }
            // Number of counted right-angle corners, which can be smaller than vContour.Count.
            return Count;
        }
        
        /// <summary>
        /// Defines the index of path's beginning
        /// </summary>
        /// <param name="contour">section's contour</param>
        /// <returns></returns>
        private int StartIndex(List<REXxyz> contour)
        {
            // Empty input returns 0; ties keep the first longest edge because the comparison is
            // strict.
            int result = 0;
            double lenLong = 0;
            for (int indStartIn = 0; indStartIn <= contour.Count - 1; indStartIn++)
            {
                int cntIn2 = (indStartIn == contour.Count - 1) ? 0 : indStartIn + 1;
                double lenPrev = Length(contour[indStartIn], contour[cntIn2]);
                if (lenLong < lenPrev)
                {
                    lenLong = lenPrev;
                    // The end point of the edge is stored, the closing edge from the last point to
                    // the first included.
                    result = cntIn2;
                }
            }
            return result;
        }
        /// <summary>
        /// Defines the arc of curve
        /// </summary>
        /// <param name="pt1">start point</param>
        /// <param name="pt2">end point</param>
        /// <param name="vect2">vector for end point</param>
        /// <returns></returns>
        private double GetRadArc(REXxyz pt1, REXxyz pt2, REXxyz vect2)
        {
            // Chord direction from the arc start to its end.
            REXxyz vect1 = SubXYZ(pt2, pt1);
            REXxyz vect2n = new REXxyz(vect2.x, vect2.y, vect2.z);
            vect1 = UnitVector(vect1);
            vect2n = UnitVector(vect2n);
            // Turning the chord and the end tangent by a quarter turn gives the perpendicular
            // bisector's direction and the end normal, both of which pass through the arc centre.
            vect1 = TransformPtFlat(vect1, Math.PI / 2, false);
            vect2n = TransformPtFlat(vect2n, Math.PI / 2, false);
            // Midpoint of the chord, where the bisector starts.
            REXxyz pt11 = new REXxyz(pt1.x + (pt2.x - pt1.x) / 2, pt1.y + (pt2.y - pt1.y) / 2, pt1.z + (pt2.z - pt1.z) / 2);
            REXxyz pt12 = AddXYZ(pt11, vect1);
            REXxyz pt21 = pt2;
            REXxyz pt22 = AddXYZ(pt21, vect2n);
            REXxyz ptRes;
            // The two lines meet at the centre, so the distance to the end point is the radius.
            // Start (0,0), end (10,10) and end direction (0,1) give the bisector through (5,5)
            // along (−1,1) and the normal along (−1,0) meeting at (0,10), radius 10.
            PointCorssLine2D(pt11, pt12, pt21, pt22, false, out ptRes);
            return Length(ptRes, pt2);
        }
        /// <summary>
        /// add point in list of verticies
        /// </summary>
        /// <param name="contour">list of verticies</param>
        /// <param name="pt">point</param>
        /// <returns></returns>
        private bool AddContour(List<REXxyz> contour, REXxyz pt)
        {
            // Only the first stored point is compared, which rejects the corner that brings the
            // walk back to the start; the return value lets the caller count only points actually
            // added.
            if (contour.Count != 0)
            {
                if (!CheckTheSamePoint(contour[0], pt))
                {
                    contour.Add(pt);
                    return true;
                }
                return false;
            }
            contour.Add(pt);
            return true;
        }
        /// <summary>
        /// Checks the same point
        /// </summary>
        /// <param name="pt1">point (1)</param>
        /// <param name="pt2">point (2)</param>
        /// <returns></returns>
        private bool CheckTheSamePoint(REXxyz pt1, REXxyz pt2)
        {
            // Coincidence is tested per axis within 0.005, a box test rather than a distance.
            if (Math.Abs(pt1.x - pt2.x) < m_Epsilon
                && Math.Abs(pt1.y - pt2.y) < m_Epsilon
                 && Math.Abs(pt1.z - pt2.z) < m_Epsilon)
                return true;
            return false;
        }
        /// <summary>
        /// Defines the point of intersection
        /// </summary>
        /// <param name="P11Line">start point (1)</param>
        /// <param name="P12Line">end point (1)</param>
        /// <param name="P21Line">start point (2)</param>
        /// <param name="P22Line">end point (2)</param>
        /// <param name="CheckCommon">check common point</param>
        /// <param name="PtCross">point of intersection</param>
        /// <returns></returns>
        private bool PointCorssLine3D(REXxyz P11Line, REXxyz P12Line, REXxyz P21Line, REXxyz P22Line, bool CheckCommon, out REXxyz PtCross)
        {
            // Finds the closest points between the two lines and returns their midpoint, which
            // equals the intersection when the lines meet.
            PtCross = new REXxyz();
            REXxyz Vec1 = SubXYZ(P12Line, P11Line);
            REXxyz Vec2 = SubXYZ(P22Line, P21Line);
            Vec1 = UnitVector(Vec1);
            Vec2 = UnitVector(Vec2);
            // Lines within 0.005 of parallel give false.
            if (Math.Abs(Math.Abs(DotProduct(Vec1, Vec2)) - 1) < m_Epsilon) return false;
            double ax = P12Line.x - P11Line.x;
            double ay = P12Line.y - P11Line.y;
            double az = P12Line.z - P11Line.z;
            double bx = P22Line.x - P21Line.x;
            double by = P22Line.y - P21Line.y;
            double bz = P22Line.z - P21Line.z;
            double cx = P11Line.x - P21Line.x;
            double cy = P11Line.y - P21Line.y;
            double cz = P11Line.z - P21Line.z;
            // a and c are squared direction lengths, b their dot product, d and e projections of
            // the start offset; D = a·c − b² is zero only for parallel directions.
            double a = ax * ax + ay * ay + az * az;
            double b = ax * bx + ay * by + az * bz;
            double c = bx * bx + by * by + bz * bz;
            double d = ax * cx + ay * cy + az * cz;
            double e = bx * cx + by * cy + bz * cz;
            double D = a * c - b * b;
            double sc = 0, sN = 0, sD = D;
            double tc = 0, tN = 0, tD = D;
            if (D == 0)
            {
                sN = 0.0;
                sD = 1.0;
                tN = e;
                tD = c;
            }
            else
            {
                sN = (b * e - c * d);
                tN = (a * e - b * d);
                // The parameter on the first line is held within [0, 1], and the second line's
                // parameter is recomputed for the clamped value.
                if (sN < 0.0)
                {
                    sN = 0.0;
                    tN = e;
                    tD = c;
                }
                else if (sN > sD)
                {
                    sN = sD;
                    tN = e + b;
                    tD = c;
                }
            }
            if (sN == 0.0) sc = 0.0;
            else sc = sN / sD;
            if (tN == 0.0) tc = 0.0;
            else tc = tN / tD;
            // Midpoint of the closest point on each line.
            PtCross.x = ((P11Line.x + (sc * ax)) + (P21Line.x + (tc * bx))) * 0.5;
            PtCross.y = ((P11Line.y + (sc * ay)) + (P21Line.y + (tc * by))) * 0.5;
            PtCross.z = ((P11Line.z + (sc * az)) + (P21Line.z + (tc * bz))) * 0.5;
            if (CheckCommon)
            {
                if (!(PointOnLine(P11Line, P12Line, PtCross) && PointOnLine(P21Line, P22Line, PtCross)))
                    return false;
            }
            return true;
        }
        /// <summary>
        /// Defines the point of intersection
        /// </summary>
        /// <param name="P11Line">start point (1)</param>
        /// <param name="P12Line">end point (1)</param>
        /// <param name="P21Line">start point (2)</param>
        /// <param name="P22Line">end point (2)</param>
        /// <param name="CheckCommon">check common point</param>
        /// <param name="PtCross">point of intersection</param>
        /// <returns></returns>
        private bool PointCorssLine2D(REXxyz P11Line, REXxyz P12Line, REXxyz P21Line, REXxyz P22Line, bool CheckCommon, out REXxyz PtCross)
        {
            double Xpt = 0, Ypt = 0;
            REXxyz Vec1 = SubXYZ(P12Line, P11Line);
            REXxyz Vec2 = SubXYZ(P22Line, P21Line);
            Vec1 = UnitVector(Vec1);
            Vec2 = UnitVector(Vec2);
            PtCross = new REXxyz();
            // Lines within 0.00001 of parallel give false, with PtCross left as a new default
            // point.
            if (Math.Abs(Math.Abs(DotProduct(Vec1, Vec2)) - 1) < m_Eps) return false;
            // Each line becomes slope and intercept; (0,0) marks a near-vertical line but also a
            // horizontal line through y = 0, so the branches below tell them apart by the
            // direction's x component.
            double[] prm1 = GetParamLine(P11Line, P12Line);
            double[] prm2 = GetParamLine(P21Line, P22Line);
            if ((prm1[0] != 0 || prm1[1] != 0) && (prm2[0] != 0 || prm2[1] != 0))
            {
                #region
                // Neither line marked: solve k1·x + b1 = k2·x + b2; y = x and y = −x + 10 meet at
                // (5,5).
                Xpt = (prm2[1] - prm1[1]) / (prm1[0] - prm2[0]);
                Ypt = (prm1[0] * Xpt) + prm1[1];
                #endregion
            }
            #region
            else if (prm1[0] == 0 && prm1[1] == 0 && prm2[0] == 0 && prm2[1] == 0)
            {
                // Both marked: one is horizontal on y = 0 and the other vertical; x comes from the
                // vertical one and y from the horizontal one.
                if (Math.Abs(Math.Abs(Vec1.x) - 1) < m_Eps)
                {
                    Xpt = P21Line.x;
                    Ypt = P11Line.y;
                }
                else
                {
                    Xpt = P11Line.x;
                    Ypt = P21Line.y;
                }
            }
            #endregion
            else if (prm1[0] == 0 && prm1[1] == 0)
            {
                #region
                // Only the first line marked: if horizontal, y comes from it and x is solved on
                // the second line when its slope is non-zero; if vertical, x comes from it and y
                // from the second line.
                if (Math.Abs(Math.Abs(Vec1.x) - 1) < m_Eps)
                {
                    Ypt = P11Line.y;
                    if (prm2[0] != 0)
                        Xpt = (Ypt - (prm2[1])) / prm2[0];
                }
                else
                {
                    Xpt = P11Line.x;
                    Ypt = (prm2[0] * Xpt) + prm2[1];
                }
                #endregion
            }
            else if (Math.Abs(Math.Abs(Vec2.x) - 1) < m_Eps)
            {
                #region
                // Second line marked and horizontal: y comes from it and x is solved on the first
                // line when its slope is non-zero.
                Ypt = P21Line.y;
                if (prm1[0] != 0)
                    Xpt = (Ypt - (prm1[1])) / prm1[0];
                #endregion
            }
            else
            {
                #region
                // Second line marked and vertical: x comes from it and y from the first line.
                Xpt = P21Line.x;
                Ypt = (prm1[0] * Xpt) + prm1[1];
                #endregion
            }
            // The result takes its z from the first line's start point.
            PtCross.x = Xpt; PtCross.y = Ypt; PtCross.z = P11Line.z;
            // Optionally both segments, not just their lines, must contain the point.
            if (CheckCommon)
            {
                if (!PointOnLine(P11Line, P12Line, PtCross)) return false;
                if (!PointOnLine(P21Line, P22Line, PtCross)) return false;
            }
            return true;
        }
        /// <summary>
        /// Defines parameters of line
        /// </summary>
        /// <param name="P1">point 1 of line</param>
        /// <param name="P2">point 2 of line</param>
        /// <returns></returns>
        private double[] GetParamLine(REXxyz P1, REXxyz P2)
        {
            // A change in x of 0.00001 or less counts as vertical and returns (0,0).
            double k = 0;
            double b = 0;
            double dX = P2.x - P1.x;
            double dY = P2.y - P1.y;
            if (Math.Abs(dX) > m_Eps)
            {
                k = dY / dX; b = P1.y - (k * P1.x);
            }
            return new double[2] { k, b };
        }
        /// <summary>
        /// Checks weather point belongs the line
        /// </summary>
        /// <param name="P1Line">point 1 of line</param>
        /// <param name="P2Line">point 2 of line</param>
        /// <param name="Pt">point to be checked</param>
        /// <returns></returns>
        private bool PointOnLine(REXxyz P1Line, REXxyz P2Line, REXxyz Pt)
        {
            // t stays −1 when the segment is shorter than 0.005 along every axis, which returns
            // false.
            double t = -1;
            REXxyz V = this.SubXYZ(P2Line, P1Line);
            // The parameter is measured along the first axis with enough extent.
            if (Math.Abs(V.x) > m_Epsilon) t = (Pt.x - P1Line.x) / V.x;
            else if (Math.Abs(V.y) > m_Epsilon) t = (Pt.y - P1Line.y) / V.y;
            else if (Math.Abs(V.z) > m_Epsilon) t = (Pt.z - P1Line.z) / V.z;
            // The parameter must lie in [0, 1] within 0.005.
            if (t > 0 || Math.Abs(t) < m_Epsilon)
            {
                if (t < 1 || Math.Abs(t - 1) < m_Epsilon)
                {
                    // The point at that parameter is rebuilt and compared in all three
                    // coordinates; segment (0,0)–(10,0) and point (5,3) give t = 0.5 and (5,0),
                    // which differs in y, so false.
                    V.x = P1Line.x + t * V.x;
                    V.y = P1Line.y + t * V.y;
                    V.z = P1Line.z + t * V.z;
                    return CheckTheSamePoint(V, Pt);
                }
            }
            return false;
            
        }
        #region QuickSort
        /// <summary>
        /// Sorts the array of values
        /// </summary>
        /// <param name="d">array</param>
        private void QuickSort(ref double[] d)
        {
            // Sorts the whole array ascending, in place.
            QuickSort(ref d, d.GetLowerBound(0), d.GetUpperBound(0));
        }
        private void QuickSort(ref double[] d, int MinIndx, int MaxIndx)
        {
            int i = MinIndx;
            int j = MaxIndx;
            // The range's first element is the pivot; i and j move inward and swap out-of-place
            // pairs.
            double x = d[MinIndx];
            do
            {
                while (d[i] < x) i++;
                while (x < d[j]) j--;

                if (i <= j)
                {
                    double tmv = d[i];
                    d[i] = d[j];
                    d[j] = tmv;
                    i++;
                    j--;
                }
            } while (i <= j);
            // Each side of the split is sorted recursively while it holds more than one element.
            if (MinIndx < j)
                QuickSort(ref d, MinIndx, j);
            if (i < MaxIndx)
                QuickSort(ref d, i, MaxIndx);
        }
        /// <summary>
        /// Sorts the array of values of size (2*n)
        /// </summary>
        /// <param name="d">array</param>
        /// <param name="Indx">division condition</param>
        private void QuickSortSpec(ref double[,] d, int Indx)
        {
            // Sorts the columns of a two-row array by row Indx, so 1 orders points by y and 0 by
            // x.
            QuickSortSpec(ref d, Indx, d.GetLowerBound(1), d.GetUpperBound(1));
        }
        /// <summary>
        /// Sorts the array of values of size (2*n)
        /// recursive
        /// </summary>
        /// <param name="d"></param>
        /// <param name="Indx"></param>
        /// <param name="MinIndx"></param>
        /// <param name="MaxIndx"></param>
        private void QuickSortSpec(ref double[,] d, int Indx, int MinIndx, int MaxIndx)
        {
            int i = MinIndx; int j = MaxIndx;
            // The first column of the range supplies the pivot value.
            double x = d[Indx, MinIndx];

            do
            {
                while (d[Indx, i] < x) i++;
                while (x < d[Indx, j]) j--;

                if (i <= j)
                {
                    // Every row is swapped, so a point's x and y stay in the same column; points
                    // with equal keys may change order.
                    for (int k = d.GetLowerBound(0); k <= d.GetUpperBound(0); k++)
                    {
                        double tmv = d[k, i];
                        d[k, i] = d[k, j];
                        d[k, j] = tmv;
                    }
                    i++;
                    j--;
                }
            } while (i <= j);
            // Recurse on the left and right parts while they hold more than one column.
            if (MinIndx < j) QuickSortSpec(ref d, Indx, MinIndx, j);
            if (i < MaxIndx) QuickSortSpec(ref d, Indx, i, MaxIndx);
        }
        #endregion
        /// <summary>
        /// Defines whether the value exists
        /// </summary>
        /// <param name="listObj">list</param>
        /// <param name="d">value</param>
        /// <returns></returns>
        private bool ListContains(List<double> listObj, double d)
        {
            for (int i = 0; i < listObj.Count; i++)
            {
                // Values within 0.00001 of an entry count as present.
                if (Math.Abs(listObj[i]- d)<m_Eps) return true;
            }
            return false;
        }
        /// <summary>
        /// Defines the index in periodic sequence.
        /// </summary>
        /// <param name="pointsSize">Points size</param>
        /// <param name="IndxOut">Outside index</param>
        /// <returns></returns>
        public static int GetIndxSect(int pointsSize, int IndxOut)
        {
            // Integer division truncates toward zero before Floor, so Period is the true floor
            // only for non-negative indices.
            int Period = (int)Math.Floor((double)(IndxOut / pointsSize));
            if (IndxOut >= 0)
            {
                // For non-negative input this yields IndxOut mod pointsSize; with size 6, index 8
                // gives 2 and index 6 gives 0.
                IndxOut = IndxOut + 1;
                IndxOut = IndxOut - Period * pointsSize;
                if (IndxOut == 0) IndxOut = 1;
                IndxOut = IndxOut - 1;
            }
            else
            {
                // Negative input adds one period; with size 6, −1 gives 5, and callers in this
                // class pass at least −1.
                Period = Period + 1;
                IndxOut = IndxOut + Period * pointsSize;
            }
            // Any index still negative returns 0.
            if (IndxOut >= 0) return IndxOut; else return 0;
        }
        #endregion

    }
}
