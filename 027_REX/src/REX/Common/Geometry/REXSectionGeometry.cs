using System;
using System.Collections.Generic;

namespace REX.Common.Geometry
{
    public class REXSectionGeometry
    {
        /// <summary>
        /// Coarsest tolerance. It is used for point coincidence, the circle test, picking the
        /// reference corner in RotateContourIsOr, and segment membership in checkLine.
        /// </summary>
        private const double _precBig = 0.005;
        /// <summary>
        /// Middle tolerance. It is used for equal heights within a level, equal level widths,
        /// perpendicular or straight-through dot products, and equal chord lengths in the arc scan.
        /// </summary>
        private const double _precSmall = 0.0001;
        /// <summary>
        /// Finest tolerance. It is used for parallel lines in intersectLines, vertical-line
        /// detection in getkTgLine, axis-aligned edges in isIncline, radius de-duplication and the
        /// C web-side test.
        /// </summary>
        private const double _precEpsilon = 0.00001;

        /// <summary>
        /// Result of the last Analyse call; it is null before the first call and replaced as a
        /// whole on each later one.
        /// </summary>
        protected REXSectionParams      m_sectionParams;

        public REXSectionGeometry()
        {

        }

        /// <summary>
        /// Distinct arc radii in the order prepareContour meets them. The list is cleared at the
        /// start of every Analyse, and each shape test copies its first two entries into dimens.r
        /// and dimens.r2.
        /// </summary>
        private List<double> m_radii = new List<double>();

        /// <summary>
        /// Returns false only when the type stays NULL, which includes an empty contour. The
        /// caller's list is only read, never changed.
        /// </summary>
        public bool Analyse(List<REXxyz> contour, REXAnalizeType anlizeType)
        {
            double angl = 0;
            bool turned = false;
            List<REXxyz> outContour = new List<REXxyz>();
            // NULL means nothing matched. The type is not reset between the two passes, so an
            // OTHER from pass 0 survives into pass 1 when nothing matches there.
            REXSectionType type = REXSectionType.NULL;
            // One dimension object is shared by every test in both passes. Each failing test
            // returns during its level checks before writing anything, except isCircle, which
            // always overwrites rad.
            REXSectionDimens dimens = new REXSectionDimens();

            if (contour.Count > 0)
            {
                // s counts right-angle corners, including corners rebuilt from arcs; other kept
                // vertices are not counted. For example, an L gives 6 and a plain rectangle gives
                // 4.
                int s = prepareContour(contour, outContour, anlizeType);
                // With no right-angle corner there is no edge to align, so the angle stays 0.
                if (s > 0)
                {
                    // The angle lies in (-π/4, π/4]; rotating clockwise by it lays the reference
                    // edge along X.
                    angl = RotateContourIsOr(outContour);
                }

                double oldB = 0;
                double oldH = 0;

                // Pass 0 uses the measured angle and pass 1 a quarter turn more. A shape whose
                // levels run vertically, such as a T lying on its side, is therefore tested a
                // second time stood upright.
                for (int k = 0; k < 2; k++)
                {
                    // A fresh rotated copy is made each pass; outContour keeps its own orientation
                    // and is what gets stored.
                    List<REXxyz> section = RotateContour(outContour, angl, true);

                    // Bounding width and height of the rotated copy. Several tests compare a
                    // level's width with b to tell which way up the shape lies.
                    dimens.b = GetRect_B(section);
                    dimens.h = GetRect_H(section);

                    // The circle test runs before every s-based test and needs at least eight
                    // points, so any s can end up as a circle.
                    if (isCircle(section, dimens))
                    {
                        type = REXSectionType.CIRCLE;
                    }
                    else if (s == 4 && section.Count == 4)
                    {
                        // Four square corners and no other kept vertex.
                        type = REXSectionType.RECTANGLE;
                    }
                    else if (s == 6 && isLSection(section, dimens, ref turned))
                    {
                        // Six square corners and six points: levels of 2, 2 and 2.
                        type = REXSectionType.L_SECTION;
                    }
                    else if (s == 8 && isTSection(section, true, dimens, ref turned))
                    {
                        // With eight square corners T is tried before C; both need eight points
                        // but expect levels of 2-4-2 and 2-2-2-2 respectively.
                        type = REXSectionType.T_SECTION;
                    }
                    else if (s == 8 && isCSection(section, true, dimens, ref turned))
                    {
                        // Reached only when the 2-4-2 level pattern of a T failed.
                        type = REXSectionType.C_SECTION;
                    }
                    else if (s == 4 && isTSection(section, false, dimens, ref turned))
                    {
                        // s == 4 with eight points fits a T whose web faces slope: only the four
                        // outer flange corners are square, so the test runs with straight = false
                        // and averages the web thickness.
                        type = REXSectionType.T_SECTION;
                    }
                    else if (s == 12 && isTTSection(section, true, dimens, ref turned))
                    {
                        // Twelve square corners in levels of 4-6-2 or 2-6-4.
                        type = REXSectionType.TT_SECTION;
                    }
                    else if (s == 4 && isTTSection(section, false, dimens, ref turned))
                    {
                        // A double tee with sloped web faces keeps only its four flange corners
                        // square.
                        type = REXSectionType.TT_SECTION;
                    }
                    else if (s == 12 && isISection(section, dimens, ref turned))
                    {
                        // Twelve square corners that did not fit the double tee pattern are tried
                        // as levels of 2-4-4-2.
                        type = REXSectionType.I_SECTION;
                    }
                    else if (s == 3 && isTrapecium(section, true, dimens))
                    {
                        // Three square corners with five points: one sloped edge cuts off a
                        // corner.
                        type = REXSectionType.TRAPEZIUM;
                    }
                    else if (s == 2 && isTrapecium(section, false, dimens))
                    {
                        // Two square corners with six points, tested with the six-point layout.
                        type = REXSectionType.TRAPEZIUM;
                    }
                    else if (s == 0 && isIncline(section, dimens))
                    {
                        // With no square corner at all, an eight-point outline with four
                        // axis-aligned edges and four more at 45 degrees is reported as a
                        // rectangle.
                        type = REXSectionType.RECTANGLE;
                    }
                    else if (k == 0 && section.Count > 2)
                    {
                        // OTHER is assigned only in pass 0, and only for an outline of three or
                        // more points.
                        type = REXSectionType.OTHER;
                    }


                    // A recognised shape ends the loop. Otherwise pass 0 remembers b and h if the
                    // shape was OTHER and adds a quarter turn. In pass 1, a leftover OTHER
                    // restores the pass-0 b, h and angle, and a NULL takes the quarter turn back,
                    // so an unrecognised result reports the pass-0 angle.
                    if (type != REXSectionType.NULL && type != REXSectionType.OTHER)
                    {
                        break;
                    }
                    else if (k == 0 && type == REXSectionType.OTHER)
                    {
                        oldB = dimens.b;
                        oldH = dimens.h;
                        angl += (Math.PI / 2);
                    }
                    else if (type == REXSectionType.OTHER)
                    {
                        dimens.b = oldB;
                        dimens.h = oldH;
                        angl -= (Math.PI / 2);
                    }
                    else if (k == 0)
                    {
                        angl += (Math.PI / 2);
                    }
                    else if (k == 1)
                    {
                        angl -= (Math.PI / 2);
                    }
                }
            }

            m_sectionParams = new REXSectionParams();
            m_sectionParams.type = type;
            m_sectionParams.turned = turned;
            m_sectionParams.angle = angl;
            m_sectionParams.Dimens = dimens;
            // A circle stores the caller's own list object, not a copy; every other result stores
            // the simplified corner list.
            m_sectionParams.Contour = (type == REXSectionType.CIRCLE) ? contour : outContour;

            return (type == REXSectionType.NULL) ? false : true;
        }

