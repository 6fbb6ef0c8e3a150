/*
 * Holds an ordered, read-only list of BCrossSection objects sampled along a whole road, between a
 * bridge's two abutments, or between a spanned element's two supports, plus one reference section
 * before and one after that range. Each constructor picks start and end road sections and walks
 * the road's FullCrossSections. It keeps those more than half a segment from the last kept station
 * and fills longer gaps with sections every segmentLength. Every picked road section is then
 * rebuilt through the BCrossSection(section, road) constructor. The list interfaces all read
 * through CrossSectionsCore, and their mutating members forward to the ReadOnlyCollection.
 */
using REX.Bridges.Common.Bridge;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace REX.Bridges.Common.Geometry
{
    public class BCrossSections : ICollection<BCrossSection>, IList<BCrossSection>, ICollection, IList
    {
        #region FIELDS

        /// <summary>
        /// Set once by a constructor and not replaced afterwards.
        /// </summary>
        ReadOnlyCollection<BCrossSection> crossSections;
        BCrossSection before;
        BCrossSection after;

        #endregion

        #region CTOR

        /// <summary>
        /// Samples the whole road: the first and last of FullCrossSections, queried again by
        /// station, bound the range and also become the before and after sections.
        /// </summary>
        public BCrossSections(RoadDataModel.Road.RoadPart road, double segmentLength)
        {
            var ls = new List<BCrossSection>();
            var begin = road.FullCrossSections[0];
            begin = road.GetCrossSection2(begin.Sta);
            var beginSta = begin.Sta;

            var end = road.FullCrossSections[road.FullCrossSections.Count - 1];
            end = road.GetCrossSection2(end.Sta);
            var endSta = end.Sta;

            var scrossSta = beginSta;
            // A segment length below 1 is raised to 1.
            if (segmentLength < 1)
                segmentLength = 1;

            var list = new List<RoadDataModel.Road.CrossSection>();
            list.Add(begin);
            // Example with begin 0, end 100, step 10 and road sections at 0, 25 and 100: 0 is
            // skipped, 25 adds 10 and then itself, 100 adds 35 through 85 and breaks, and end
            // closes the list as 0, 10, 25, 35, 45, 55, 65, 75, 85, 100.
            foreach (var cross in road.FullCrossSections)
            {
                // A road section within half a segment of the last kept station is dropped.
                if (cross.Sta <= scrossSta + segmentLength / 2)
                    continue;

                var m = Math.Min(cross.Sta, endSta);
                // Fills the gap with sections every segmentLength, stopping at least one segment
                // short of the next road section or the end.
                for (var i = scrossSta + segmentLength; i <= m - segmentLength; i += segmentLength)
                {
                    var tmp = road.GetCrossSection2(i);
                    list.Add(tmp);
                }

                // A road section within half a segment of the end is not kept; the end section
                // stands in for it.
                if (cross.Sta >= endSta - segmentLength / 2)
                    break;

                // The kept section becomes the new reference station for spacing.
                scrossSta = cross.Sta;
                road.GetCrossSection2(cross.Sta);
                list.Add(cross);
            }
            list.Add(end);

            // Each road section is rebuilt through the road, so skewed entries get their front,
            // back and unskewed children.
            foreach (var cross in list)
            {
                var val = new BCrossSection(cross, road);
                ls.Add(val);
            }

            this.crossSections = ls.AsReadOnly();

            this.before = new BCrossSection(begin, road);
            this.after = new BCrossSection(end, road);
        }
        /// <summary>
        /// The range runs between the deck ends at the two abutments: each abutment station is
        /// moved outward by BentDistance minus DeckOffset and queried with that abutment's skew.
        /// </summary>
        public BCrossSections(Bridge.BBridge bridge, double segmentLength)
        {
            var ls = new List<BCrossSection>();
            var b1 = bridge.WithAbutments.Abutments[0];
            var b2 = bridge.WithAbutments.Abutments[1];
            var road = bridge.Extension.Data.Road;

            var skewAngle = b1.SkewAngle;
            var beginSta = b1.Station - (b1.BentDistance - b1.DeckOffset);
            var crosses1 = road.GetCrossSection2(beginSta, skewAngle);
            var beginCross = crosses1[1];
            // Sampling starts at the station of slot 2 of the skewed triple when present, and the
            // before section lies 10 station units behind slot 0, or behind the main section when
            // slot 0 is null.
            beginSta = (crosses1[2] != null) ? crosses1[2].Sta : beginCross.Sta;
            var beginCross2 = beginCross; if (crosses1[0] != null) beginCross2 = crosses1[0];
            beginCross2 = road.GetCrossSection2(beginCross2.Sta - 10);

            var sections = new List<RoadDataModel.Road.CrossSection>();
            sections.Add(beginCross);

            skewAngle = b2.SkewAngle;
            var endSta = b2.Station + (b2.BentDistance - b2.DeckOffset);
            var crosses2 = road.GetCrossSection2(endSta, skewAngle);
            var endCross = crosses2[1];
            // Mirrors the start: sampling stops at slot 0's station, and the after section lies 10
            // units beyond slot 2 or the main section.
            endSta = (crosses2[0] != null) ? crosses2[0].Sta : endCross.Sta;
            var endCross2 = endCross; if (crosses2[2] != null) endCross2 = crosses2[2];
            endCross2 = road.GetCrossSection2(endCross2.Sta + 10);

            // Kept apart so the end section is appended after all sampled sections.
            var endSections = new List<RoadDataModel.Road.CrossSection>();
            endSections.Add(endCross);

            var scrossSta = beginSta;
            if (segmentLength < 1)
                segmentLength = 1;

            // Same walk as in the road constructor, bounded by the skewed start and end stations.
            foreach (var cross in road.FullCrossSections)
            {
                if (cross.Sta <= scrossSta + segmentLength / 2)
                    continue;

                var m = Math.Min(cross.Sta, endSta);
                for (var i = scrossSta + segmentLength; i <= m - segmentLength; i += segmentLength)
                {
                    var tmp = road.GetCrossSection2(i);
                    sections.Add(tmp);
                }

                if (cross.Sta >= endSta - segmentLength / 2)
                    break;

                scrossSta = cross.Sta;
                road.GetCrossSection2(cross.Sta);
                sections.Add(cross);
            }


            sections.AddRange(endSections);

            foreach (var cross in sections)
            {
                var val = new BCrossSection(cross, road);
                ls.Add(val);
            }
            this.crossSections = ls.AsReadOnly();

            // Reference sections built from road sections 10 units outside the sampled range.
            this.before = new BCrossSection(beginCross2, road);
            this.after = new BCrossSection(endCross2, road);
        }
        /// <summary>
        /// Same procedure as the bridge constructor, with the range given by the element's front
        /// and back stations moved outward by their end offsets and the skews taken from the front
        /// and back supports.
        /// </summary>
        public BCrossSections(Bridge.BSpannedElement element, double segmentLength)
        {
            var ls = new List<BCrossSection>();
            var b1 = element.FrontSupport;
            var b2 = element.BackSupport;
            var road = element.Bridge.Extension.Data.Road;

            var skewAngle = b1.SkewAngle;
            // Front end lies FrontEndOffset before FrontStation; the back end below lies
            // BackEndOffset past BackStation.
            var beginSta = element.FrontStation - element.FrontEndOffset;
            var crosses1 = road.GetCrossSection2(beginSta, skewAngle);
            var beginCross = crosses1[1];
            beginSta = (crosses1[2] != null) ? crosses1[2].Sta : beginCross.Sta;
            var beginCross2 = beginCross; if (crosses1[0] != null) beginCross2 = crosses1[0];
            beginCross2 = road.GetCrossSection2(beginCross2.Sta - 10);

            var sections = new List<RoadDataModel.Road.CrossSection>();
            sections.Add(beginCross);

            skewAngle = b2.SkewAngle;
            var endSta = element.BackStation + element.BackEndOffset;
            var crosses2 = road.GetCrossSection2(endSta, skewAngle);
            var endCross = crosses2[1];
            endSta = (crosses2[0] != null) ? crosses2[0].Sta : endCross.Sta;
            var endCross2 = endCross; if (crosses2[2] != null) endCross2 = crosses2[2];
            endCross2 = road.GetCrossSection2(endCross2.Sta + 10);

            var endSections = new List<RoadDataModel.Road.CrossSection>();
            endSections.Add(endCross);

            var scrossSta = beginSta;
            if (segmentLength < 1)
                segmentLength = 1;

            foreach (var cross in road.FullCrossSections)
            {
                if (cross.Sta <= scrossSta + segmentLength / 2)
                    continue;

                var m = Math.Min(cross.Sta, endSta);
                for (var i = scrossSta + segmentLength; i <= m - segmentLength; i += segmentLength)
                {
                    var tmp = road.GetCrossSection2(i);
                    sections.Add(tmp);
                }

                if (cross.Sta >= endSta - segmentLength / 2)
                    break;

                scrossSta = cross.Sta;
                road.GetCrossSection2(cross.Sta);
                sections.Add(cross);
            }


            sections.AddRange(endSections);

            foreach (var cross in sections)
            {
                var val = new BCrossSection(cross, road);
                ls.Add(val);
            }
            this.crossSections = ls.AsReadOnly();

            this.before = new BCrossSection(beginCross2, road);
            this.after = new BCrossSection(endCross2, road);
        }
        #endregion

        #region METHODS

        /// <summary>
        /// Determines whether the <see cref="T:System.Collections.Generic.ICollection`1"></see> contains a specific value.
        /// </summary>
        /// <param name="item">The object to locate in the <see cref="T:System.Collections.Generic.ICollection`1"></see>.</param>
        /// <returns>
        /// true if item is found in the <see cref="T:System.Collections.Generic.ICollection`1"></see>; otherwise, false.
        /// </returns>
        public virtual bool Contains(BCrossSection item)
        {
            return this.CrossSectionsCore.Contains(item);
        }

        /// <summary>
        /// Copies to.
        /// </summary>
        /// <param name="array">The array.</param>
        /// <param name="arrayIndex">Index of the array.</param>
        public virtual void CopyTo(BCrossSection[] array, int arrayIndex)
        {
            this.CrossSectionsCore.CopyTo(array, arrayIndex);
        }

        /// <summary>
        /// Returns an enumerator that iterates through the collection.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.Collections.Generic.IEnumerator`1"></see> that can be used to iterate through the collection.
        /// </returns>
        public virtual IEnumerator<BCrossSection> GetEnumerator()
        {
            return this.CrossSectionsCore.GetEnumerator();
        }

        /// <summary>
        /// Indexes the of.
        /// </summary>
        /// <param name="item">The item.</param>
        /// <returns></returns>
        public virtual int IndexOf(BCrossSection item)
        {
            return this.CrossSectionsCore.IndexOf(item);
        }
        #endregion

        #region PROPERTIES

        /// <summary>
        /// Gets the cross sections core.
        /// </summary>
        /// <value>The cross sections core.</value>
        protected virtual ReadOnlyCollection<BCrossSection> CrossSectionsCore { get { return this.crossSections; } }
        /// <summary>
        /// Gets the count.
        /// </summary>
        /// <value>The count.</value>
        public virtual int Count { get { return this.CrossSectionsCore.Count; } }
        /// <summary>
        /// Gets the <see cref="BCrossSection"/> at the specified index.
        /// </summary>
        /// <value></value>
        public virtual BCrossSection this[int index] { get { return this.CrossSectionsCore[index]; } }
        /// <summary>
        /// Gets the cross section before.
        /// </summary>
        /// <value>The cross section before.</value>
        public virtual BCrossSection CrossSectionBefore { get { return this.before; } }
        /// <summary>
        /// Gets the cross section after.
        /// </summary>
        /// <value>The cross section after.</value>
        public virtual BCrossSection CrossSectionAfter { get { return this.after; } }

        #endregion

        #region INTERFACES

        /// <summary>
        /// Mutating interface members forward to CrossSectionsCore; for the ReadOnlyCollection the
        /// constructors store they throw NotSupportedException, so the sampled list does not change
        /// after construction.
        /// </summary>
        void ICollection<BCrossSection>.Add(BCrossSection item)
        {
            ((ICollection<BCrossSection>)this.CrossSectionsCore).Add(item);
        }
        /// <summary>
        /// Non-generic members cast CrossSectionsCore to IList or ICollection, both of which
        /// ReadOnlyCollection implements.
        /// </summary>
        int IList.Add(object item)
        {
            var list = this.CrossSectionsCore as IList;
            return list.Add(item);
        }
        void ICollection<BCrossSection>.Clear()
        {
            ((ICollection<BCrossSection>)this.CrossSectionsCore).Clear();
        }
        void IList.Clear()
        {
            var list = this.CrossSectionsCore as IList;
            list.Clear();
        }
        bool IList.Contains(object item)
        {
            var list = this.CrossSectionsCore as IList;
            return list.Contains(item);
        }
        void ICollection.CopyTo(Array array, int index)
        {
            var list = this.CrossSectionsCore as ICollection;
            list.CopyTo(array, index);
        }
        /// <summary>
        /// Routes to the public generic enumerator.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }
        int IList.IndexOf(object item)
        {
            var list = this.CrossSectionsCore as IList;
            return list.IndexOf(item);
        }
        void IList<BCrossSection>.Insert(int index, BCrossSection item)
        {
            ((IList<BCrossSection>)this.CrossSectionsCore).Insert(index, item);
        }
        void IList.Insert(int index, object item)
        {
            var list = this.CrossSectionsCore as IList;
            list.Insert(index, item);
        }
        /// <summary>
        /// Reports the underlying collection's flag; a ReadOnlyCollection reports a fixed size.
        /// </summary>
        bool IList.IsFixedSize
        {
            get
            {
                var list = this.CrossSectionsCore as IList;
                return list.IsFixedSize;
            }
        }
        bool ICollection<BCrossSection>.IsReadOnly
        {
            get
            {
                return ((ICollection<BCrossSection>)this.CrossSectionsCore).IsReadOnly;
            }
        }
        /// <summary>
        /// A ReadOnlyCollection reports true here.
        /// </summary>
        bool IList.IsReadOnly
        {
            get
            {
                var list = this.CrossSectionsCore as IList;
                return list.IsReadOnly;
            }
        }
        bool ICollection.IsSynchronized
        {
            get
            {
                var list = this.CrossSectionsCore as ICollection;
                return list.IsSynchronized;
            }
        }
        void IList.Remove(object item)
        {
            var list = this.CrossSectionsCore as IList;
            list.Remove(item);
        }
        bool ICollection<BCrossSection>.Remove(BCrossSection item)
        {
            return ((ICollection<BCrossSection>)this.CrossSectionsCore).Remove(item);
        }
        void IList<BCrossSection>.RemoveAt(int index)
        {
            ((IList<BCrossSection>)this.CrossSectionsCore).RemoveAt(index);
        }
        void IList.RemoveAt(int index)
        {
            var list = this.CrossSectionsCore as IList;
            list.RemoveAt(index);
        }
        /// <summary>
        /// Synchronization root is the underlying collection's.
        /// </summary>
        object ICollection.SyncRoot { get { var list = this.CrossSectionsCore as ICollection; return list.SyncRoot; } }
        /// <summary>
        /// The getter goes through the public indexer; the setter forwards to the core list, which
        /// for a ReadOnlyCollection throws NotSupportedException.
        /// </summary>
        BCrossSection IList<BCrossSection>.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
                ((IList<BCrossSection>)this.CrossSectionsCore)[index] = value;
            }
        }
        /// <summary>
        /// Same split for the non-generic indexer: reads go through the public indexer and writes
        /// to the core list.
        /// </summary>
        object IList.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
                var list = this.CrossSectionsCore as IList;
                list[index] = value;
            }
        }

        #endregion
    }
}
