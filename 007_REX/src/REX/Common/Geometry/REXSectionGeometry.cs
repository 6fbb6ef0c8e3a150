/*
 * Recognises the shape of a flat cross-section outline (circle, rectangle, L, T, C, TT, I,
 * trapezium, or a rectangle with cut corners) and measures its dimensions in an aligned frame.
 * Analyse first reduces the contour to corner points with Points_To_Sect, which also collects
 * fillet radii into arr_p. Get_Alpha then picks a rotation that lays the edge at the lowest corner
 * along an axis, and the polygon tests sort the rotated corners by y and count how many share each
 * height level. All tests write into one REXSectionDimens and copy radii from arr_p, so they rely
 * on Points_To_Sect having just run for the same contour. If nothing specific matches, a quarter
 * turn is tried once before settling on OTHER or NULL, and the outcome is kept in m_sectionParams
 * for Params.
 */
namespace REX.Common.Geometry
{
	#region Using

	using System;
	using System.Collections.Generic;
    
	#endregion

    /// <summary>
    /// Keeps both the last result and the radii found while simplifying in instance fields, so a
    /// second Analyse call overwrites everything from the first.
    /// </summary>
    public class REXSectionGeometry
    {
		
		#region Const and Fields
		
		// погрешность определения окружности
        const double round_width = 0.005;
		// погрешность определения прямоугольника
		const double rect_width = 0.0001;
		// обычно используется для сравнивания двух векторов
		const double POINT_IS_SENS = 0.00001;

		/// <summary>
		/// Result of the last Analyse call; null until Analyse has run, then replaced by a new
		/// object on every call, including calls whose type ends up NULL.
		/// </summary>
		protected REXSectionParams m_sectionParams;
		
		/// <summary>
		/// Distinct arc radii found by Points_To_Sect when it replaces a run of equal chords with a
		/// corner; cleared at the start of each simplification, and the shape tests read only its
		/// first two entries, which become r and r2.
		/// </summary>
		private List<double> arr_p = new List<double>();
		
		#endregion

		#region Constructors

		public REXSectionGeometry()
		{
		}

		#endregion

		#region Public Methods
		