        /// <summary>
        /// Null until Analyse has run.
        /// </summary>
        public REXSectionParams Params
        {
            get { return m_sectionParams; }
        }

        /// <summary>
        /// Width of the axis-aligned bounding box; 0 for an empty section.
        /// </summary>
        protected double GetRect_B(List<REXxyz> section)
        {
            List<REXxyz> bounds = GetRectangleBounds(section);
            if (bounds.Count > 0)
            {
                REXxyz min = bounds[0];
                REXxyz max = bounds[1];
                return Math.Abs(min.x - max.x);
            }
            return 0;
        }

        /// <summary>
        /// Height of the axis-aligned bounding box; 0 for an empty section.
        /// </summary>
        protected double GetRect_H(List<REXxyz> section)
        {
            List<REXxyz> bounds = GetRectangleBounds(section);
            if (bounds.Count > 0)
            {
                REXxyz min = bounds[0];
                REXxyz max = bounds[1];
                return Math.Abs(min.y - max.y);
            }
            return 0;
        }

        #region --------------------  Circle  -------------------------------------

        /// <summary>
        /// Writes the testCircle radius into dimens.rad on every call, so a failed test leaves rad
        /// at 0.
        /// </summary>
        private bool isCircle(List<REXxyz> section, REXSectionDimens dimens)
        {
            dimens.rad = testCircle(section);
            return (dimens.rad != 0) ? true : false;
        }

        #endregion

        #region --------------------  L  -------------------------------------


        /// <summary>
        /// Accepts six points in three levels of two. If the lowest level spans the full width b,
        /// the horizontal leg is at the bottom and tw, tf, bf and w are set; otherwise the turned
        /// fields are set. Example: (0,0),(100,0),(100,10),(10,10),(10,80),(0,80) has levels at y
        /// 0, 10 and 80 and gives tw 10, tf 10, bf 100 and w 90.
        /// </summary>
        private bool isLSection(List<REXxyz> section, REXSectionDimens dimens, ref bool turned)
        {
            int count = section.Count;

            // Row 0 holds x and row 1 holds y, so sortABCD can move whole columns and keep each
            // pair together.
            double[,] coords = new double[2, count];

            for (int i = 0; i < count; i++)
            {
                coords[0, i] = section[i].x;
                coords[1, i] = section[i].y;
            }
            // Sorts columns by y ascending. The x order inside a level is arbitrary, so widths are
            // taken with Math.Abs.
            sortABCD(ref coords, 1);

            if (count == 6)
            {
                // Each level's points must lie within _precSmall of the level's first y; any
                // mismatch rejects the shape.
                int pos = 0;
                double y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }


                // The width of the lowest level decides which way up the L lies.
                double width = Math.Abs(coords[0, 0] - coords[0, 1]);
                if (Math.Abs(width - dimens.b) < _precSmall)
                {
                    turned = false;
                    dimens.tw = Math.Abs(coords[0, 4] - coords[0, 5]);
                    // tf is the height from the bottom level to the middle level, the thickness of
                    // the horizontal leg.
                    dimens.tf = Math.Abs(coords[1, 0] - coords[1, 2]);
                    dimens.bf = dimens.b;
                    dimens.w = dimens.b - dimens.tw;
                }
                else
                {
                    turned = true;
                    dimens.tw = Math.Abs(coords[0, 0] - coords[0, 1]);
                    // Height from the middle level to the top level, the leg thickness with the
                    // shape turned.
                    dimens.tf2 = Math.Abs(coords[1, 4] - coords[1, 2]);
                    dimens.bf2 = dimens.b;
                    dimens.w2 = dimens.b - dimens.tw;
                }

                // Radii come from arcs that prepareContour collapsed; with none found, r and r2
                // are left as they are.
                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }

                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  T  -------------------------------------

