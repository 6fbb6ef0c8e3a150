/*
 * Stores cross-section slope definitions and picks the one that applies to each side of a road.
 * Each point keeps its offset and turns the given slope into a sign-flipped percentage. The
 * collection keeps every added point in insertion order. It also remembers the latest point added
 * with a left or right type, and the side lookups return that point first. Without one, the lookup
 * falls back to the first point whose offset sign matches the side, then to the first point of
 * type both.
 */
using System;
using System.Collections.Generic;

namespace RoadDataModel.Road
{
    [Serializable]
    public class CrossSectionPnt
    {
        // LandXML definition
        private readonly Types _Type;
        private readonly double _Offset;
        private readonly double _Slope;
        public enum Types { right, left, both}

        public CrossSectionPnt(double offset, double slope, Types type)
        {
            _Offset = offset;
            // The slope is divided by the absolute offset and scaled to percent with its sign
            // reversed: offset 3.5 and slope 0.07 give -0.07 / 3.5 * 100 = -2.0.
            _Slope = -slope / Math.Abs(offset) * 100.0;
            _Type = type;
        }

        /// <summary>
        /// A point built without a type applies to both sides.
        /// </summary>
        public CrossSectionPnt(double offset, double slope) :
            this(offset, slope, Types.both)
        {
        }

        public Types CsType { get { return _Type; } }
        public double Offset { get { return _Offset; } }
        public double Slope { get { return _Slope; } }

    }
    // definition of crross-section segment with free transversal slope
    [Serializable]
    public class CrossSectionPntCollection
    {
        // LandXML definition
        private readonly List<CrossSectionPnt> _pntCollection;

        // recent point definitions
        private CrossSectionPnt _LeftPnt = null;
        /// <summary>
        /// These hold the latest point added with a left or right type, replacing any earlier one;
        /// Clear resets both.
        /// </summary>
        private CrossSectionPnt _RightPnt = null;

        public CrossSectionPntCollection()
        {
            _pntCollection = new List<CrossSectionPnt>();
        }

        public void Clear()
        {
            _pntCollection.Clear();
            _RightPnt = null;
            _LeftPnt = null;
        }

        /// <summary>
        /// The first pass goes by the sign of the offset alone and ignores the type, so a zero
        /// offset matches neither side. The second pass takes the first point of type both, and
        /// null means neither pass found a point.
        /// </summary>
        private CrossSectionPnt GetDefinition(bool right)
        {
            foreach (CrossSectionPnt pnt in _pntCollection)
            {
                if (right)
                {
                    if (pnt.Offset > 0.0)
                        return pnt;
                }
                else
                {
                    if (pnt.Offset < 0.0)
                        return pnt;
                }
            }
            foreach (CrossSectionPnt pnt in _pntCollection)
            {
                if (pnt.CsType == CrossSectionPnt.Types.both)
                    return pnt;
            }
            return null; // definition was not found
        }

        public CrossSectionPnt GetLeftDefinition()
        {
            if (_LeftPnt != null)
                return _LeftPnt;
            return GetDefinition(false);
        }

        public CrossSectionPnt GetRightDefinition()
        {
            if (_RightPnt != null)
                return _RightPnt;
            return GetDefinition(true);
        }

        /// <summary>
        /// A point of type both goes only into the list, so it is reached only through the offset
        /// or fallback search.
        /// </summary>
        public void Add(CrossSectionPnt pnt)
        {
            if (pnt.CsType == CrossSectionPnt.Types.left)
                _LeftPnt = pnt;
            else if (pnt.CsType == CrossSectionPnt.Types.right)
                _RightPnt = pnt;
            _pntCollection.Add(pnt);
        }
    }
}