        /// <summary>
        /// Returns false only when the type stays NULL: for an empty contour, or when nothing
        /// matched and the simplified outline has two points or fewer. m_sectionParams is rebuilt
        /// in every case.
        /// </summary>
        public bool Analyse(List<REXxyz> contour, REXAnalizeType anlizeType)
        {
			// Angle in radians by which the corners are turned clockwise before measuring; stays 0
			// when no corners were counted.
			double angle		= 0;
            bool sectionTurned	= false;

            List<REXxyz> points = new List<REXxyz>();
            REXSectionType sectionType = REXSectionType.NULL;
            // One dimensions object is shared by every test on both passes, so fields written by a
            // test that then returned false stay in it.
            REXSectionDimens sectionDimens = new REXSectionDimens();

            if (contour.Count != 0)
            {
                // point_size counts only corners where two edges meet at a right angle, or where
                // an arc was replaced by a corner; other kept corners go into points uncounted, so
                // the tests below check this count and points.Count separately.
                int point_size = this.Points_To_Sect(contour, points, anlizeType);

                if (point_size != 0)
                    angle = this.Get_Alpha(points);

                double temp_B = 0;
                double temp_H = 0;

                // At most two passes: the first at Get_Alpha's angle and, if nothing specific
                // matched, a second turned a further PI/2. Every test reads the shape's levels
                // along y, so a shape lying on its side can only match after the quarter turn.
                for (int i = 0; i < 2; i++)
                {
                    // Rotate with sign true turns the corners clockwise about the origin by angle,
                    // which puts the edge chosen by Get_Alpha on the x or y axis.
                    List<REXxyz> turn_section = this.Rotate(points, angle, true);
                    // b and h are the bounding-box width and height in the rotated frame; most
                    // tests compare the bottom level's span with b to tell which way the shape
                    // faces.
                    sectionDimens.b = this.GetRect_B(turn_section);
                    sectionDimens.h = this.GetRect_H(turn_section);

                    // iscircle runs first on every pass and always overwrites rad, leaving 0 for a
                    // non-circle. The other tests are gated on point_size before their own
                    // point-count checks: a plain rectangle needs 4 counted corners and exactly 4
                    // points, and matches from isI_sect are labelled T_SECTION while those from
                    // isII_sect are labelled I_SECTION.
                    if (this.iscircle(turn_section, sectionDimens) == true)
                        sectionType = REXSectionType.CIRCLE;
                    else if (point_size == 4 && turn_section.Count == 4)
                        sectionType = REXSectionType.RECTANGLE;
                    else if (point_size == 6 && this.isL_sect(turn_section, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.L_SECTION;
                    else if (point_size == 8 && this.isI_sect(turn_section, true, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.T_SECTION;
                    else if (point_size == 8 && this.isC_sect(turn_section, true, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.C_SECTION;
                    else if (point_size == 4 && this.isI_sect(turn_section, false, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.T_SECTION;
                    else if (point_size == 12 && this.isTT_sect(turn_section, true, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.TT_SECTION;
                    else if (point_size == 4 && this.isTT_sect(turn_section, false, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.TT_SECTION;
                    else if (point_size == 12 && this.isII_sect(turn_section, sectionDimens, ref sectionTurned) == true)
                        sectionType = REXSectionType.I_SECTION;
                    else if (point_size == 3 && this.isTrapDown(turn_section, true, sectionDimens) == true)
                        sectionType = REXSectionType.TRAPEZIUM;
                    else if (point_size == 2 && this.isTrapDown(turn_section, false, sectionDimens) == true)
                        sectionType = REXSectionType.TRAPEZIUM;
                    else if (point_size == 0 && this.isClosed_4line(turn_section, sectionDimens) == true)
                        sectionType = REXSectionType.RECTANGLE;
                    else if (i == 0 && turn_section.Count > 2)
                    {
                        // OTHER can be assigned only on the first pass and only for outlines with
                        // more than two points; the second pass cannot set it, but it keeps the
                        // first pass's OTHER when nothing matches again.
                        sectionType = REXSectionType.OTHER;
                    }
                    
                    // A specific type ends the loop with the current angle, which includes the
                    // extra PI/2 when the match came on the second pass.
                    if (sectionType != REXSectionType.NULL && sectionType != REXSectionType.OTHER)
                        break;

                    // Saves the first pass's box so that, if the quarter turn also fails, OTHER is
                    // reported with the first orientation's b, h and angle.
                    if (i == 0 && sectionType == REXSectionType.OTHER)
                    {
                        temp_B = sectionDimens.b;
                        temp_H = sectionDimens.h;
                        angle += Math.PI / 2;
                    }
                    else if (sectionType == REXSectionType.OTHER)
                    {
                        // The second pass also failed, so the first pass's box is restored and the
                        // quarter turn is undone.
                        sectionDimens.b = temp_B;
                        sectionDimens.h = temp_H;
                        angle -= Math.PI / 2;
                    }
                    else if (i == 0)
                        angle += Math.PI / 2;
                    else if (i == 1)
                        angle -= Math.PI / 2;

                }
            }
            
            // Dimens holds values measured in the frame rotated by angle, not in the input frame.
            m_sectionParams = new REXSectionParams();
            m_sectionParams.type = sectionType;
            m_sectionParams.turned = sectionTurned;
			m_sectionParams.angle = angle;
			m_sectionParams.Dimens = sectionDimens;
			// Circles keep the input contour; every other type keeps the corner list from
			// Points_To_Sect, unrotated, so angle is needed to relate it to the frame Dimens was
			// measured in.
			m_sectionParams.Contour = (sectionType == REXSectionType.CIRCLE ? contour : points);
			
            if (sectionType == REXSectionType.NULL)
                return false;
            return true;
        }

		/// <summary>
		/// Null until the first Analyse call.
		/// </summary>
		public REXSectionParams Params
		{
		    get { return m_sectionParams; }
		}

        /// <summary>
        /// Возвращает ширину прямоугольника обрамляющего сечение
        /// </summary>
        protected double GetRect_B(List<REXxyz> section)
        {
            // Get_CoordLimit gives the minimum corner then the maximum corner, or an empty list
            // when there are no points, in which case the width is 0.
            List<REXxyz> rect = this.Get_CoordLimit(section);

            if (rect.Count != 0)
            {
                REXxyz one = rect[0];
                REXxyz two = rect[1];
                return Math.Abs(one.x - two.x);
            }
            return 0;
        }

        /// <summary>
        /// Возвращает высоту прямоугольника обрамляющего сечение
        /// </summary>
        protected double GetRect_H(List<REXxyz> section)
        {
            List<REXxyz> rect = this.Get_CoordLimit(section);

            if (rect.Count != 0)
            {
                REXxyz one = rect[0];
                REXxyz two = rect[1];

                return Math.Abs(one.y - two.y);
            }
            return 0;
        }

        /// <summary>
        /// The radius is stored as a side effect on every call. A positive radius from
        /// Get_RoundRadius is the only thing that makes the outline a circle.
        /// </summary>
        private bool iscircle(List<REXxyz> point_arr, REXSectionDimens sectionDimens)
        {
            sectionDimens.rad = this.Get_RoundRadius(point_arr);
            if (sectionDimens.rad != 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Accepts exactly six corners on three height levels of two each. If the bottom pair spans
        /// the full width b, the foot is at the bottom: tw is the top pair's span, tf the rise to
        /// the second level, bf = b and w = b - tw. Otherwise turned is set and tf2, bf2 and w2 are
        /// filled instead. Example: (0,0),(10,0),(10,2),(2,2),(2,8),(0,8) gives levels 0, 2 and 8,
        /// tw = 2, tf = 2, bf = 10 and w = 8.
        /// </summary>
        private bool isL_sect(List<REXxyz> point_arr, REXSectionDimens sectionDimens, ref bool turned)
        {
            int point_size = point_arr.Count;
            double[,] point_for_sort = new double[2, point_size];

            for (int i = 0; i < point_size; i++)
            {
                point_for_sort[0, i] = point_arr[i].x;
                point_for_sort[1, i] = point_arr[i].y;
            }

            // Sorting the columns by row 1 orders the corners by y while keeping each x with its
            // y; the two corners within a level come out in no fixed order, which is why every
            // span uses Math.Abs.
            DoQuickSort(ref point_for_sort, 1);

            if (point_size == 6)
            {
                int k = 0;
                double temp = point_for_sort[1, k];

                // Each of these loops checks that the corners of one level share the first one's y
                // within rect_width.
                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                double dis = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);

                if (Math.Abs(dis - sectionDimens.b) < rect_width)
                {
                    turned = false;
                    sectionDimens.tw = Math.Abs(point_for_sort[0, 4] - point_for_sort[0, 5]);
                    sectionDimens.tf = Math.Abs(point_for_sort[1, 0] - point_for_sort[1, 2]);
                    sectionDimens.bf = sectionDimens.b;

                    sectionDimens.w = sectionDimens.b - sectionDimens.tw;
                }
                else
                {
                    turned = true;
                    // Turned case: the narrow leg is the bottom pair, so its span is the
                    // thickness, and the full-width leg's thickness is the gap from the second
                    // level up to the top level.
                    sectionDimens.tw = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
                    sectionDimens.tf2 = Math.Abs(point_for_sort[1, 4] - point_for_sort[1, 2]);
                    sectionDimens.bf2 = sectionDimens.b;

                    sectionDimens.w2 = sectionDimens.b - sectionDimens.tw;
                }
				// Only the first two distinct radii are copied, in the order Points_To_Sect met
				// them.
				if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
				if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
                return true;
            }

            return false;
        }

        /// <summary>
        /// Accepts eight corners on three levels of 2, 4 and 2: a flange with a web, the flange at
        /// the bottom (turned false) or at the top (turned true). Example with the flange at the
        /// bottom: (0,0),(10,0),(10,2),(6,2),(6,8),(4,8),(4,2),(0,2) gives tw = 2 from the top
        /// pair, tf = 2 and bf = 10; after sorting by x (0,0,4,4,6,6,10,10), w = 4, the offset of
        /// the web from the left edge.
        /// </summary>
        private bool isI_sect(List<REXxyz> point_arr, bool isclose, REXSectionDimens sectionDimens, ref bool turned)
        {
            int point_size = point_arr.Count;
            double[,] point_for_sort = new double[2, point_size];

            for (int i = 0; i < point_size; i++)
            {
                point_for_sort[0, i] = point_arr[i].x;
                point_for_sort[1, i] = point_arr[i].y;
            }

            DoQuickSort(ref point_for_sort, 1);

            if (point_size == 8)
            {
                int k = 0;
                double temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 3; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 4;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                double dis = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);

                if (Math.Abs(dis - sectionDimens.b) < rect_width)
                {
                    turned = false;
                    sectionDimens.tw = Math.Abs(point_for_sort[0, 6] - point_for_sort[0, 7]);
                    sectionDimens.tf = Math.Abs(point_for_sort[1, 0] - point_for_sort[1, 2]);
                    sectionDimens.bf = sectionDimens.b;

                    // isclose is false only when Analyse counted four right-angle corners, so the
                    // web sides need not be square. The two middle-level corners whose x matches
                    // neither flange end are taken as the web root, and tw becomes the mean of the
                    // tip and root widths, e.g. 2 and 3 give 2.5.
                    if (!isclose)
                    {
                        int u1 = 0;
                        int u2 = 0;

                        for (int i = 2; i < 6; i++)
                        {
                            if (Math.Abs(point_for_sort[0, i] - point_for_sort[0, 0]) > rect_width && Math.Abs(point_for_sort[0, i] - point_for_sort[0, 1]) > rect_width)
                            {
                                if (u1 == 0)
                                    u1 = i;
                                else
                                    u2 = i;
                            }
                        }

                        sectionDimens.tw = sectionDimens.tw + Math.Abs(point_for_sort[0, u1] - point_for_sort[0, u2]);
                        sectionDimens.tw = sectionDimens.tw / 2;
                    }

                    // After sorting by x the two smallest values are the flange's left end, so w
                    // is the distance from that end to the next corner to the right.
                    this.DoQuickSort(ref point_for_sort, 0);
                    sectionDimens.w = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 2]);
                }
                else
                {

                    turned = true;
                    sectionDimens.tw = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
                    // Flange on top: the web tip is the bottom pair, and tf2 is the gap from the
                    // middle level up to the top pair.
                    sectionDimens.tf2 = Math.Abs(point_for_sort[1, 6] - point_for_sort[1, 2]);
                    sectionDimens.bf2 = sectionDimens.b;

                    if (!isclose)
                    {
                        int u1 = 0;
                        int u2 = 0;

                        for (int i = 2; i < 6; i++)
                        {
                            // Here the flange corners are the top pair, indices 6 and 7, so the
                            // web-root corners are the middle ones that differ from them.
                            if (Math.Abs(point_for_sort[0, i] - point_for_sort[0, 6]) > rect_width && Math.Abs(point_for_sort[0, i] - point_for_sort[0, 7]) > rect_width)
                            {
                                if (u1 == 0)
                                    u1 = i;
                                else
                                    u2 = i;
                            }
                        }

                        sectionDimens.tw = sectionDimens.tw + Math.Abs(point_for_sort[0, u1] - point_for_sort[0, u2]);
                        sectionDimens.tw = sectionDimens.tw / 2;
                    }

                    this.DoQuickSort(ref point_for_sort, 0);
                    sectionDimens.w2 = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 2]);
                }
				if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
				if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
                return true;
            }

            return false;
        }

        /// <summary>
        /// Accepts eight corners on four levels of two each. tf and tf2 are the bottom and top
        /// flange thicknesses (first to second level, third to top level), bf and bf2 their spans,
        /// and turned is set when the bottom pair is narrower than b. Example:
        /// (0,0),(8,0),(8,2),(2,2),(2,8),(8,8),(8,10),(0,10) gives tf = tf2 = 2, bf = bf2 = 8,
        /// turned false.
        /// </summary>
        private bool isC_sect(List<REXxyz> point_arr, bool isclose, REXSectionDimens sectionDimens, ref bool turned)
        {
            int point_size = point_arr.Count;
            double[,] point_for_sort = new double[2, point_size];

            for (int i = 0; i < point_size; i++)
            {
                point_for_sort[0, i] = point_arr[i].x;
                point_for_sort[1, i] = point_arr[i].y;
            }

            DoQuickSort(ref point_for_sort, 1);

            if (point_size == 8)
            {
                int k = 0;
                double temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }
                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                double dis = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);

                if (Math.Abs(dis - sectionDimens.b) < rect_width)
                    turned = false;
                else
                    turned = true;

                sectionDimens.tf = Math.Abs(point_for_sort[1, 0] - point_for_sort[1, 2]);
                sectionDimens.tf2 = Math.Abs(point_for_sort[1, 5] - point_for_sort[1, 6]);
                sectionDimens.bf = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
                sectionDimens.bf2 = Math.Abs(point_for_sort[0, 6] - point_for_sort[0, 7]);

                this.DoQuickSort(ref point_for_sort, 0);

                // Four corners at the smallest x mean the flange tips are on the left and the back
                // is on the right, so tw runs from x[4] to x[7]; otherwise the back is on the left
                // and tw = x[2] - x[0]. Example: x values 0,0,2,2,8,8,8,8 give tw = 2.
                if (Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 3]) < POINT_IS_SENS)
                    sectionDimens.tw = Math.Abs(point_for_sort[0, 4] - point_for_sort[0, 7]);
                else
                    sectionDimens.tw = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 2]);

				if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
				if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];
                return true;
            }

            return false;
        }

        /// <summary>
        /// Double-tee test: the levels must hold 4, 6 and 2 corners or 2, 6 and 4, that is the web
        /// ends or the flange, a level shared by both web roots, and the flange or the web ends.
        /// </summary>
        private bool isTT_sect(List<REXxyz> point_arr, bool isclose, REXSectionDimens sectionDimens, ref bool turned)
        {
            int point_size = point_arr.Count;
            double[,] point_for_sort = new double[2, point_size];

            for (int i = 0; i < point_size; i++)
            {
                point_for_sort[0, i] = point_arr[i].x;//x
                point_for_sort[1, i] = point_arr[i].y;//y
            }

            DoQuickSort(ref point_for_sort, 1);

            if (point_size == 12)
            {
                int k = 0;
                double temp = point_for_sort[1, k];
                // n is the size of the bottom level: 2 when the fourth-lowest corner already sits
                // higher than the lowest, else 4; the top level then holds 6 - n corners.
                int n = Math.Abs(point_for_sort[1, 0] - point_for_sort[1, 3]) > rect_width ? 2 : 4;

                for (int i = k; i <= k + n - 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                k = k + n;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 5; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                k = k + 6;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 5 - n; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

				double dis = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
						
                // A full-width bottom pair means the flange is at the bottom and the four web ends
                // are the highest corners, indices 8 to 11. Sorting their x puts one web's two
                // ends first, so tw is that web's width. Example: flange 0..20 with webs 4..6 and
                // 14..16 gives web ends 4, 6, 14, 16 and tw = 2.
                if (Math.Abs(dis - sectionDimens.b) < rect_width)
                {
				    double[] arr_for_sort = new double[4];

                    arr_for_sort[0] = point_for_sort[0, 8];
                    arr_for_sort[1] = point_for_sort[0, 9];
                    arr_for_sort[2] = point_for_sort[0, 10];
                    arr_for_sort[3] = point_for_sort[0, 11];

					DoQuickSort(ref arr_for_sort);
					
                    turned = false;
                    sectionDimens.tw = Math.Abs(arr_for_sort[0] - arr_for_sort[1]);
                    sectionDimens.tf = Math.Abs(point_for_sort[1, 0] - point_for_sort[1, 2]);
                    sectionDimens.bf = sectionDimens.b;

                    // With tapered webs, the six middle-level corners sorted by x have the first
                    // web root between the second and third values, and its width is averaged with
                    // the tip width. Example: 0,4,6,14,16,20 gives a root width of 2.
                    if (!isclose)
                    {
                        double[] arr_for_sort2 = new double[6];

                        arr_for_sort2[0] = point_for_sort[0, 2];
                        arr_for_sort2[1] = point_for_sort[0, 3];
                        arr_for_sort2[2] = point_for_sort[0, 4];
                        arr_for_sort2[3] = point_for_sort[0, 5];
                        arr_for_sort2[4] = point_for_sort[0, 6];
                        arr_for_sort2[5] = point_for_sort[0, 7];

                        DoQuickSort(ref arr_for_sort2);
                        sectionDimens.tw = sectionDimens.tw + Math.Abs(arr_for_sort2[1] - arr_for_sort2[2]);
                        sectionDimens.tw = sectionDimens.tw / 2;
                    }
                }
                else
                {
					// Flange on top: the web ends are the four lowest corners, and the flange
					// thickness is the gap from the middle level (index 9) to the top (index 11).
					double[] arr_for_sort = new double[4];

                    arr_for_sort[0] = point_for_sort[0, 0];
                    arr_for_sort[1] = point_for_sort[0, 1];
					arr_for_sort[2] = point_for_sort[0, 2];
                    arr_for_sort[3] = point_for_sort[0, 3];
					
					DoQuickSort(ref arr_for_sort);

                    turned = true;
                    sectionDimens.tw = Math.Abs(arr_for_sort[0] - arr_for_sort[1]);
                    sectionDimens.tf2 = Math.Abs(point_for_sort[1, 9] - point_for_sort[1, 11]);
                    sectionDimens.bf2 = sectionDimens.b;
                    
                    if (!isclose)
                    {
						double[] arr_for_sort2 = new double[6];

                        arr_for_sort2[0] = point_for_sort[0, 4];
                        arr_for_sort2[1] = point_for_sort[0, 5];
                        arr_for_sort2[2] = point_for_sort[0, 6];
                        arr_for_sort2[3] = point_for_sort[0, 7];
                        arr_for_sort2[4] = point_for_sort[0, 8];
                        arr_for_sort2[5] = point_for_sort[0, 9];

                        DoQuickSort(ref arr_for_sort2);
                        sectionDimens.tw = sectionDimens.tw + Math.Abs(arr_for_sort2[1] - arr_for_sort2[2]);
                        sectionDimens.tw = sectionDimens.tw / 2;
                    }
                }
                
                // Sorted by x, w is the offset from the left edge to the first web and w2 the gap
                // between the webs. Example: 0,0,4,4,6,6,14,14,16,16,20,20 gives w = 4 and w2 = 8.
                this.DoQuickSort(ref point_for_sort, 0);
                sectionDimens.w = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 2]);
                sectionDimens.w2 = Math.Abs(point_for_sort[0, 5] - point_for_sort[0, 6]);

				if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
				if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
                return true;
            }
            return false;
        }