        /// <summary>
        /// Accepts eight points in levels of 2, 4 and 2. When the bottom level spans b, the flange
        /// is at the bottom: tw is the top level's width, tf the flange thickness, and w the step
        /// from the smallest x to the third smallest. Example: flange 0..100 by 10 with a web
        /// 45..55 rising to 80 gives tw 10, tf 10, bf 100 and w 45. Otherwise the flange is on top
        /// and tf2, bf2 and w2 are set instead.
        /// </summary>
        private bool isTSection(List<REXxyz> section, bool straight, REXSectionDimens dimens, ref bool turned)
        {
            int count = section.Count;

            double[,] coords = new double[2, count];

            for (int i = 0; i < count; i++)
            {
                coords[0, i] = section[i].x;
                coords[1, i] = section[i].y;
            }
            sortABCD(ref coords, 1);

            if (count == 8)
            {
                int pos = 0;
                double y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 3; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 4;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }


                // The bottom level's width against b tells whether the flange is at the bottom.
                double width = Math.Abs(coords[0, 0] - coords[0, 1]);
                if (Math.Abs(width - dimens.b) < _precSmall)
                {
                    turned = false;
                    dimens.tw = Math.Abs(coords[0, 6] - coords[0, 7]);
                    dimens.tf = Math.Abs(coords[1, 0] - coords[1, 2]);
                    dimens.bf = dimens.b;

                    // A sloped web meets the flange at two middle-level points whose x matches
                    // neither flange edge. Their spacing is added to the top width and halved,
                    // giving a mean web thickness.
                    if (!straight)
                    {
                        int first = 0;
                        int second = 0;
                        for (int i = 2; i < 6; i++)
                        {
                            if (Math.Abs(coords[0, i] - coords[0, 0]) > _precSmall && Math.Abs(coords[0, i] - coords[0, 1]) > _precSmall)
                            {
                                // first == 0 means not found yet; candidate indices start at 2, so
                                // 0 is free as a marker.
                                if (first == 0)
                                {
                                    first = i;
                                }
                                else
                                {
                                    second = i;
                                }
                            }
                        }
                        dimens.tw += Math.Abs(coords[0, first] - coords[0, second]);
                        dimens.tw = dimens.tw / 2;
                    }

                    // Re-sorts by x: indices 0 and 1 are the flange edge at the smallest x, and
                    // index 2 is the next face inward.
                    sortABCD(ref coords, 0);

                    dimens.w = Math.Abs(coords[0, 0] - coords[0, 2]);
                }
                else
                {
                    turned = true;
                    dimens.tw = Math.Abs(coords[0, 0] - coords[0, 1]);
                    // Here the top level is the flange; indices 6 and 2 lie in the top and middle
                    // levels.
                    dimens.tf2 = Math.Abs(coords[1, 6] - coords[1, 2]);
                    dimens.bf2 = dimens.b;

                    if (!straight)
                    {
                        int first = 0;
                        int second = 0;
                        for (int i = 2; i < 6; i++)
                        {
                            // With the flange on top, web feet are the middle-level points
                            // matching neither top-level x.
                            if (Math.Abs(coords[0, i] - coords[0, 6]) > _precSmall && Math.Abs(coords[0, i] - coords[0, 7]) > _precSmall)
                            {
                                if (first == 0)
                                {
                                    first = i;
                                }
                                else
                                {
                                    second = i;
                                }
                            }
                        }
                        dimens.tw += Math.Abs(coords[0, first] - coords[0, second]);
                        dimens.tw = dimens.tw / 2;
                    }

                    sortABCD(ref coords, 0);

                    dimens.w2 = Math.Abs(coords[0, 0] - coords[0, 2]);
                }


                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  C  -------------------------------------

        /// <summary>
        /// Accepts eight points in four levels of two: bottom, inner face of the bottom flange,
        /// inner face of the top flange, top. Example:
        /// (0,0),(100,0),(100,10),(10,10),(10,90),(100,90),(100,100),(0,100) gives tf 10, tf2 10,
        /// bf 100, bf2 100 and tw 10.
        /// </summary>
        private bool isCSection(List<REXxyz> section, bool straight, REXSectionDimens dimens, ref bool turned)
        {
            int count = section.Count;

            double[,] coords = new double[2, count];

            for (int i = 0; i < count; i++)
            {
                coords[0, i] = section[i].x;
                coords[1, i] = section[i].y;
            }
            sortABCD(ref coords, 1);

            if (count == 8)
            {
                int pos = 0;
                double y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }


                // turned only records whether the bottom level spans b; every dimension below is
                // set the same way in both cases.
                double width = Math.Abs(coords[0, 0] - coords[0, 1]);
                if (Math.Abs(width - dimens.b) < _precSmall)
                {
                    turned = false;
                }
                else
                {
                    turned = true;
                }


                dimens.tf = Math.Abs(coords[1, 0] - coords[1, 2]);
                // Indices 5 and 6 lie in the third and top levels, so tf2 is the top flange
                // thickness.
                dimens.tf2 = Math.Abs(coords[1, 5] - coords[1, 6]);
                dimens.bf = Math.Abs(coords[0, 0] - coords[0, 1]);
                dimens.bf2 = Math.Abs(coords[0, 6] - coords[0, 7]);
                sortABCD(ref coords, 0);

                // Sorted by x, a web on the low-x side puts its faces at indices 0 and 2
                // (0,0,10,10,100... gives 10). If the four smallest x are equal, the web is on the
                // high-x side, bounded by indices 4 and 7 (0,0,0,0,90,90,100,100 gives 10).
                if (Math.Abs(coords[0, 0] - coords[0, 3]) < _precEpsilon)
                {
                    dimens.tw = Math.Abs(coords[0, 4] - coords[0, 7]);
                }
                else
                {
                    dimens.tw = Math.Abs(coords[0, 0] - coords[0, 2]);
                }

                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  TT  ------------------------------------

        /// <summary>
        /// A double tee has levels of 4, 6 and 2 points (or 2, 6 and 4, flange at the bottom), which gives two webs under one flange.
        /// Each group of x values is sorted separately because sortABCD leaves x unordered within a
        /// level.
        /// </summary>
        private bool isTTSection(List<REXxyz> section, bool straight, REXSectionDimens dimens, ref bool turned)
        {
            int count = section.Count;

            double[,] coords = new double[2, count];

            for (int i = 0; i < count; i++)
            {
                coords[0, i] = section[i].x;
                coords[1, i] = section[i].y;
            }
            sortABCD(ref coords, 1);

            if (count == 12)
            {
                int pos = 0;
                double y = coords[1, pos];
                // Two points at the lowest y mean the flange is at the bottom (levels 2, 6, 4);
                // four points mean two web ends there (levels 4, 6, 2).
                int n = Math.Abs(coords[1, 0] - coords[1, 3]) > _precSmall ? 2 : 4;
                for (int i = pos; i <= pos + n - 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += n;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 5; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 6;
                y = coords[1, pos];
                // The last level has 6 - n points, so this loop ends at index 11.
                for (int i = pos; i <= pos + 5 - n; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }


                double width = Math.Abs(coords[0, 0] - coords[0, 1]);

                if (Math.Abs(width - dimens.b) < _precSmall)
                {
                    // With the flange at the bottom, the four top-level x values are the two web
                    // tops; after sorting, the first two bound one web.
                    double[] values1 = new double[] { coords[0, 8], coords[0, 9], coords[0, 10], coords[0, 11] };
                    sort(ref values1);

                    turned = false;
                    dimens.tw = Math.Abs(values1[0] - values1[1]);
                    dimens.tf = Math.Abs(coords[1, 0] - coords[1, 2]);
                    dimens.bf = dimens.b;

                    if (!straight)
                    {
                        // The six middle-level x values, sorted, run: flange edge, four web feet,
                        // flange edge. Entries 1 and 2 bound the first web's foot.
                        double[] values2 = new double[] { coords[0, 2], coords[0, 3], coords[0, 4], coords[0, 5], coords[0, 6], coords[0, 7] };
                        sort(ref values2);
                        dimens.tw += Math.Abs(values2[1] - values2[2]);
                        dimens.tw = dimens.tw / 2;
                    }
                }
                else
                {
                    // With the flange on top, the four bottom-level x values are the two web ends.
                    double[] values2 = new double[] { coords[0, 0], coords[0, 1], coords[0, 2], coords[0, 3] };
                    sort(ref values2);
                    turned = true;
                    dimens.tw = Math.Abs(values2[0] - values2[1]);
                    // Indices 9 and 11 lie in the middle and top levels, giving the top flange
                    // thickness.
                    dimens.tf2 = Math.Abs(coords[1, 9] - coords[1, 11]);
                    dimens.bf2 = dimens.b;

                    if (!straight)
                    {
                        double[] values1 = new double[] { coords[0, 4], coords[0, 5], coords[0, 6], coords[0, 7], coords[0, 8], coords[0, 9] };
                        sort(ref values1);
                        dimens.tw += Math.Abs(values1[1] - values1[2]);
                        dimens.tw = dimens.tw / 2;
                    }
                }

                // After sorting by x with straight webs, every face appears twice: flange edge at
                // 0-1, first web outer face at 2-3, its inner face at 4-5, second web inner face
                // at 6-7. Example: flange 0..200 with webs 40..50 and 150..160 gives w 40, the
                // outer overhang, and w2 100, the clear gap.
                sortABCD(ref coords, 0);

                dimens.w = Math.Abs(coords[0, 0] - coords[0, 2]);
                dimens.w2 = Math.Abs(coords[0, 5] - coords[0, 6]);

                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  I  -------------------------------------

        /// <summary>
        /// Accepts twelve points in levels of 2, 4, 4 and 2, and always reports turned false. bf
        /// and bf2 are the bottom and top level widths; tf and tf2 are the two flange thicknesses.
        /// Example: flanges 0..100 with a web 45..55 sort by x to
        /// 0,0,0,0,45,45,55,55,100,100,100,100, so tw = x[6] - x[4] = 10.
        /// </summary>
        private bool isISection(List<REXxyz> section, REXSectionDimens dimens, ref bool turned)
        {
            int count = section.Count;

            double[,] coords = new double[2, count];

            for (int i = 0; i < count; i++)
            {
                coords[0, i] = section[i].x;
                coords[1, i] = section[i].y;
            }
            sortABCD(ref coords, 1);

            if (count == 12)
            {
                int pos = 0;
                double y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 3; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 4;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 3; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }

                pos += 4;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                }


                turned = false;
                dimens.bf = Math.Abs(coords[0, 0] - coords[0, 1]);
                dimens.bf2 = Math.Abs(coords[0, 11] - coords[0, 10]);
                dimens.tf = Math.Abs(coords[1, 0] - coords[1, 2]);
                // Index 6 starts the third level (top flange underside) and index 10 the top
                // level.
                dimens.tf2 = Math.Abs(coords[1, 10] - coords[1, 6]);
                sortABCD(ref coords, 0);
                dimens.tw = Math.Abs(coords[0, 4] - coords[0, 6]);

                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }

                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  Trapecium  ------------------------------------

        /// <summary>
        /// The five-point layout has levels of two at bottom and top with one lone point between
        /// them, where the sloped edge meets a vertical side. Both levels must lie within the
        /// bottom level's x range. Example: (0,0),(100,0),(100,50),(60,80),(0,80) gives b2 60, w
        /// 40, hadd 80 and hadd2 50.
        /// </summary>
        private bool isTrapecium(List<REXxyz> section, bool fivePoints, REXSectionDimens dimens)
        {
            int count = section.Count;

            double[,] coords = new double[2, count];

            for (int i = 0; i < count; i++)
            {
                coords[0, i] = section[i].x;
                coords[1, i] = section[i].y;
            }
            sortABCD(ref coords, 1);

            if (count == 5 && fivePoints)
            {
                int pos = 0;
                double y = coords[1, pos];

                // This is the bottom level's x range; the other checked points must stay inside
                // it, widened by _precSmall.
                double min = (coords[0, pos] < coords[0, (pos + 1)]) ? coords[0, pos] : coords[0, (pos + 1)];
                double max = (coords[0, pos] > coords[0, (pos + 1)]) ? coords[0, pos] : coords[0, (pos + 1)];

                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }

                    if (((min > coords[0, i]) && Math.Abs(min - coords[0, i]) > _precSmall) || ((max < coords[0, i]) && Math.Abs(max - coords[0, i]) > _precSmall))
                    {
                        return false;
                    }
                }


                // Index 2, the lone middle point, is skipped and not checked.
                pos += 3;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }
                    if (((min > coords[0, i]) && Math.Abs(min - coords[0, i]) > _precSmall) || ((max < coords[0, i]) && Math.Abs(max - coords[0, i]) > _precSmall))
                    {
                        return false;
                    }
                }


                double w = Math.Abs(coords[0, 0] - coords[0, 1]);
                // b2 is the width of whichever of the bottom and top levels is not b wide.
                if (Math.Abs(w - dimens.b) < _precSmall)
                {
                    dimens.b2 = Math.Abs(coords[0, 4] - coords[0, 3]);
                }
                else
                {
                    dimens.b2 = Math.Abs(coords[0, 0] - coords[0, 1]);
                }
                dimens.w = dimens.b - dimens.b2;
                dimens.hadd = dimens.h;
                // hadd2 is the height from the bottom level to the lone middle point.
                dimens.hadd2 = Math.Abs(coords[1, 1] - coords[1, 2]);


                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }

                return true;
            }
            else if (count == 6 && !fivePoints)
            {
                // The six-point layout has three levels of two. The x range comes from the bottom
                // level when the two lower levels are equally wide, else from the top level, and
                // every point must fall inside it. Example:
                // (0,0),(100,0),(100,30),(70,60),(30,60),(0,30) gives b2 40, hadd 30, hadd2 30, w
                // 30 and w2 30.
                int pos = 0;
                double y = coords[1, pos];

                double x1 = Math.Abs(coords[0, pos] - coords[0, (pos + 1)]);
                double x2 = Math.Abs(coords[0, (pos + 2)] - coords[0, (pos + 3)]);

                double min = 0;
                double max = 0;

                if (Math.Abs(x1 - x2) < _precSmall)
                {
                    min = (coords[0, pos] < coords[0, (pos + 1)]) ? coords[0, pos] : coords[0, (pos + 1)];
                    max = (coords[0, pos] > coords[0, (pos + 1)]) ? coords[0, pos] : coords[0, (pos + 1)];
                }
                else
                {
                    min = (coords[0, (pos + 4)] < coords[0, (pos + 5)]) ? coords[0, (pos + 4)] : coords[0, (pos + 5)];
                    max = (coords[0, (pos + 4)] > coords[0, (pos + 5)]) ? coords[0, (pos + 4)] : coords[0, (pos + 5)];
                }


                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }

                    if (((min > coords[0, i]) && Math.Abs(min - coords[0, i]) > _precSmall) || ((max < coords[0, i]) && Math.Abs(max - coords[0, i]) > _precSmall))
                    {
                        return false;
                    }
                }


                // Heights in the middle level are not compared, so its two points may differ in y;
                // hadd and hadd2 below measure each one from the bottom.
                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (((min > coords[0, i]) && Math.Abs(min - coords[0, i]) > _precSmall) || ((max < coords[0, i]) && Math.Abs(max - coords[0, i]) > _precSmall))
                    {
                        return false;
                    }
                }


                pos += 2;
                y = coords[1, pos];
                for (int i = pos; i <= pos + 1; i++)
                {
                    if (Math.Abs(y - coords[1, i]) > _precSmall) { return false; }

                    if (((min > coords[0, i]) && Math.Abs(min - coords[0, i]) > _precSmall) || ((max < coords[0, i]) && Math.Abs(max - coords[0, i]) > _precSmall))
                    {
                        return false;
                    }
                }


                double w = Math.Abs(coords[0, 0] - coords[0, 1]);
                if (Math.Abs(w - dimens.b) < _precSmall)
                {
                    dimens.b2 = Math.Abs(coords[0, 4] - coords[0, 5]);
                }
                else
                {
                    dimens.b2 = Math.Abs(coords[0, 0] - coords[0, 1]);
                }

                dimens.hadd = Math.Abs(coords[1, 1] - coords[1, 2]);
                dimens.hadd2 = Math.Abs(coords[1, 1] - coords[1, 3]);

                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }

                // Sorted by x, w runs from the smallest x to the third smallest and w2 from the
                // fourth to the sixth: the horizontal offsets of the two sloped sides.
                sortABCD(ref coords, 0);

                dimens.w = Math.Abs(coords[0, 0] - coords[0, 2]);
                dimens.w2 = Math.Abs(coords[0, 3] - coords[0, 5]);

                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  Incline  -------------------------------------

        /// <summary>
        /// Accepts eight points when four edges are parallel or perpendicular to X as given, and
        /// four after a counter-clockwise eighth turn. w is minLen / √2, reading the shortest
        /// aligned edge as a 45-degree diagonal. Example: a 100 by 60 rectangle with 45-degree
        /// corner cuts 10 deep has edges 80, 40 and 14.14, giving w 10, b 100 and h 60.
        /// </summary>
        private bool isIncline(List<REXxyz> section, REXSectionDimens dimens)
        {
            int count = section.Count;
            REXxyz axisX = new REXxyz(1, 0, 0);

            List<REXxyz> bounds = new List<REXxyz>();

            if (count == 8)
            {
                double angle = 0;

                // minLen and maxLen are not reset between passes, so they cover the aligned edges
                // of both.
                double minLen = 0;
                double maxLen = 0;

                for (int i = 0; i < 2; i++)
                {
                    int edges = 0;
                    bool wasMax = false;

                    List<REXxyz> rotated = RotateContour(section, angle, false);

                    for (int j = 0; j < count; j++)
                    {
                        int next = j == (count - 1) ? 0 : j + 1;
                        REXxyz p1 = rotated[j];
                        REXxyz p2 = rotated[next];

                        REXxyz dir = MultiplyByValue(Minus(p2, p1));
                        // A unit direction whose dot with X is ±1 is horizontal; a dot of 0 means
                        // vertical.
                        if (Math.Abs(Math.Abs(MultiplyXYZ(axisX, dir)) - 1) < _precEpsilon || Math.Abs(MultiplyXYZ(axisX, dir)) < _precEpsilon)
                        {
                            edges++;

                            double len = Dist(p2, p1);
                            if (maxLen < len)
                            {
                                maxLen = len;
                                wasMax = true;
                            }
                            // minLen 0 means unset, so the first aligned edge seeds it.
                            if (minLen == 0)
                            {
                                minLen = len;
                            }
                            if (minLen > len)
                            {
                                minLen = len;
                            }
                        }
                    }

                    // Exactly four aligned edges are required in each pass.
                    if (edges != 4) return false;

                    // The bounding box is taken from a pass that raised maxLen; in the example
                    // that is pass 0, with its long sides axis-aligned.
                    if (wasMax)
                        bounds = GetRectangleBounds(rotated);

                    angle += (Math.PI / 4);
                }

                dimens.w = minLen / Math.Sqrt(2);
                dimens.w2 = dimens.w;

                dimens.b = bounds[1].x - bounds[0].x;
                dimens.h = bounds[1].y - bounds[0].y;

                if (m_radii.Count >= 1)
                {
                    dimens.r = m_radii[0];
                }
                if (m_radii.Count >= 2)
                {
                    dimens.r2 = m_radii[1];
                }

                return true;
            }
            else
            {
                return false;
            }
        }

        #endregion

        #region --------------------  GetRectangleBounds  --------------------

        /// <summary>
        /// Returns [min corner, max corner] of the axis-aligned box over x, y and z, seeded from
        /// the first point. Null input or no points gives an empty list, which GetRect_B and
        /// GetRect_H turn into 0.
        /// </summary>
        private List<REXxyz> GetRectangleBounds(List<REXxyz> points)
        {
            List<REXxyz> bounds = new List<REXxyz>();

            if (points != null)
            {
                double[] values = new double[6] { 0, 0, 0, 0, 0, 0 };
                if (points.Count != 0)
                {
                    values[0] = points[0].x;
                    values[1] = points[0].y;
                    values[2] = points[0].z;
                    values[3] = values[0];
                    values[4] = values[1];
                    values[5] = values[2];

                    foreach (REXxyz p in points)
                    {
                        values[0] = (values[0] > p.x) ? p.x : values[0];
                        values[1] = (values[1] > p.y) ? p.y : values[1];
                        values[2] = (values[2] > p.z) ? p.z : values[2];
                        values[3] = (values[3] < p.x) ? p.x : values[3];
                        values[4] = (values[4] < p.y) ? p.y : values[4];
                        values[5] = (values[5] < p.z) ? p.z : values[5];
                    }

                    REXxyz min = new REXxyz(values[0], values[1], values[2]);
                    REXxyz max = new REXxyz(values[3], values[4], values[5]);
                    bounds.Add(min);
                    bounds.Add(max);
                }
            }
            return bounds;
        }

        /// <summary>
        /// Rotates the contour points about the Z axis
        /// </summary>
        /// <param name="contour">contour points</param>
        /// <param name="angl">rotation angle</param>
        /// <param name="clockwise">rotate clockwise when true, counter-clockwise otherwise</param>
        /// <returns></returns>
        private List<REXxyz> RotateContour(List<REXxyz> contour, double angl, bool clockwise)
        {
            // Builds a new list; the input points are not changed.
            List<REXxyz> section = new List<REXxyz>();
            for (int i = 0; i < contour.Count; i++)
            {
                REXxyz point = RotateXYZ(contour[i], angl, clockwise);
                section.Add(point);
            }
            return section;
        }

        /// <summary>
        /// Rotates a point about the Z axis
        /// </summary>
        /// <param name="p"></param>
        /// <param name="angl">rotation angle</param>
        /// <param name="clockwise">rotate clockwise when true, counter-clockwise otherwise</param>
        /// <returns></returns>
        private REXxyz RotateXYZ(REXxyz p, double angl, bool clockwise)
        {
            double cos = Math.Cos(angl);
            double sin = Math.Sin(angl);
            // Clockwise by π/2 maps (1,0) to (0,-1); counter-clockwise maps it to (0,1). z is kept
            // as it is.
            if (clockwise)
            {
                return new REXxyz(cos * p.x + sin * p.y, -sin * p.x + cos * p.y, p.z);
            }
            return new REXxyz(cos * p.x - sin * p.y, sin * p.x + cos * p.y, p.z);
        }

        private REXxyz Minus(REXxyz p1, REXxyz p2)
        {
            double x = p1.x - p2.x;
            double y = p1.y - p2.y;
            double z = p1.z - p2.z;
            return new REXxyz(x, y, z);
        }

        public REXxyz AddXYZ(REXxyz p1, REXxyz p2)
        {
            double x = p1.x + p2.x;
            double y = p1.y + p2.y;
            double z = p1.z + p2.z;
            return new REXxyz(x, y, z);
        }

        #endregion

        #region --------------------  Vectors  ---------------

        /// <summary>
        /// Scales the vector to unit length; a zero-length vector comes back as (0,0,0).
        /// </summary>
        private REXxyz MultiplyByValue(REXxyz p)
        {
            double len = OpredValue(p);

            if (len != 0)
            {
                double x = p.x / len;
                double y = p.y / len;
                double z = p.z / len;
                return new REXxyz(x, y, z);
            }
            else
            {
                return new REXxyz(0, 0, 0);
            }
        }

        /// <summary>
        /// Dot product. For two unit vectors it is the cosine of the angle between them, which
        /// callers compare with 0 and ±1.
        /// </summary>
        private double MultiplyXYZ(REXxyz v1, REXxyz v2)
        {
            double ax = v1.x;
            double ay = v1.y;
            double az = v1.z;

            double bx = v2.x;
            double by = v2.y;
            double bz = v2.z;

            return ax * bx + ay * by + az * bz;
        }

        #endregion

        #region --------------------  Circle test  ---------------------------

        /// <summary>
        /// Returns the radius, measured from the first point to the bounding-box centre, when every
        /// vertex lies within _precBig of it and every edge matches the first edge's length;
        /// otherwise 0. A mismatch is ignored at a vertex whose outgoing edge is shorter than
        /// _precBig. Fewer than eight points give 0, and a regular octagon passes.
        /// </summary>
        private double testCircle(List<REXxyz> contour)
        {
            if (contour.Count >= 8)
            {
                List<REXxyz> bounds = GetRectangleBounds(contour);

                double len = getCenterDistance(contour, bounds);

                REXxyz centerRectPoint = new REXxyz(bounds[0].x + (bounds[1].x - bounds[0].x) / 2, bounds[0].y + (bounds[1].y - bounds[0].y) / 2, bounds[0].z + (bounds[1].z - bounds[0].z) / 2);
                double firstLen = Dist(contour[0], contour[1]);

                for (int i = 0; i < contour.Count; i++)
                {
                    // The last vertex pairs with the first, so the closing edge is checked too.
                    int s = (i == contour.Count - 1) ? 0 : i + 1;

                    REXxyz p = contour[i];
                    p = Minus(p, centerRectPoint);
                    double l1 = OpredValue(p);
                    double currLen = Dist(contour[i], contour[s]);

                    if (Math.Abs(len - l1) > _precBig || Math.Abs(firstLen - currLen) > _precBig)
                    {
                        if (Math.Abs(currLen) > _precBig)
                        {
                            return 0;
                        }
                    }
                }
                return len;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Distance from the first point to the centre of the given bounding box.
        /// </summary>
        private double getCenterDistance(List<REXxyz> contour, List<REXxyz> bound)
        {
            REXxyz p = contour[0];
            REXxyz center = new REXxyz(bound[0].x + (bound[1].x - bound[0].x) / 2, bound[0].y + (bound[1].y - bound[0].y) / 2, bound[0].z + (bound[1].z - bound[0].z) / 2);
            p = Minus(p, center);
            return OpredValue(p);
        }

        #endregion

        #region --------------------  Angle and length  --------------
        /// <summary>
        /// Picks a bottom reference vertex: the first at the bounding box's lower-left corner, else
        /// the last on the lowest y. If its previous neighbour, or failing that its next, lies
        /// further right by more than _precBig, that edge's angle to X is folded into (-π/4, π/4];
        /// otherwise 0 is returned. Example: an edge rising at 60 degrees gives -30, so a clockwise
        /// turn by it stands the edge upright.
        /// </summary>
        private double RotateContourIsOr(List<REXxyz> contour)
        {
            int posFound = -1;
            double angl = 0;

            List<REXxyz> rect = GetRectangleBounds(contour);
            if (rect.Count != 0)
            {
                for (int i = 0; i < contour.Count; i++)
                {
                    if (Math.Abs(contour[i].x - rect[0].x) < _precBig && Math.Abs(contour[i].y - rect[0].y) < _precBig)
                    {
                        posFound = i;
                        break;
                    }
                    if (Math.Abs(contour[i].y - rect[0].y) < _precBig)
                    {
                        posFound = i;
                    }
                }

                if (posFound != -1)
                {
                    int posFoundBefore = (posFound > 0) ? posFound - 1 : contour.Count - 1;
                    int posFoundAfter = (posFound == contour.Count - 1) ? 0 : posFound + 1;

                    if (Math.Abs(contour[posFound].y - rect[0].y) < _precBig && contour[posFoundBefore].x - contour[posFound].x > _precBig)
                    {
                        //  angle between the edge to the previous point and the X axis
                        REXxyz v = MultiplyByValue(Minus(contour[posFoundBefore], contour[posFound]));
                        // Dropping z and renormalising keeps the angle in the XY plane.
                        v.z = 0;
                        v = MultiplyByValue(v);

                        REXxyz osX = new REXxyz(1, 0, 0);

                        // The neighbour lies to the right and at or above the lowest y, so acos
                        // gives a value in [0, π/2).
                        angl = Math.Acos(v.x * osX.x + v.y * osX.y + v.z * osX.z);

                        if (angl > (Math.PI / 4))
                        {
                            angl -= (Math.PI / 2);
                        }
                    }
                    else if (Math.Abs(contour[posFound].y - rect[0].y) < _precBig && contour[posFoundAfter].x - contour[posFound].x > _precBig)
                    {
                        //  angle between the edge to the next point and the X axis
                        REXxyz v = MultiplyByValue(Minus(contour[posFoundAfter], contour[posFound]));
                        REXxyz osX = new REXxyz(1, 0, 0);

                        angl = Math.Acos(v.x * osX.x + v.y * osX.y + v.z * osX.z);

                        if (angl > (Math.PI / 4))
                        {
                            angl -= (Math.PI / 2);
                        }
                    }
                }
            }
            return angl;
        }

        /// <summary>
        /// Euclidean distance between two points.
        /// </summary>
        private double Dist(REXxyz p1, REXxyz p2)
        {
            double x = p1.x - p2.x;
            double y = p1.y - p2.y;
            double z = p1.z - p2.z;
            return Math.Sqrt(x * x + y * y + z * z);
        }

        /// <summary>
        /// Euclidean length of a vector.
        /// </summary>
        private double OpredValue(REXxyz p)
        {
            double x = p.x;
            double y = p.y;
            double z = p.z;
            return Math.Sqrt(x * x + y * y + z * z);
        }

        #endregion

        #region --------------------  prepareContour  ------------------------------
        /// <summary>
        /// Walks the closed contour and builds outContour from its corners, returning how many are
        /// square. Straight-through vertices are dropped and square corners are kept and counted.
        /// Other turns are kept uncounted, unless WITH_PROBABLE_ARC finds a run of equal chords
        /// ending on an edge perpendicular to the edge before it. Such a run becomes one counted
        /// sharp corner, and its radius goes into m_radii.
        /// </summary>
        private int prepareContour(List<REXxyz> contour, List<REXxyz> outContour, REXAnalizeType analizeType)
        {
            int posPoints = 0;
            int sizePoints = contour.Count - 1;
            // The arc scan below only looks forward, so the starting vertex matters; the walk
            // begins where the longest edge ends.
            int startPos = getPosLng(contour);
            m_radii.Clear();
            outContour.Clear();

            // A contour that passes the circle test keeps its chords as plain vertices instead of
            // having them collapsed; the change applies only inside this call.
            if (testCircle(contour) != 0)
            {
                analizeType = REXAnalizeType.ONLY_LINE;
            }

            // A closing point equal to the first is dropped so the closing edge does not have zero
            // length.
            if (findPoint(contour[0], contour[sizePoints]))
            {
                sizePoints--;
            }

            for (int i = 0; i <= sizePoints; i++)
            {
                // Indices wrap through GetIndxSect, so the last vertex's next is the first and the
                // first vertex's prev is the last.
                int cur = GetIndxSect(sizePoints + 1, i + startPos);
                int next = GetIndxSect(sizePoints + 1, cur + 1);
                int prev = GetIndxSect(sizePoints + 1, cur - 1);

                REXxyz p1 = Minus(contour[next], contour[cur]);
                REXxyz p2 = Minus(contour[cur], contour[prev]);

                double l1 = OpredValue(p1);

                p1 = MultiplyByValue(p1);
                p2 = MultiplyByValue(p2);

                // p2 is the unit incoming edge and p1 the unit outgoing one. A dot near 0 is a
                // right angle; a dot near ±1 is a straight-through vertex, which is dropped.
                if (Math.Abs(MultiplyXYZ(p1, p2)) < _precSmall)
                {
                    bool added = addPoint(outContour, contour[cur]);
                    if (added)
                    {
                        posPoints++;
                    }
                }
                else if (Math.Abs(Math.Abs(MultiplyXYZ(p1, p2)) - 1) > _precSmall)
                {
                    if (analizeType == REXAnalizeType.WITH_PROBABLE_ARC)
                    {
                        double l11 = l1;
                        // Example: a square corner rounded by three equal chords. At the first
                        // chord the dot is neither 0 nor ±1; the scan passes chords two and three,
                        // and the straight edge after them is perpendicular to the edge before the
                        // arc, so one corner replaces the four arc points.
                        for (int j = i + 1; j <= sizePoints; j++)
                        {
                            int arcEnd = GetIndxSect(sizePoints + 1, j + startPos);
                            next = GetIndxSect(sizePoints + 1, arcEnd + 1);
                            p1 = Minus(contour[next], contour[arcEnd]);
                            l1 = OpredValue(p1);
                            p1 = MultiplyByValue(p1);
                            if (Math.Abs(MultiplyXYZ(p1, p2)) < _precSmall)
                            {
                                REXxyz point;

                                // The sharp corner is where the straight edge before the arc meets
                                // the straight edge after it.
                                intersectLines(contour[prev], contour[cur], contour[arcEnd], contour[next], false, out point);
                                if (addPoint(outContour, point))
                                {
                                    posPoints++;
                                }

                                // p1 is now the unit direction of the edge leaving the arc, which
                                // GetRadiusArc uses as the tangent at arcEnd.
                                double radius = GetRadiusArc(contour[cur], contour[arcEnd], p1);

                                if (!areSameRadius(m_radii, radius))
                                {
                                    m_radii.Add(radius);
                                }

                                // Jumps past the arc's vertices; the for loop's increment then
                                // moves on to the vertex after arcEnd.
                                i = j;
                                break;
                            }
                            else
                            {
                                // A chord of a different length ends the run, and cur is kept as
                                // an ordinary, uncounted corner.
                                if (Math.Abs(l11 - l1) > _precSmall)
                                {
                                    addPoint(outContour, contour[cur]);
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        addPoint(outContour, contour[cur]);
                    }
                }
            }

            return posPoints;
        }
        /// <summary>
        /// Returns the index of the end point of the longest segment
        /// </summary>
        /// <param name="list">contour points</param>
        /// <returns></returns>
        private int getPosLng(List<REXxyz> list)
        {
            int pos = 0;
            double len = 0;
            int listSize = list.Count - 1;
            for (int i = 0; i <= listSize; i++)
            {
                int s = (i == listSize) ? 0 : i + 1;

                double nextLen = Dist(list[i], list[s]);

                // The strict comparison keeps the first of equally long edges; an empty list
                // returns 0.
                if (len < nextLen)
                {
                    len = nextLen;
                    pos = s;
                }
            }
            return pos;
        }

        /// <summary>
        /// Finds the arc centre where the chord's perpendicular bisector crosses the normal to the
        /// tangent np at p2, and returns the centre's distance to p2. Example: p1 (10,0), p2
        /// (20,10) and np (0,1) give the bisector y = 20 - x through (15,5) and the normal y = 10;
        /// they cross at (10,10), so the radius is 10.
        /// </summary>
        private double GetRadiusArc(REXxyz p1, REXxyz p2, REXxyz np)
        {
            REXxyz np2 = Minus(p2, p1);
            REXxyz c = new REXxyz(np.x, np.y, np.z);

            np2 = MultiplyByValue(np2);
            c = MultiplyByValue(c);

            // A counter-clockwise quarter turn makes each direction perpendicular to its original.
            np2 = RotateXYZ(np2, Math.PI / 2, false);
            c = RotateXYZ(c, Math.PI / 2, false);

            REXxyz center = new REXxyz(p1.x + (p2.x - p1.x) / 2, p1.y + (p2.y - p1.y) / 2, p1.z + (p2.z - p1.z) / 2);
            REXxyz arc = AddXYZ(center, np2);

            REXxyz vi = p2;
            REXxyz cen = AddXYZ(vi, c);

            REXxyz oPoint = new REXxyz();
            intersectLines(center, arc, vi, cen, false, out oPoint);

            double len = Dist(oPoint, p2);
            return len;
        }

        /// <summary>
        /// Radii within _precEpsilon count as one, so a radius shared by several arcs is stored
        /// once.
        /// </summary>
        private bool areSameRadius(List<double> radii, double radius)
        {
            for (int i = 0; i < radii.Count; i++)
            {
                if (Math.Abs(radii[i] - radius) < _precEpsilon) return true;
            }
            return false;
        }

        /// <summary>
        /// Refuses only a point that coincides with the first stored point, the wrap-round
        /// duplicate; returns whether the point was added.
        /// </summary>
        private bool addPoint(List<REXxyz> points, REXxyz point)
        {
            if (points.Count != 0)
            {
                if (!findPoint(points[0], point))
                {
                    points.Add(point);
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                points.Add(point);
                return true;
            }
        }

        /// <summary>
        /// Two points coincide when every coordinate differs by less than _precBig.
        /// </summary>
        private bool findPoint(REXxyz p1, REXxyz p2)
        {
            if (Math.Abs(p1.x - p2.x) < _precBig && Math.Abs(p1.y - p2.y) < _precBig && Math.Abs(p1.z - p2.z) < _precBig)
            {
                return true;
            }
            return false;
        }
        #endregion

        #region -------------------- OpredPoint ------------------------------------
        /// <summary>
        /// Returns the midpoint between the closest points of segment p1-p2 and line p3-p4, with
        /// the first parameter clamped to [0,1]. It returns false when the directions are within
        /// _precBig of parallel, and, with returnLine, when the point is off either segment.
        /// </summary>
        private bool getClosestPoint(REXxyz p1, REXxyz p2, REXxyz p3, REXxyz p4, bool returnLine, out REXxyz oPoint)
        {
            oPoint = new REXxyz();

            REXxyz spl1 = MultiplyByValue(Minus(p2, p1));
            REXxyz spl2 = MultiplyByValue(Minus(p4, p3));
            if (Math.Abs(Math.Abs(MultiplyXYZ(spl1, spl2)) - 1) < _precBig)
            {
                return false;
            }

            REXxyz u = Minus(p2, p1);
            REXxyz v = Minus(p4, p3);
            REXxyz w = Minus(p1, p3);

            double uu = MultiplyXYZ(u, u);
            double uv = MultiplyXYZ(u, v);
            double vv = MultiplyXYZ(v, v);
            double uw = MultiplyXYZ(u, w);
            double vw = MultiplyXYZ(v, w);

            // s runs along u from p1 and t along v from p3; denom is zero only for parallel
            // directions.
            double denom = uu * vv - uv * uv;
            double sDenom = denom;
            double tDenom = denom;
            double sNum = 0;
            double tNum = 0;

            if (denom == 0)
            {
                sNum = 0;
                sDenom = 1;
                tNum = vw;
                tDenom = vv;
            }
            else
            {
                sNum = uv * vw - vv * uw;
                tNum = uu * vw - uv * uw;
                // An s below 0 or above 1 is clamped to that end and t recomputed for it.
                if (sNum < 0)
                {
                    sNum = 0;
                    tNum = vw;
                    tDenom = vv;
                }
                else if (sNum > sDenom)
                {
                    sNum = sDenom;
                    tNum = vw + uv;
                    tDenom = vv;
                }
            }

            // A zero numerator gives 0 directly, avoiding 0/0 when the denominator is also zero.
            double sc = (sNum == 0) ? 0 : sNum / sDenom;
            double tc = (tNum == 0) ? 0 : tNum / tDenom;

            oPoint.x = (p1.x + sc * u.x + (p3.x + tc * v.x)) * 0.5;
            oPoint.y = (p1.y + sc * u.y + (p3.y + tc * v.y)) * 0.5;
            oPoint.z = (p1.z + sc * u.z + (p3.z + tc * v.z)) * 0.5;

            if (returnLine)
            {
                if (!checkLine(p1, p2, oPoint) || !checkLine(p3, p4, oPoint))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Intersects the infinite lines p1-p2 and p3-p4 in the XY plane, taking z from p1.
        /// Near-parallel lines, within _precEpsilon, return false and leave oPoint at its default.
        /// With returnLine, the point must also lie on both segments.
        /// </summary>
        private bool intersectLines(REXxyz p1, REXxyz p2, REXxyz p3, REXxyz p4, bool returnLine, out REXxyz oPoint)
        {
            double x = 0;
            double y = 0;

            REXxyz spl1 = MultiplyByValue(Minus(p2, p1));
            REXxyz spl2 = MultiplyByValue(Minus(p4, p3));

            oPoint = new REXxyz();
            if (Math.Abs(Math.Abs(MultiplyXYZ(spl1, spl2)) - 1) < _precEpsilon)
            {
                return false;
            }

            double[] kTg = getkTgLine(p1, p2);
            double[] ctg = getkTgLine(p3, p4);

            // getkTgLine returns [0,0] for a vertical line and the same pair for a horizontal line
            // through y = 0, so the branches below check the unit direction's x to tell them
            // apart.
            if ((kTg[0] != 0 || kTg[1] != 0) && (ctg[0] != 0 || ctg[1] != 0))
            {
                x = (ctg[1] - kTg[1]) / (kTg[0] - ctg[0]);
                y = kTg[0] * x + kTg[1];
            }
            else if (kTg[0] == 0 && kTg[1] == 0 && ctg[0] == 0 && ctg[1] == 0)
            {
                // Both lines carry the marker: the horizontal one supplies y, and the other,
                // vertical, supplies x.
                if (Math.Abs(Math.Abs(spl1.x) - 1) < _precEpsilon)
                {
                    x = p3.x;
                    y = p1.y;
                }
                else
                {
                    x = p1.x;
                    y = p3.y;
                }
            }
            else if (kTg[0] == 0 && kTg[1] == 0)
            {
                // Only the first line carries the marker. If it is horizontal, y comes from it and
                // x from the second line's equation; if vertical, x comes from it.
                if (Math.Abs(Math.Abs(spl1.x) - 1) < _precEpsilon)
                {
                    y = p1.y;
                    if (ctg[0] != 0)
                    {
                        x = (y - ctg[1]) / ctg[0];
                    }
                }
                else
                {
                    x = p1.x;
                    y = ctg[0] * x + ctg[1];
                }
            }
            else
            {
                // Only the second line carries the marker; the same reasoning applies with the
                // roles swapped.
                if (Math.Abs(Math.Abs(spl2.x) - 1) < _precEpsilon)
                {
                    y = p3.y;
                    if (kTg[0] != 0)
                    {
                        x = (y - kTg[1]) / kTg[0];
                    }
                }
                else
                {
                    x = p3.x;
                    y = kTg[0] * x + kTg[1];
                }
            }

            oPoint.x = x;
            oPoint.y = y;
            oPoint.z = p1.z;

            if (returnLine)
            {
                if (!checkLine(p1, p2, oPoint))
                {
                    return false;
                }

                if (!checkLine(p3, p4, oPoint))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns the slope and y-intercept of the line through p1 and p2; when x changes by no
        /// more than _precEpsilon, both stay 0.
        /// </summary>
        private double[] getkTgLine(REXxyz p1, REXxyz p2)
        {
            double kTg = 0;
            double AB = 0;

            double x = p2.x - p1.x;
            double y = p2.y - p1.y;

            if (Math.Abs(x) > _precEpsilon)
            {
                kTg = y / x;
                AB = p1.y - kTg * p1.x;
            }

            double[] masKof = new double[2];
            masKof[0] = kTg;
            masKof[1] = AB;
            return masKof;
        }

        /// <summary>
        /// Checks that oPoint lies on segment p1-p2. Its parameter comes from the first axis along
        /// which the segment spans more than _precBig, and must lie in [0,1] with _precBig slack.
        /// The point at that parameter must also coincide with oPoint. A segment shorter than
        /// _precBig on every axis leaves the parameter at -1 and fails.
        /// </summary>
        private bool checkLine(REXxyz p1, REXxyz p2, REXxyz oPoint)
        {
            double param = -1;
            REXxyz mpl1 = Minus(p2, p1);

            if (Math.Abs(mpl1.x) > _precBig)
            {
                param = (oPoint.x - p1.x) / mpl1.x;
            }
            else if (Math.Abs(mpl1.y) > _precBig)
            {
                param = (oPoint.y - p1.y) / mpl1.y;
            }
            else if (Math.Abs(mpl1.z) > _precBig)
            {
                param = (oPoint.z - p1.z) / mpl1.z;
            }

            if (param > 0 || Math.Abs(param) < _precBig)
            {
                if (param < 1 || Math.Abs(param - 1) < _precBig)
                {
                    // mpl1 is reused to hold the point at that parameter.
                    mpl1.x = p1.x + param * mpl1.x;
                    mpl1.y = p1.y + param * mpl1.y;
                    mpl1.z = p1.z + param * mpl1.z;
                    return findPoint(mpl1, oPoint);
                }
            }
            return false;
        }
        #endregion

        #region  --------------------  QSort  -------------------------------------

        /// <summary>
        /// Sorts ascending in place; the array needs at least one element.
        /// </summary>
        private void sort(ref double[] ar)
        {
            sortRecursive(ref ar, ar.GetLowerBound(0), ar.GetUpperBound(0));
        }

        /// <summary>
        /// Hoare partition around the range's first value; the range then splits at right and left,
        /// and each side is sorted recursively.
        /// </summary>
        private void sortRecursive(ref double[] array, int indexBegin, int indexEnd)
        {
            int left = indexBegin;
            int right = indexEnd;

            double temp = array[indexBegin];

            do
            {
                while (array[left] < temp) left++;
                while (temp < array[right]) right--;
                if (left <= right)
                {
                    double val = array[left];
                    array[left] = array[right];
                    array[right] = val;
                    left++;
                    right--;
                }
            } while (left <= right);

            if (indexBegin < right) sortRecursive(ref array, indexBegin, right);
            if (left < indexEnd) sortRecursive(ref array, left, indexEnd);
        }

        /// <summary>
        /// Sorts the columns of a two-row array by row iColumn, swapping whole columns so each x
        /// stays with its y. Equal keys do not keep their input order.
        /// </summary>
        private void sortABCD(ref double[,] array, int iColumn)
        {
            int s1 = array.GetLowerBound(1);
            int s2 = array.GetUpperBound(1);
            sortABCDInner(ref array, iColumn, s1, s2);
        }

        private void sortABCDInner(ref double[,] array, int iColumn, int indexBegin, int indexEnd)
        {
            int left = indexBegin;
            int right = indexEnd;

            double temp = array[iColumn, indexBegin];

            do
            {
                while (array[iColumn, left] < temp) left++;
                while (temp < array[iColumn, right]) right--;
                if (left <= right)
                {
                    // Every row of the two columns is swapped, not just the key row.
                    for (int i = array.GetLowerBound(0); i <= array.GetUpperBound(0); i++)
                    {
                        double val = array[i, left];
                        array[i, left] = array[i, right];
                        array[i, right] = val;
                    }

                    left++;
                    right--;
                }
            } while (left <= right);

            if (indexBegin < right) sortABCDInner(ref array, iColumn, indexBegin, right);
            if (left < indexEnd) sortABCDInner(ref array, iColumn, left, indexEnd);
        }
        #endregion

        #region -------------------- GetIndxSect ------------------------------------

        /// <summary>
        /// Wraps an index into 0..pointsSize-1. Example with pointsSize 6: 7 gives 1, 6 gives 0 and
        /// -1 gives 5.
        /// </summary>
        public static int GetIndxSect(int pointsSize, int IndxOut)
        {
            int m = 0;
            // Integer division truncates toward zero, so for -1 the quotient is 0 and the negative
            // branch adds one whole pointsSize.
            int test = IndxOut / pointsSize;
            m = (int)Math.Floor((double)test);
            if (IndxOut >= 0)
            {
                IndxOut++;
                IndxOut = IndxOut - (m * pointsSize);
                if (IndxOut == 0)
                    IndxOut = 1;
                IndxOut--;
            }
            else
            {
                m++;
                IndxOut = IndxOut + (m * pointsSize);
            }

            if (IndxOut < 0) return 0;
            return IndxOut;
        }

        #endregion

    }
}
