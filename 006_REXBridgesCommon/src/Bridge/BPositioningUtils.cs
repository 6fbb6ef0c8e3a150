/*
 * Places bridge elements across a road cross section. It computes 3D points lowered from the deck
 * edges and alignment, signed horizontal offsets and spacings measured from the alignment, and a
 * support level below the lowest element. Points are produced only for a one-slope or two-slope
 * superstructure over a substructure with no slope; any other combination gives no points or a
 * level of 0. Span spacing is read from the cross section at midspan, which is fetched through the
 * bridge's road wrapper, and is then handled like a support. Slope corrections divide horizontal
 * distances by the cosine of the cross-section angles to get lengths along the slope.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    public static class BPositioningUtils
    {
        /// <summary>
        /// Spreads noOfPointsNeeded points over the usable width, which is the total width minus
        /// the two end offsets. Each point is lowered by verticalOffsetFromAlignment. A
        /// substructure with two slopes throws. Only the two superstructure cases below produce
        /// points; any other combination returns an empty array, and so does 0 points.
        /// </summary>
        public static BXyz[] GetLocationPointsAlongCrossSection(Geometry.BCrossSection crossSection, int noOfPointsNeeded,
            ElementCategory.BElementCategory<ElementCategory.BElementCategory.Slope.Super> superstructureSlopeType,
            ElementCategory.BElementCategory<ElementCategory.BElementCategory.Slope.Sub> substructureSlopeType, 
            double verticalOffsetFromAlignment, double leftmostPointOffset, double rightmostPointOffset)
        {
            #region Validate
            if (substructureSlopeType == ElementCategory.BElementCategory.Slope.Sub.TwoSlopes)
            {
                BException.ThrowArgumentExceptionSlopeTypeCantBeTwoSlopes(Resources.Strings.BElementCategory.Slope_Sub,
                    Resources.Strings.BElementCategory.Slope_Type_TwoSlopes);
            }
            #endregion

            List<BXyz> points = new List<BXyz>();
            if (superstructureSlopeType == ElementCategory.BElementCategory.Slope.Super.TwoSlopes && substructureSlopeType == ElementCategory.BElementCategory.Slope.Sub.NoSlope)
            {
                // Subtracting this vector moves each reference point straight down by the vertical
                // offset.
                BXyz z = new BXyz(0, 0, verticalOffsetFromAlignment);

                BXyz left = crossSection.PointLeft - z;
                BXyz middle = crossSection.AlignmentPoint - z;
                BXyz right = crossSection.PointRight - z;

                // Horizontal spacing between points. A single point uses half the usable width, so
                // it lands at the middle of that width.
                double xfixed = (crossSection.DistanceLeft + crossSection.DistanceRight - leftmostPointOffset - rightmostPointOffset) / 2;
                if (!(noOfPointsNeeded == 1))
                {
                    xfixed = (crossSection.DistanceLeft + crossSection.DistanceRight - leftmostPointOffset - rightmostPointOffset) / (noOfPointsNeeded - 1);
                }

                // With one point the loop runs only i = 1, so the point is placed at leftOffset +
                // xfixed, the midpoint. i_break = -1 keeps the right-side index equal to 1 in that
                // case.
                int start = noOfPointsNeeded == 1 ? 1 : 0;
                int i_break = -start;
                for (int i = start; i < noOfPointsNeeded + start; i++)
                {
                    // Compares the point's horizontal distance from the left edge with
                    // DistanceLeft to choose the slope it lies on. i_break records the last
                    // left-side index.
                    if (i * xfixed + leftmostPointOffset < crossSection.DistanceLeft)
                    {
                        // Cosine of the slope angle turns a horizontal distance into a length
                        // along the sloped line.
                        double gamma2 = Math.Cos(-crossSection.AngleLeft);
                        BXyz direct = middle - left;
                        BXyz unitDirect = direct / direct.Length;

                        BXyz first = left + unitDirect * (leftmostPointOffset) / gamma2;

                        BXyz point = first + unitDirect * i * xfixed / gamma2;
                        points.Add(point);
                        i_break = i;
                    }
                    else
                    {
                        double gamma = Math.Cos(-crossSection.AngleRight);
                        BXyz direct = middle - right;
                        BXyz unitDirect = direct / direct.Length;

                        BXyz first = right + unitDirect * (rightmostPointOffset) / gamma;

                        // Right-side points count inward from the right edge, starting at index 0.
                        // Example: width 5 + 5, offsets 1 and 1, 3 points give xfixed 4 and this
                        // output order: left+1, right−1, then the alignment.
                        BXyz point = first + unitDirect * (i - i_break - 1) * xfixed / gamma;
                        points.Add(point);
                    }
                }
            }

            if (superstructureSlopeType == ElementCategory.BElementCategory.Slope.Super.OneSlope && substructureSlopeType == ElementCategory.BElementCategory.Slope.Sub.NoSlope)
            {
                BXyz z = new BXyz(0, 0, verticalOffsetFromAlignment);

                BXyz left = crossSection.PointLeft-z;
                BXyz right = crossSection.PointRight-z;
                BXyz direct = right - left;

                BXyz unitDirect = direct / direct.Length;

                // Both end offsets are corrected by AngleBottom, the single slope of the deck. The
                // points are then spaced evenly from firstPointDirect to lastPointDirect, and both
                // end points are included.
                BXyz firstPointDirect = left + unitDirect * (leftmostPointOffset) / Math.Cos(crossSection.AngleBottom);
                BXyz lastPointDirect = right - unitDirect * (rightmostPointOffset) / Math.Cos(crossSection.AngleBottom);

                BXyz d = lastPointDirect - firstPointDirect;

                // The divisor 2 for a single point puts it halfway between the two end points.
                int k = (noOfPointsNeeded > 1 ? noOfPointsNeeded - 1 : 2);

                BXyz centerDirect = d / k;
                if (noOfPointsNeeded == 1)
                {
                    points.Add(firstPointDirect + centerDirect);

                }
                else
                {
                    for (int i = 0; i < noOfPointsNeeded; i++)
                    {
                        points.Add(firstPointDirect + centerDirect * i);
                    }
                }
            }

            return points.ToArray();
        }

        /// <summary>
        /// Treats the two halves separately. noOfPointsNeeded1 points go from the left edge to the
        /// alignment, using offsets1 at those two ends. noOfPointsNeeded2 points go from the
        /// alignment to the right edge, using offsets2. The result is ordered left to right. A half
        /// with one point gets its midpoint, and a half with 0 points adds nothing.
        /// </summary>
        public static BXyz[] GetLocationPointsAlongCrossSection(Geometry.BCrossSection crossSection, int noOfPointsNeeded1, int noOfPointsNeeded2,
            double verticalOffsetFromAlignment, double leftmostPointOffset1, double rightmostPointOffset1, double leftmostPointOffset2, double rightmostPointOffset2)
        {
            List<BXyz> points = new List<BXyz>();

            BXyz z = new BXyz(0, 0, verticalOffsetFromAlignment);

            BXyz left = crossSection.PointLeft - z;
            BXyz middle = crossSection.AlignmentPoint - z;
            BXyz direct = middle - left;

            BXyz unitDirect = direct / direct.Length;

            // The left half uses AngleLeft and the right half AngleRight for the slope correction.
            BXyz firstPointDirect = left + unitDirect * leftmostPointOffset1 / Math.Cos(-crossSection.AngleLeft);
            BXyz lastPointDirect = middle - unitDirect * rightmostPointOffset1 / Math.Cos(-crossSection.AngleLeft);

            BXyz d = lastPointDirect - firstPointDirect;

            int k = (noOfPointsNeeded1 > 1 ? noOfPointsNeeded1 - 1 : 2);

            BXyz centerDirect = d / k;
            int i;
            if (noOfPointsNeeded1 == 1)
            {
                points.Add(firstPointDirect + centerDirect);
            }
            else
            {
                for (i = 0; i < noOfPointsNeeded1; i++)
                {
                    points.Add(firstPointDirect + centerDirect * i);
                }
            }

            // Reuses the variables for the right half: left now holds the alignment and middle
            // holds the right edge.
            left = crossSection.AlignmentPoint - z;
            middle = crossSection.PointRight - z;
            direct = middle - left;

            unitDirect = direct / direct.Length;

            firstPointDirect = left + unitDirect * leftmostPointOffset2 / Math.Cos(-crossSection.AngleRight);
            lastPointDirect = middle - unitDirect * rightmostPointOffset2 / Math.Cos(-crossSection.AngleRight);

            d = lastPointDirect - firstPointDirect;

            k = (noOfPointsNeeded2 > 1 ? noOfPointsNeeded2 - 1 : 2);

            centerDirect = d / k;

            // i runs from noOfPointsNeeded1 so the loop follows on from the left half, and
            // subtracting noOfPointsNeeded1 restarts the multiplier at 0.
            int maxPoints = noOfPointsNeeded1 + noOfPointsNeeded2;

            if (noOfPointsNeeded2 == 1)
            {
                points.Add(firstPointDirect + centerDirect);
            }
            else
            {
                for (i = noOfPointsNeeded1; i < maxPoints; i++)
                {
                    points.Add(firstPointDirect + centerDirect * (i - noOfPointsNeeded1));
                }
            }

            return points.ToArray();
        }

        /// <summary>
        /// Returns the lowest Z among the positions minus verticalOffsetFromLowest. Both recognised
        /// slope combinations compute it the same way, and any other combination returns 0. The
        /// array must not be empty, because index 0 is read first.
        /// </summary>
        public static double GetSupportLevel(BXyz[] elementPositions, double verticalOffsetFromLowest, ElementCategory.BElementCategory<ElementCategory.BElementCategory.Slope.Super> superstructureSlopeType,
            ElementCategory.BElementCategory<ElementCategory.BElementCategory.Slope.Sub> substructureSlopeType)
        {
            if (superstructureSlopeType == ElementCategory.BElementCategory.Slope.Super.TwoSlopes && substructureSlopeType == ElementCategory.BElementCategory.Slope.Sub.NoSlope)
            {
                double zlevel = elementPositions[0].Z;
                foreach (BXyz b in elementPositions)
                {
                    if (b.Z < zlevel)
                    {
                        zlevel = b.Z;
                    }
                }

                return zlevel - verticalOffsetFromLowest;
            }

            if (superstructureSlopeType == ElementCategory.BElementCategory.Slope.Super.OneSlope && substructureSlopeType == ElementCategory.BElementCategory.Slope.Sub.NoSlope)
            {
                double zlevel = elementPositions[0].Z;
                foreach (BXyz b in elementPositions)
                {
                    if (b.Z < zlevel)
                    {
                        zlevel = b.Z;
                    }
                }

                return zlevel - verticalOffsetFromLowest;
            }

            return 0;
        }

        /// <summary>
        /// Returns signed offsets from the alignment. They start at DistanceLeft minus the left
        /// offset and step down by the spacing. A single element gets offset 0. For example,
        /// DistanceLeft 6, left offset 1 and spacing 2.5 give 5, 2.5, 0 and so on. A left or right
        /// side spreads the elements over its own half only, a right side starting at the alignment.
        /// </summary>
        public static List<double> GetElementSideOffsets(Geometry.BCrossSection cs, double leftElementOffset, double rightElementOffset, int nOfElements, BElementSide side)
        {
            List<double> ret = new List<double>();

            // One element is always placed on the alignment, whatever the side.
            if (nOfElements == 1)
            {
                ret.Add(0);
            }
            else
            {
                // Center spacing comes from the full width, and a left or right side then replaces
                // it with the width of that half alone.
                double space = GetElementDistanceOnSupportCrossSection(cs, leftElementOffset, rightElementOffset,
                    nOfElements, BElementSide.Center);
                if (side.IsLeftOrRight())
                    space = ((side.IsLeft() ? cs.DistanceLeft : cs.DistanceRight) - leftElementOffset - rightElementOffset) / (nOfElements - 1);
                // Offsets are positive to the left of the alignment. A right side starts at
                // −leftElementOffset and goes further negative, for example 0 − 1 = −1, then −3.5
                // with spacing 2.5.
                double current = (side.IsRight() ? 0 : cs.DistanceLeft) - leftElementOffset;
                for (int i = 0; i < nOfElements; i++)
                {
                    ret.Add(current);
                    current -= space;
                }
            }

            return ret;
        }

        public static double GetElementDistanceOnSupport(BSupport support, double leftmostElementOffset, double rightmostElementOffset, double nofelements, BElementSide side)
        {
            // Uses the support's own cross section.
            return GetElementDistanceOnSupportCrossSection(support.CrossSection, leftmostElementOffset, rightmostElementOffset, nofelements, side);
        }

        public static double GetElementDistanceOnSpan(BSupport frontSupport, BSupport backSupport, double leftmostElementOffsetOnFrontSupport,
            double rightmostElementOffsetOnFrontSupport, double leftmostElementOffsetOnBackSupport, double rightmostElementOffsetOnBackSupport, double nofelements, BElementSide side)
        {
            // Midspan station, for example 100 and 140 give 120. The end offsets are averaged in
            // the same way, and a skew of 0 takes a square cross section there.
            double middleStation = frontSupport.Station + (backSupport.Station - frontSupport.Station) / 2;
            double middleLeftmost = (leftmostElementOffsetOnFrontSupport + leftmostElementOffsetOnBackSupport) / 2;
            double middleRightmost = (rightmostElementOffsetOnFrontSupport + rightmostElementOffsetOnBackSupport) / 2;
            double skewAngle = 0;

            Geometry.BCrossSection cs = frontSupport.Bridge.RoadWrapper.GetCrossSection(middleStation, skewAngle);

            return GetElementDistanceOnSupportCrossSection(cs, middleLeftmost, middleRightmost, nofelements, side);
        }

        public static double GetElementDistanceOnSupportCrossSection(Geometry.BCrossSection cs, double leftmostElementOffset, double rightmostElementOffset, double nofelements, BElementSide side)
        {
            // Only the center case spreads elements over the full width. Usable width divided by
            // (n − 1) gives the spacing, for example 6 + 6 − 1 − 1 = 10 over 5 elements gives 2.5.
            // A count of 1 or less gives 0.
            if(!side.IsLeftOrRight())
            {
                double distance = cs.DistanceLeft + cs.DistanceRight - leftmostElementOffset - rightmostElementOffset;
                double nsize = 0;
                if (nofelements > 1)
                {
                    nsize = distance / (nofelements - 1);
                }

                return nsize;

            }
            else
            {
                // Left and right sides always report 0 here. GetElementSideOffsets computes their
                // spacing itself.
                return 0;
            }
        }

        /// <summary>
        /// Converts each signed offset to a cross-section point via cs.GetPoint, keeping the input
        /// order. Empty input gives an empty list.
        /// </summary>
        public static List<BXyz> GetPointsAlongCrossSection(Geometry.BCrossSection cs, List<double> offsets)
        {
            List<BXyz> ret = new List<BXyz>();
            foreach (var offset in offsets)
            {
                double off = offset;
                ret.Add(cs.GetPoint(off));
            }

            return ret;

        }
    }
}