        /// <summary>
        /// Accepts twelve corners on four levels of 2, 4, 4 and 2: flanges at the bottom and the
        /// top with a web between them, and turned is always false. bf and bf2 are the bottom and
        /// top pair spans, tf and tf2 the two flange thicknesses. Example: flanges 0..10 at y 0..2
        /// and 8..10 with a web at 4..6 give bf = bf2 = 10 and tf = tf2 = 2.
        /// </summary>
        private bool isII_sect(List<REXxyz> point_arr, REXSectionDimens sectionDimens, ref bool turned)
        {
            int point_size = point_arr.Count;
            double[,] point_for_sort = new double[2, point_size];

            for (int i = 0; i < point_size; i++)
            {
                point_for_sort[0, i] = point_arr[i].x;
                point_for_sort[1, i] = point_arr[i].y;
            }

            DoQuickSort(ref point_for_sort, 1);

            if (point_size == 12)
            {
                int k = 0;
                double temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                k = k + 2;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 3; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                k = k + 4;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 3; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                k = k + 4;
                temp = point_for_sort[1, k];

                for (int i = k; i <= k + 1; i++)
                {
                    if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                        return false;
                }

                turned = false;
                sectionDimens.bf = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
                sectionDimens.bf2 = Math.Abs(point_for_sort[0, 11] - point_for_sort[0, 10]);
                sectionDimens.tf = Math.Abs(point_for_sort[1, 0] - point_for_sort[1, 2]);
                sectionDimens.tf2 = Math.Abs(point_for_sort[1, 10] - point_for_sort[1, 6]);

                this.DoQuickSort(ref point_for_sort, 0);
                // For that example the sorted x values are 0,0,0,0,4,4,6,6,10,10,10,10, so x[4]
                // and x[6] are the two web faces and tw = 2.
                sectionDimens.tw = Math.Abs(point_for_sort[0, 4] - point_for_sort[0, 6]);
				if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
				if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
                return true;
            }
            return false;
        }

