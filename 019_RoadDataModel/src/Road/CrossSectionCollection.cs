using System;
using System.ComponentModel;
using RoadDataModel.Common;
using System.Xml.Serialization;
using System.Drawing.Design;
using RoadDataModel.Road;

namespace RoadDataModel.Road
{
    /// <summary>
    /// Colletcion of cross sections.
    /// </summary>
    [Serializable]
    public class CrossSectionCollection :BindingList<CrossSection>
    {
        private bool m_IsSorted = false;
        public CrossSectionCollection() { }
        /// <summary>
        /// Initializes a new instance of the <see cref="CrossSectionCollection"/> class.
        /// </summary>
        /// <param name="IsSorted">Not used; the collection is always marked as sorted.</param>
        public CrossSectionCollection(bool IsSorted)
        {
            // The argument is ignored and the collection is always marked as sorted; the flag is
            // not updated when sorting or adding.
            m_IsSorted = true;
        }

        /// <summary>
        /// Determines whether this instance is sorted.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if this instance is sorted; otherwise, <c>false</c>.
        /// </returns>
        public bool IsSorted
        {
            get {
                return m_IsSorted;
            }
        }
        /// <summary>
        /// Sorts the cross sections by STA 
        /// </summary>
        public void SortCrossSectionsBySTA()
        {
            // Sorting works in place through the indexer, so every swap raises list change events.
            this.SortCs(this);
        }
        /// <summary>
        /// Ses the alignment memer of.
        /// </summary>
        /// <param name="memberOf">The member of.</param>
        public void SetMemberOf(AlignmentPart memberOf)
        {
            foreach (CrossSection cs in this)
            {
                cs.MemberOf = memberOf;
            }
        }

        /// <summary>
        /// Sorts the specified _list.
        /// </summary>
        /// <param name="_list">The _list.</param>
        private void SortCs(BindingList<CrossSection> _list)
        {
            int count = _list.Count;

            // A bubble sort that keeps items in order: by station first, then by StaName for
            // stations within tolerance of each other.
            for (int j = 1; j < count; ++j)
            {
                for (int i = count - 1; i >= j; --i)
                {
                    // Sections whose stations are within tolerance are ordered by name, with a
                    // null name placed first.
                    if (_list[i - 1].Sta > _list[i].Sta || (Math.Abs(_list[i - 1].Sta - _list[i].Sta) < Constants.DeltaInDoubleComparsion && String.Compare(_list[i - 1].StaName, _list[i].StaName) > 0))
                    {
                        CrossSection temp = _list[i - 1];
                        _list[i - 1] = _list[i];
                        _list[i] = temp;

                    }
                }
            }

        }
    }
}
