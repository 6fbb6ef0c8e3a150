/*
 * Stores the segment lengths between consecutive groups of the base section set and derives
 * spacings between active groups from them. The data is usable only when there is exactly one
 * segment fewer than there are groups; otherwise counts and positions come out as 0. The first and
 * last groups always count as active. A spacing runs from one active group to the next and adds up
 * the segments across any inactive groups between them.
 */
using System.Collections.Generic;
using Analyses;

namespace Sections
{
    internal class SpacingLayout : ElementSectionSet
    {
        /// <summary>
        /// segments[k] is the length from group k to group k+1.
        /// </summary>
        private List<double> segments;

        public SpacingLayout(REX.Common.Revit.Geometry.REXElement Object) : base(Object)
        {
            segments = new List<double>();
        }

        public bool AddSegment(double length)
        {
            // Zero and negative lengths are rejected, so each stored segment is positive.
            if (length > 0d)
            {
                segments.Add(length);
                return true;
            }
            return false;
        }

        public override bool IsGroupActive(int index)
        {
            // With no groups, lastIndex is -1, and only the base answer matters.
            int lastIndex = GetGroupCount() - 1;
            if (base.IsGroupActive(index) || index == 0 || index == lastIndex)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Because group 0 is always active, the count is one less than the number of active
        /// groups; for example, activity 1,0,1,1 across four groups gives 2.
        /// </summary>
        public int CountSpacings()
        {
            int count = 0;
            if (HasAllSegments())
            {
                for (int i = 1; i < GetGroupCount(); i++)
                {
                    if (IsGroupActive(i))
                    {
                        count++;
                    }
                }
            }
            return count;
        }

        /// <summary>
        /// Returns the distance from the active group that starts the spacing to the next active
        /// group, not a position from the first group. For groups 0, 2 and 3 active with segments
        /// a, b and c, spacing 0 gives a+b and spacing 1 gives c.
        /// </summary>
        public double GetSpacingPosition(int spacingIndex)
        {
            if (IsValidSpacingIndex(spacingIndex))
            {
                int activeIndex = -1;
                if (HasAllSegments())
                {
                    for (int start = 0; start < GetGroupCount(); start++)
                    {
                        if (IsGroupActive(start))
                        {
                            activeIndex++;
                        }
                        // For a valid index the last group is active, so the inner loop always
                        // returns at the first group that matches.
                        if (activeIndex == spacingIndex)
                        {
                            double distance = 0d;
                            for (int next = start + 1; next < GetGroupCount(); next++)
                            {
                                distance += segments[next - 1];
                                if (IsGroupActive(next))
                                {
                                    return distance;
                                }
                            }
                        }
                    }
                }
            }
            return 0d;
        }

        /// <summary>
        /// Subtracts half the widths of groups spacingIndex and spacingIndex+1 from the spacing;
        /// for example, 300 with widths 20 and 40 gives 300-10-20 = 270.
        /// </summary>
        public double GetGroupKind(int spacingIndex)
        {
            if (IsValidSpacingIndex(spacingIndex))
            {
                double position = GetSpacingPosition(spacingIndex);
                return position - GetGroupWidth(spacingIndex) / 2d - GetGroupWidth(spacingIndex + 1) / 2d;
            }
            return 0d;
        }

        private bool IsValidSpacingIndex(int spacingIndex)
        {
            if (spacingIndex >= 0 && spacingIndex < CountSpacings())
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// True only when there are exactly groups-1 segments, one for each gap between groups.
        /// </summary>
        private bool HasAllSegments()
        {
            if (GetGroupCount() == segments.Count + 1)
            {
                return true;
            }
            return false;
        }
    }
}