        /// <summary>
        /// With isclose true, five corners are needed: a pair at the bottom, a lone corner at index
        /// 2 and a pair at the top. With isclose false, six corners are needed as three pairs. In
        /// both cases every checked corner must lie within the min..max x of a reference pair,
        /// widened by rect_width.
        /// </summary>
        private bool isTrapDown(List<REXxyz> point_arr, bool isclose, REXSectionDimens sectionDimens)
        {
            int point_size = point_arr.Count;
            double[,] point_for_sort = new double[2, point_size];

            for (int i = 0; i < point_size; i++)
            {
                point_for_sort[0, i] = point_arr[i].x;//x
                point_for_sort[1, i] = point_arr[i].y;//y
            }

            DoQuickSort(ref point_for_sort, 1);

            if (isclose == true)
            {
                if (point_size == 5)
                {
                    int k = 0;
                    double temp = point_for_sort[1, k];
                    // The bottom pair's x range bounds every other checked corner, so this case
                    // accepts only outlines whose top is no wider than their bottom.
                    double min = point_for_sort[0, k] < point_for_sort[0, k + 1] ? point_for_sort[0, k] : point_for_sort[0, k + 1];
                    double max = point_for_sort[0, k] > point_for_sort[0, k + 1] ? point_for_sort[0, k] : point_for_sort[0, k + 1];

                    for (int i = k; i <= k + 1; i++)
                    {
                        if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                            return false;
                        if ((min > point_for_sort[0, i] && Math.Abs(min - point_for_sort[0, i]) > rect_width) ||
                            (max < point_for_sort[0, i] && Math.Abs(max - point_for_sort[0, i]) > rect_width))
                            return false;
                    }

                    // Index 2 is skipped: the lone middle corner has its own height, and k jumps
                    // straight to the top pair at indices 3 and 4.
                    k = k + 3;
                    temp = point_for_sort[1, k];

                    for (int i = k; i <= k + 1; i++)
                    {
                        if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                            return false;
                        if ((min > point_for_sort[0, i] && Math.Abs(min - point_for_sort[0, i]) > rect_width) ||
                            (max < point_for_sort[0, i] && Math.Abs(max - point_for_sort[0, i]) > rect_width))
                            return false;
                    }

                    double dis = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);

                    // b2 is the span of whichever pair is not the full width b.
                    if (Math.Abs(dis - sectionDimens.b) < rect_width)
                    {
                        sectionDimens.b2 = Math.Abs(point_for_sort[0, 4] - point_for_sort[0, 3]);
                    }
                    else
                    {
                        sectionDimens.b2 = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
                    }

                    // w is how much narrower that side is than b, and hadd2 is the height of the
                    // lone middle corner above the bottom. Example: bottom 0..10, top 2..8 and the
                    // middle corner at y 3 give b2 = 6, w = 4 and hadd2 = 3.
                    sectionDimens.w = sectionDimens.b - sectionDimens.b2;
                    sectionDimens.hadd = sectionDimens.h;
                    sectionDimens.hadd2 = Math.Abs(point_for_sort[1, 1] - point_for_sort[1, 2]);
					
					if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
					if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
                    return true;
                }
            }
            else if (isclose == false)
            {
                if (point_size == 6)
                {
                    int k = 0;
                    double temp = point_for_sort[1, k];
                    double dis = Math.Abs(point_for_sort[0, k] - point_for_sort[0, k + 1]);
                    double dis2 = Math.Abs(point_for_sort[0, k + 2] - point_for_sort[0, k + 3]);
                    double min = 0;
                    double max = 0;

                    // When the bottom two pairs have equal spans the lower part is straight-sided
                    // and the bottom pair bounds x; otherwise the top pair does.
                    if (Math.Abs(dis - dis2) < rect_width)
                    {
                        min = point_for_sort[0, k] < point_for_sort[0, k + 1] ? point_for_sort[0, k] : point_for_sort[0, k + 1];
                        max = point_for_sort[0, k] > point_for_sort[0, k + 1] ? point_for_sort[0, k] : point_for_sort[0, k + 1];
                    }
                    else
                    {
                        min = point_for_sort[0, k + 4] < point_for_sort[0, k + 5] ? point_for_sort[0, k + 4] : point_for_sort[0, k + 5];
                        max = point_for_sort[0, k + 4] > point_for_sort[0, k + 5] ? point_for_sort[0, k + 4] : point_for_sort[0, k + 5];
                    }

                    for (int i = k; i <= k + 1; i++)
                    {
                        if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                            return false;
                        if ((min > point_for_sort[0, i] && Math.Abs(min - point_for_sort[0, i]) > rect_width) ||
                            (max < point_for_sort[0, i] && Math.Abs(max - point_for_sort[0, i]) > rect_width))
                            return false;
                    }

                    k = k + 2;
                    temp = point_for_sort[1, k];
                    // The middle pair is only checked against the x bounds, not for a common
                    // height.
                    for (int i = k; i <= k + 1; i++)
                    {
                        if ((min > point_for_sort[0, i] && Math.Abs(min - point_for_sort[0, i]) > rect_width) ||
                            (max < point_for_sort[0, i] && Math.Abs(max - point_for_sort[0, i]) > rect_width))
                            return false;
                    }
                    k = k + 2;
                    temp = point_for_sort[1, k];
                    for (int i = k; i <= k + 1; i++)
                    {
                        if (Math.Abs(temp - point_for_sort[1, i]) > rect_width)
                            return false;
                        if ((min > point_for_sort[0, i] && Math.Abs(min - point_for_sort[0, i]) > rect_width) ||
                            (max < point_for_sort[0, i] && Math.Abs(max - point_for_sort[0, i]) > rect_width))
                            return false;
                    }
                    dis = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);

                    if (Math.Abs(dis - sectionDimens.b) < rect_width)
                    {
                        sectionDimens.b2 = Math.Abs(point_for_sort[0, 4] - point_for_sort[0, 5]);
                    }
                    else
                    {
                        sectionDimens.b2 = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 1]);
                    }

                    // Indices 2 and 3 are the middle pair, which need not be level, so hadd and
                    // hadd2 are the heights of its two corners above the bottom. Example: y values
                    // 0,0,3,5,8,8 give hadd = 3 and hadd2 = 5.
                    sectionDimens.hadd = Math.Abs(point_for_sort[1, 1] - point_for_sort[1, 2]);
                    sectionDimens.hadd2 = Math.Abs(point_for_sort[1, 1] - point_for_sort[1, 3]);
					
					if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
					if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
	
                    // After sorting by x, w is the gap between the first and third smallest x and
                    // w2 the gap between the fourth and sixth. Example: 0,0,2,8,10,10 gives w = 2
                    // and w2 = 2.
                    this.DoQuickSort(ref point_for_sort, 0);
                    sectionDimens.w = Math.Abs(point_for_sort[0, 0] - point_for_sort[0, 2]);
                    sectionDimens.w2 = Math.Abs(point_for_sort[0, 3] - point_for_sort[0, 5]);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Recognises eight corners with four edges along the axes and, after a 45° turn, four more
        /// along the axes, such as a rectangle with its corners cut at 45°. max_w and min_w run
        /// across both passes; b and h come from the box of the pass holding the longest edge, and
        /// the shortest edge divided by sqrt 2 gives the cut's leg. Example: a 10 by 6 rectangle
        /// with 1 by 1 cuts has axis edges 8, 4, 8, 4 and cut edges of sqrt 2, so w = w2 = 1, b =
        /// 10 and h = 6.
        /// </summary>
        private bool isClosed_4line(List<REXxyz> point_arr, REXSectionDimens sectionDimens)
        {
            int point_size = point_arr.Count;
            REXxyz xpoint = new REXxyz(1, 0, 0);
            List<REXxyz> turn_points = new List<REXxyz>();

            if (point_size == 8)
            {
                double angle = 0;
                double max_w = 0;
                double min_w = 0;

                for (int k = 0; k < 2; k++)
                {
                    int count = 0;
                    bool count_max = false;
                    List<REXxyz> points_t = this.Rotate(point_arr, angle, false);

                    for (int i = 0; i < point_size; i++)
                    {
                        int p = i == (point_size - 1) ? 0 : i + 1;
						
						REXxyz one = points_t[i];
						REXxyz two = points_t[p];
                        REXxyz one_two = NormalizeXYZ(this.MinusXYZ(two, one));
						
                        // An edge counts when its direction is parallel to x (|dot| near 1) or to
                        // y (dot near 0), within POINT_IS_SENS.
                        if (Math.Abs(Math.Abs(this.DotMult(xpoint, one_two)) - 1) < POINT_IS_SENS ||
                            Math.Abs(this.DotMult(xpoint, one_two)) < POINT_IS_SENS)
                        {
                            count++;
							
							double dis = LenXYZ(two, one);
							
                            if (max_w < dis)
                            {
                                max_w = dis;
                                count_max = true;
                            }

                            // 0 marks min_w as not yet set, so the first counted length takes its
                            // place.
                            if (min_w == 0)
                                min_w = dis;

                            if (min_w > dis)
                                min_w = dis;
                        }
                    }
					
                    if (count != 4)
                        return false;

                    // Only a pass that raised the maximum replaces the box, so in the example
                    // above the unrotated first pass supplies b and h.
                    if (count_max)
                        turn_points = this.Get_CoordLimit(points_t);

                    // The second pass turns counterclockwise by 45° (sign false) so the cut edges
                    // become axis-aligned.
                    angle = Math.PI / 4;
                }

                sectionDimens.w = min_w / Math.Sqrt(2);
                sectionDimens.w2 = sectionDimens.w;


                sectionDimens.b = turn_points[1].x - turn_points[0].x;
                sectionDimens.h = turn_points[1].y - turn_points[0].y;
				
				if (arr_p.Count >= 1) sectionDimens.r = arr_p[0];
				if (arr_p.Count >= 2) sectionDimens.r2 = arr_p[1];				
				
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns two points, the componentwise minimum and maximum, or an empty list for null or
        /// empty input; GetRect_B, GetRect_H and Get_Alpha check Count before indexing it.
        /// </summary>
        private List<REXxyz> Get_CoordLimit(List<REXxyz> point)
        {
            List<REXxyz> limit = new List<REXxyz>();

            if (point != null)
            {
                double[] coordLimit = new double[6];

                if (point.Count > 0)
                {
                    // Seeding both corners with the first point lets the loop use plain
                    // comparisons with no sentinel values.
                    coordLimit[0] = point[0].x;
                    coordLimit[1] = point[0].y;
                    coordLimit[2] = point[0].z;
                    coordLimit[3] = coordLimit[0];
                    coordLimit[4] = coordLimit[1];
                    coordLimit[5] = coordLimit[2];

                    foreach (REXxyz m_point in point)
                    {
                        coordLimit[0] = coordLimit[0] > m_point.x ? m_point.x : coordLimit[0];
                        coordLimit[1] = coordLimit[1] > m_point.y ? m_point.y : coordLimit[1];
                        coordLimit[2] = coordLimit[2] > m_point.z ? m_point.z : coordLimit[2];
                        coordLimit[3] = coordLimit[3] < m_point.x ? m_point.x : coordLimit[3];
                        coordLimit[4] = coordLimit[4] < m_point.y ? m_point.y : coordLimit[4];
                        coordLimit[5] = coordLimit[5] < m_point.z ? m_point.z : coordLimit[5];
                    }

                    {
                        REXxyz one = new REXxyz(coordLimit[0], coordLimit[1], coordLimit[2]);

                        {
                            REXxyz two = new REXxyz(coordLimit[3], coordLimit[4], coordLimit[5]);

                            limit.Add(one);
                            limit.Add(two);
                        }
                    }
                }
            }

            return limit;
        }

        /// <summary>
        /// Builds a new list of new points through RotateXYZ and leaves the input list unchanged.
        /// </summary>
        private List<REXxyz> Rotate(List<REXxyz> points, double angle, bool sign)
        {
            List<REXxyz> post_point = new List<REXxyz>();

            for (int i = 0; i < points.Count; i++)
            {
                REXxyz point = RotateXYZ(points[i], angle, sign);
                post_point.Add(point);
            }

            return post_point;
        }
		
        /// <summary>
        /// Rotates about the origin in the xy plane and keeps z; sign true turns by -angle
        /// (clockwise), false by +angle. Example: (1,0) at PI/2 becomes (0,-1) with sign true and
        /// (0,1) with sign false.
        /// </summary>
        private REXxyz RotateXYZ(REXxyz point, double angle, bool sign)
        {
  			double cos = Math.Cos(angle);
			double sin = Math.Sin(angle);

			if (sign == true)
				return new REXxyz(cos * point.x + sin * point.y, -sin * point.x + cos * point.y, point.z);

			return new REXxyz(cos * point.x - sin * point.y, sin * point.x + cos * point.y, point.z);
        }

        /// <summary>
        /// Returns one minus two, the vector pointing from two to one.
        /// </summary>
        private REXxyz MinusXYZ(REXxyz one, REXxyz two)
        {
			double x = one.x - two.x;
            double y = one.y - two.y;
            double z = one.z - two.z;

            return new REXxyz(x, y, z);
        }

        public REXxyz AddXYZ(REXxyz p1, REXxyz p2)
        {
            double x = p1.x + p2.x;
            double y = p1.y + p2.y;
            double z = p1.z + p2.z;

            return new REXxyz(x, y, z);
        }

        /// <summary>
        /// A zero vector comes back as (0,0,0) with no division, so its dot product with anything
        /// is 0 and the callers' perpendicular tests treat it as square to any edge.
        /// </summary>
        private REXxyz NormalizeXYZ(REXxyz one)
        {
            double len = LenXYZ(one);

            if (len != 0)
            {
                double x = one.x / len;
                double y = one.y / len;
                double z = one.z / len;

                return new REXxyz(x, y, z);
            }

            return new REXxyz(0, 0, 0);
        }

        private double DotMult(REXxyz p1, REXxyz p2)
        {
            return (p1.x * p2.x) + (p1.y * p2.y) + (p1.z * p2.z);
        }

        /// <summary>
        /// Treats a polygon of at least eight points as a circle when every vertex is as far from
        /// the box centre as point 0 and every edge is as long as the first, both within
        /// round_width. A mismatch is forgiven only where that vertex's outgoing edge is itself no
        /// longer than round_width, such as at a repeated closing point. Returns the radius, or 0.
        /// Example: a regular octagon with vertices at radius 10 on the axes and diagonals has box
        /// centre (0,0) and equal edges, so it returns 10.
        /// </summary>
        private double Get_RoundRadius(List<REXxyz> point)
        {
            if (point.Count >= 8)
            {
                List<REXxyz> list = this.Get_CoordLimit(point);
                double len_rad = Get_decart_len(point, list);

                double len_check = LenXYZ(point[0], point[1]);

                REXxyz cp = new REXxyz(list[0].x + (list[1].x - list[0].x) / 2, list[0].y + (list[1].y - list[0].y) / 2, list[0].z + (list[1].z - list[0].z) / 2);

                for (int i = 0; i < point.Count; i++)
                {
                    // p wraps to 0, so the closing edge from the last point back to the first is
                    // checked as well.
                    int p = i == (point.Count - 1) ? 0 : i + 1;
                    REXxyz pc = point[i];

                    pc = this.MinusXYZ(pc, cp);

                    double dec_len = this.LenXYZ(pc);
                    double len = LenXYZ(point[i], point[p]);

                    if (Math.Abs(len_rad - dec_len) > round_width || Math.Abs(len_check - len) > round_width)
                    {
                        if (Math.Abs(len) > round_width)
                            return 0;
                    }
                }

                return len_rad;
            }

            return 0;
        }

        /// <summary>
        /// Takes the bottom-left box corner if a point sits there, else the last point found at the
        /// minimum y. It returns the angle to the x axis of the edge leaving that point towards a
        /// neighbour on its right, folded into (-PI/4, PI/4], or 0 when there is no such edge.
        /// Example: an edge rising at 60° gives 60° - 90° = -30°, and the clockwise turn by -30° in
        /// Analyse makes it vertical.
        /// </summary>
        private double Get_Alpha(List<REXxyz> point)
        {
            int del_mark = -1;
            double angle = 0;

            List<REXxyz> rect = this.Get_CoordLimit(point);

            if (rect.Count != 0)
            {
                for (int i = 0; i < point.Count; i++)
                {
                    if (Math.Abs(point[i].x - rect[0].x) < round_width && Math.Abs(point[i].y - rect[0].y) < round_width)
                    {
                        del_mark = i;
                        break;
                    }
                    else if (Math.Abs(point[i].y - rect[0].y) < round_width)
                    {
                        del_mark = i;
                    }
                }

                if (del_mark != -1)
                {
                    // b and c are the previous and next indices around the closed outline,
                    // wrapping at both ends.
                    int b = del_mark > 0 ? del_mark - 1 : point.Count - 1;
                    int c = del_mark == point.Count - 1 ? 0 : del_mark + 1;
					
                    if (Math.Abs(point[del_mark].y - rect[0].y) < round_width && (point[b].x - point[del_mark].x) > round_width)
                    {
                        REXxyz pt1 = NormalizeXYZ(this.MinusXYZ(point[b], point[del_mark]));
                        // z is dropped and the vector is renormalised so that the angle is
                        // measured in the xy plane only.
                        pt1.z = 0;
                        pt1 = this.NormalizeXYZ(pt1);

                        REXxyz pt2 = new REXxyz(1, 0, 0);

                        angle = Math.Acos(pt1.x * pt2.x + pt1.y * pt2.y + pt1.z * pt2.z);
						
                        if (angle > Math.PI / 4)
                            angle = angle - Math.PI / 2;

                    }
                    else if (Math.Abs(point[del_mark].y - rect[0].y) < round_width && (point[c].x - point[del_mark].x) > round_width)
                    {
                        REXxyz pt1 = NormalizeXYZ(this.MinusXYZ(point[c], point[del_mark]));

                        REXxyz pt2 = new REXxyz(1, 0, 0);

                        angle = Math.Acos(pt1.x * pt2.x + pt1.y * pt2.y + pt1.z * pt2.z);
						
                        if (angle > Math.PI / 4)
                            angle = angle - Math.PI / 2;
                    }
                }
            }
            return angle;
        }

        /// <summary>
        /// Distance from the first point to the centre of box rect, used by Get_RoundRadius as the
        /// reference radius.
        /// </summary>
        private double Get_decart_len(List<REXxyz> list, List<REXxyz> rect)
        {
            REXxyz one = list[0];
            REXxyz center = new REXxyz(rect[0].x + (rect[1].x - rect[0].x) / 2, rect[0].y + (rect[1].y - rect[0].y) / 2, rect[0].z + (rect[1].z - rect[0].z) / 2);
            one = this.MinusXYZ(one, center);

            return this.LenXYZ(one);
        }

        private double LenXYZ(REXxyz one, REXxyz two)
        {
            double x = one.x - two.x;
            double y = one.y - two.y;
            double z = one.z - two.z;

            return Math.Sqrt(x * x + y * y + z * z);
        }

        private double LenXYZ(REXxyz p)
        {
            double x = p.x;
            double y = p.y;
            double z = p.z;

            return Math.Sqrt(x * x + y * y + z * z);
        }
        
        /// <summary>
        /// Walks the outline once and writes the kept corners to points_out. Collinear vertices are
        /// dropped, and right-angle vertices are kept and counted. Other vertices are kept
        /// uncounted or, with WITH_PROBABLE_ARC, taken as the start of an arc of equal chords,
        /// which is replaced by the counted intersection of the straight edges on either side while
        /// its radius goes to arr_p. Returns the number of counted corners.
        /// </summary>
        private int Points_To_Sect(List<REXxyz> points_in, List<REXxyz> points_out, REXAnalizeType anl_arc_type)
        {
            int point_conter = 0;
            int point_size = points_in.Count - 1;
			
            // The walk starts at the end point of the longest edge, so the first vertex examined
            // has that edge as its incoming side.
            int max_point_index = this.Get_MaxLen(points_in);

            arr_p.Clear();
            points_out.Clear();

            // A contour that already passes the circle test is never arc-merged, so its vertices
            // survive as separate corners.
            if (this.Get_RoundRadius(points_in) != 0)
                anl_arc_type = REXAnalizeType.ONLY_LINE;
            
            // A closing point that repeats the first is dropped, so point_size becomes the last
            // index of the distinct points and point_size + 1 their count.
            if (this.IsEquilPoint(points_in[0], points_in[point_size]))
                point_size = point_size - 1;

            for (int i = 0; i <= point_size; i++)
            {
                // GetIndxSect wraps the indices, so the walk goes round the outline from
                // max_point_index, and the predecessor of vertex 0 is the last point.
                int IndxP0 = REXSectionGeometry.GetIndxSect(point_size + 1, i + max_point_index);
                int IndxP2 = REXSectionGeometry.GetIndxSect(point_size + 1, IndxP0 + 1);
                int IndxP1 = REXSectionGeometry.GetIndxSect(point_size + 1, IndxP0 - 1);

                REXxyz P0_P2 = MinusXYZ(points_in[IndxP2], points_in[IndxP0]);//второй отрезок
                REXxyz P1_P0 = MinusXYZ(points_in[IndxP0], points_in[IndxP1]);//первый отрезок

                double p0_p2 = LenXYZ(P0_P2);
				double p1_p0 = LenXYZ(P1_P0);

                P0_P2 = NormalizeXYZ(P0_P2);
                P1_P0 = NormalizeXYZ(P1_P0);
				
                // |dot| below rect_width means the two edges meet at a right angle; a zero-length
                // edge normalises to (0,0,0) and also lands here.
                if (Math.Abs(DotMult(P0_P2, P1_P0)) < rect_width)
                {
                    if (this.Add_to_Line(points_out, points_in[IndxP0]))
                        point_conter++;
                }
                else if (Math.Abs(Math.Abs(DotMult(P0_P2, P1_P0)) - 1) > rect_width)
                {
                    // A vertex that is neither square nor collinear may start an arc, so the scan
                    // looks forward edge by edge for one perpendicular to the incoming edge P1_P0.
                    if (anl_arc_type == REXAnalizeType.WITH_PROBABLE_ARC)
                    {
                        // last is the length of the first chord; each later chord must match it
                        // within rect_width, or the scan stops and the vertex is kept as a plain,
                        // uncounted corner.
                        double last = p0_p2;

                        for (int j = i + 1; j <= point_size; j++)
                        {
                            int IndxP0_1 = REXSectionGeometry.GetIndxSect(point_size + 1, j + max_point_index);
                            IndxP2 = REXSectionGeometry.GetIndxSect(point_size + 1, IndxP0_1 + 1);
                            P0_P2 = MinusXYZ(points_in[IndxP2], points_in[IndxP0_1]);

                            p0_p2 = LenXYZ(P0_P2);
                            P0_P2 = NormalizeXYZ(P0_P2);

                            if (Math.Abs(DotMult(P0_P2, P1_P0)) < rect_width)
                            {
                                REXxyz tempp = new REXxyz();
                                // The corner that replaces the arc is where the line of the
                                // incoming edge meets the line of the perpendicular edge; with
                                // check false it may lie outside both segments. Example: an edge
                                // along y = 0 ending at (9,0), a chord to (10,1) and an edge up x
                                // = 10 give the corner (10,0).
                                this.Det4(points_in[IndxP1], points_in[IndxP0], points_in[IndxP0_1], points_in[IndxP2], false, out tempp);

                                if (this.Add_to_Line(points_out, tempp))
                                    point_conter++;
								
								// The radius is fitted from the arc's first and last points and
								// the direction of the edge that leaves the arc.
								double res = this.Get_Arc_R(points_in[IndxP0], points_in[IndxP0_1], P0_P2);
								
					            if (!this.IsContainsInList(this.arr_p, res))
                                    this.arr_p.Add(res);
								
                                // Setting i to j skips the arc's inner vertices; after the loop's
                                // increment the walk resumes at the far end of the perpendicular
                                // edge.
                                i = j;
                                break;
                            }
                            else if (Math.Abs(last - p0_p2) > rect_width)
                            {
                                // A chord of a different length ends the candidate arc: the vertex
                                // is kept uncounted and the walk carries on from the next vertex.
                                this.Add_to_Line(points_out, points_in[IndxP0]);
                                break;
                            }
                        }
                    }
                    else
                    {
                        // Without arc analysis the vertex is kept but, unlike a right-angle
                        // corner, not counted.
                        this.Add_to_Line(points_out, points_in[IndxP0]);
                    }
                }
            }

            return point_conter;
        }

        /// <summary>
        /// Returns the index of the end point of the longest edge, including the closing edge from
        /// the last point back to point 0. Ties keep the earlier edge, and an outline whose edges
        /// are all zero length gives 0. Example: (0,0),(10,0),(10,2),(0,2) gives 1.
        /// </summary>
        private int Get_MaxLen(List<REXxyz> point)
        {
            int indx = 0;
            double len = 0;

            for (int i = point.Count - 1, j = 0; j <= i; j++)
            {
                int p = j == i ? 0 : j + 1;

                double m_len = LenXYZ(point[j], point[p]);

                if (len < m_len)
                {
                    len = m_len;
                    indx = p;
                }
            }

            return indx;
        }
		
		/// <summary>
		/// p0 and p1 are the arc's end points and p2 the direction of the edge leaving p1. The
		/// centre is where the perpendicular bisector of the chord p0-p1 meets the normal to p2
		/// through p1, and the radius is the centre's distance to p1. Example: p0 (9,0), p1 (10,1)
		/// and p2 (0,1) give the bisector x + y = 10 meeting y = 1 at (9,1), so the radius is 1.
		/// </summary>
		private double Get_Arc_R(REXxyz p0, REXxyz p1, REXxyz p2)
		{
			
			REXxyz vector = this.MinusXYZ(p1, p0);
			REXxyz vector2 = new REXxyz(p2.x, p2.y, p2.z);

			vector = NormalizeXYZ(vector);
			vector2 = NormalizeXYZ(vector2);

			// Both directions are turned 90° counterclockwise so that they become the two normals.
			vector = RotateXYZ(vector, Math.PI / 2, false); 
			vector2 = RotateXYZ(vector2, Math.PI / 2, false); 

			REXxyz center = new REXxyz(p0.x + (p1.x - p0.x) / 2, p0.y + (p1.y - p0.y) / 2, p0.z + (p1.z - p0.z) / 2);
			REXxyz center2 = AddXYZ(center, vector);
			REXxyz p1_2 = p1;
			REXxyz p2_2 = AddXYZ(p1_2, vector2);

			REXxyz dest = new REXxyz();
			this.Det4(center, center2, p1_2, p2_2, false, out  dest);
			
			return this.LenXYZ(dest, p1);
		}

        /// <summary>
        /// Appends the point unless it matches the first point in the list within round_width, so a
        /// corner reached again at the end of the walk is not added twice; only the first point is
        /// compared. Returns whether the point was added.
        /// </summary>
        private bool Add_to_Line(List<REXxyz> m_points, REXxyz point)
        {
            if (m_points.Count != 0)
            {
                if (this.IsEquilPoint(m_points[0], point) == false)
                {
                    m_points.Add(point);
					return true;
                }
                return false;
            }

            m_points.Add(point);
            return true;
        }

        /// <summary>
        /// Each coordinate is compared separately with round_width, so the tolerance region is a
        /// box, not a sphere.
        /// </summary>
        private bool IsEquilPoint(REXxyz p1, REXxyz p2)
        {
            if (Math.Abs(p1.x - p2.x) < round_width &&
                Math.Abs(p1.y - p2.y) < round_width &&
                Math.Abs(p1.z - p2.z) < round_width)
                return true;
            return false;
        }

        /// <summary>
        /// Intersects the infinite lines through p1-p2 and p3-p4 in the xy plane and takes z from
        /// p1. Returns false, with p_intersect left as a new REXxyz, when the lines are parallel
        /// within POINT_IS_SENS; with check true it also returns false when the point falls off
        /// either segment.
        /// </summary>
        private bool Det4(REXxyz p1, REXxyz p2, REXxyz p3, REXxyz p4, bool check, out REXxyz p_intersect)
        {
            
			double x = 0;
            double y = 0;
            REXxyz d1 = this.MinusXYZ(p2, p1);
            REXxyz d2 = this.MinusXYZ(p4, p3);

            d1 = this.NormalizeXYZ(d1);
            d2 = this.NormalizeXYZ(d2);
			
			p_intersect = new REXxyz();
			
            if (Math.Abs(Math.Abs(this.DotMult(d1, d2)) - 1) < POINT_IS_SENS)
                return false;

            Double[] line1_y = this.GetLineY_X(p1, p2);
            Double[] line2_y = this.GetLineY_X(p3, p4);

            // GetLineY_X returns (0,0) both for a near-vertical line and for a horizontal line
            // through the origin, so the zero cases below use the unit direction's x to tell them
            // apart: |x| near 1 means horizontal (y fixed), otherwise vertical (x fixed). Example:
            // y = 0 meeting x = 10 gives (10,0).
            if ((line1_y[0] != 0 || line1_y[1] != 0) && (line2_y[0] != 0 || line2_y[1] != 0))
            {
                // Both lines have a usable slope, so x solves k1 x + b1 = k2 x + b2.
                x = (line2_y[1] - line1_y[1]) / (line1_y[0] - line2_y[0]);
                y = line1_y[0] * x + line1_y[1];
            }
            else if (line1_y[0] == 0 && line1_y[1] == 0 && line2_y[0] == 0 && line2_y[1] == 0)
            {
                if (Math.Abs(Math.Abs(d1.x) - 1) < POINT_IS_SENS)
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
            else if (line1_y[0] == 0 && line1_y[1] == 0)
            {
                if (Math.Abs(Math.Abs(d1.x) - 1) < POINT_IS_SENS)
                {
                    y = p1.y;
                    if (line2_y[0] != 0)
                        x = (y - line2_y[1]) / line2_y[0];
                }
                else
                {
                    x = p1.x;
                    y = line2_y[0] * x + line2_y[1];
                }
            }
            else if (Math.Abs(Math.Abs(d2.x) - 1) < POINT_IS_SENS)
            {
                y = p3.y;
                if (line1_y[0] != 0)
                    x = (y - line1_y[1]) / line1_y[0];
            }
            else
            {
                x = p3.x;
                y = line1_y[0] * x + line1_y[1];
            }

            p_intersect.x = x;
            p_intersect.y = y;
            p_intersect.z = p1.z;

            if (check)
            {
                if (this.IsBelong(p1, p2, p_intersect) == false)
                    return false;
                if (this.IsBelong(p3, p4, p_intersect) == false)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Returns [k, b] of y = kx + b; when the change in x is not above POINT_IS_SENS, both stay
        /// 0. Example: (0,1) to (2,5) gives [2, 1].
        /// </summary>
        private Double[] GetLineY_X(REXxyz p1, REXxyz p2)
        {
            Double k = 0;
            Double b = 0;

            Double delX = p2.x - p1.x;
            Double delY = p2.y - p1.y;

            if (Math.Abs(delX) > POINT_IS_SENS)
            {
                k = delY / delX;
                b = p1.y - k * p1.x;
            }

            double[] result = new double[2];

            result[0] = k;
            result[1] = b;

            return result;
        }

        /// <summary>
        /// Finds the parameter t of p_belong along p1 to p2 from the first axis whose change
        /// exceeds round_width, requires 0 &lt;= t &lt;= 1 with round_width slack, then checks that
        /// the point at t matches p_belong. Example: p1 (0,0), p2 (10,0) and p_belong (4,0) give t
        /// = 0.4 and true, while (4,1) gives the same t but fails the final match. A segment
        /// shorter than round_width on every axis leaves t at -1 and returns false.
        /// </summary>
        private bool IsBelong(REXxyz p1, REXxyz p2, REXxyz p_belong)
        {
            double t = -1;
            REXxyz temp = this.MinusXYZ(p2, p1);

            if (Math.Abs(temp.x) > round_width)
                t = (p_belong.x - p1.x) / temp.x;
            else if (Math.Abs(temp.y) > round_width)
                t = (p_belong.y - p1.y) / temp.y;
            else if (Math.Abs(temp.z) > round_width)
                t = (p_belong.z - p1.z) / temp.z;

            if (t >= 0 || Math.Abs(t) < round_width)
            {
                if (t <= 1 || Math.Abs(t - 1) < round_width)
                {
                    temp.x = p1.x + t * temp.x;
                    temp.y = p1.y + t * temp.y;
                    temp.z = p1.z + t * temp.z;

                    return IsEquilPoint(temp, p_belong);
                }
            }
            return false;
        }

        /// <summary>
        /// Sorts the whole array ascending, in place.
        /// </summary>
        private void DoQuickSort(ref double[] arr)
        {
            this.QuickSort(ref arr, arr.GetLowerBound(0), arr.GetUpperBound(0));
        }

        /// <summary>
        /// Partitions around arr[first]: i and j move inward past values already on the correct
        /// side, out-of-place pairs are swapped, and both parts recurse. arr[first] is read
        /// unconditionally, so the range must not be empty.
        /// </summary>
        private void QuickSort(ref double[] arr, int first, int last)
        {
            int i = first, j = last;
            double x = arr[first];

            do
            {
                while (arr[i] < x) i++;
                while (x < arr[j]) j--;

                if (i <= j)
                {
                    double tmp = arr[i];
                    arr[i] = arr[j];
                    arr[j] = tmp;
                    i++; j--;
                }
            }
            while (i <= j);
            if (first < j) QuickSort(ref arr, first, j);
            if (i < last) QuickSort(ref arr, i, last);
        }

        /// <summary>
        /// direct selects the key row (0 for x, 1 for y); each swap moves a whole column, so every
        /// x stays with its y.
        /// </summary>
        private void DoQuickSort(ref double[,] arr, int direct)
        {
            this.QuickSort(ref arr, direct, arr.GetLowerBound(1), arr.GetUpperBound(1));
        }

        private void QuickSort(ref double[,] arr, int direct, int first, int last)
        {
            int i = first, j = last;
            double x = arr[direct, first];

            do
            {
                while (arr[direct, i] < x) i++;
                while (x < arr[direct, j]) j--;

                if (i <= j)
                {
                    for (int d = arr.GetLowerBound(0); d <= arr.GetUpperBound(0); d++)
                    {
                        double tmp = arr[d, i];
                        arr[d, i] = arr[d, j];
                        arr[d, j] = tmp;
                    }
                    i++;
                    j--;
                }
            }
            while (i <= j);
            if (first < j) QuickSort(ref arr, direct, first, j);
            if (i < last) QuickSort(ref arr, direct, i, last);
        }

        /// <summary>
        /// The POINT_IS_SENS tolerance keeps radii that differ only by rounding from being stored
        /// twice.
        /// </summary>
        private bool IsContainsInList(List<double> arr, double res)
        {
            for (int i = 0; i < arr.Count; i++)
            {
                if (Math.Abs(arr[i] - res) < POINT_IS_SENS)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Wraps an index into 0..pointsSize-1. A non-negative index gives IndxOut mod pointsSize
        /// through the +1 and -1 steps, e.g. 10 with size 8 gives 2. For -1 the division gives 0,
        /// so the else branch adds pointsSize once and returns 7. A result that is still negative
        /// comes back as 0.
        /// </summary>
        public static int GetIndxSect(int pointsSize, int IndxOut)
        {
            // The division happens on ints before the cast, so it truncates toward zero and
            // Math.Floor leaves the value unchanged.
            int IndxOut_old = (int)Math.Floor((double)(IndxOut / pointsSize));

            if (IndxOut >= 0)
            {
                IndxOut = IndxOut + 1;
                IndxOut = IndxOut - IndxOut_old * pointsSize;
                if (IndxOut == 0) IndxOut = 1;
                IndxOut = IndxOut - 1;
            }
            else
            {
                IndxOut_old = IndxOut_old + 1;
                IndxOut = IndxOut + IndxOut_old * pointsSize;
            }

            if (IndxOut >= 0) return IndxOut;
            return 0;

        }
		
		#endregion
		
    }
}
