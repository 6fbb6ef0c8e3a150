/*
 * Models a road alignment as a start station, a length and an ordered list of horizontal elements,
 * and turns a station into a 3D point. GetPointAtLength clamps the station to the alignment end
 * and walks the horizontal elements by their running lengths to get X and Y. When a vertical
 * profile is passed, it then walks that profile's elements by their X spans to get Z.
 * GetMainAlignmentPoints samples that method at a fixed step, and subclasses supply the cross
 * sections for a station range. The static offset and rotation fields are shared by all alignments
 * and are reset together by ClearOffsetsAndRotations.
 */
using System;
using System.Collections.Generic;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Common;
using RoadDataModel.Curves.Vertical;
using RoadDataModel.Road;

namespace RoadDataModel.Road
{
    [Serializable]
    public abstract class BaseAlignment
    {
        private string m_objectGuid;

        public string ObjectGuid
        {
            get { return m_objectGuid; }
            set { m_objectGuid = value; }
        }
        /// <summary>
        /// Horizontal profile of the alignment. It is a  list of horizonal elements.
        /// </summary>
        protected List<IHorizontalElement> m_horizontalProfile;

        public List<IHorizontalElement> HorizontalProfile
        {
            get { return m_horizontalProfile; }
            set { m_horizontalProfile = value; }
        }
        protected double m_length;

        public double Length
        {
            get { return m_length; }
            set { m_length = value; }
        }
        
        /// <summary>
        /// Alignment starting point station.
        /// </summary>
        protected double m_Start = 0;

        public double Start
        {
            get { return m_Start; }
            set { m_Start = value; }
        }
        /// <summary>
        /// Derived, not stored: with Start 1000 and Length 250, End is 1250, and it follows any
        /// later change to either value.
        /// </summary>
        public double End
        {
            get { return m_Start + m_length; }
        }

        /// <summary>
        /// Seting and getting internal offsets - used to calculate points in "relative" mode
        /// </summary>
        public static SpaceXYZ InternalOffset = new SpaceXYZ(0, 0, 0);
        /// <summary>
        /// Setting and getting rotation
        /// </summary>
        public static SpaceXYZ RotationPoint = new SpaceXYZ(0, 0, 0);

        /// <summary>
        /// Static like InternalOffset and RotationPoint, so one value is shared by every alignment.
        /// </summary>
        public static double UserRotationZ = 0;

        private RoadDataModel.Common.LandXMLProject.Units m_linearUnit;

        public RoadDataModel.Common.LandXMLProject.Units LinearUnit
        {
            get { return m_linearUnit; }
            set { m_linearUnit = value; }
        }
        /// <summary>
        /// Checks range.
        /// </summary>
        /// <param name="start">The start.</param>
        /// <param name="end">The end.</param>
        /// <returns>True if range is within range of an alignment. False otherwise. </returns>
        public bool CheckRange(double start, double end)
        {
            // A bound fails only when it lies outside by more than DeltaInDoubleComparsion. With
            // Start 100 and End 600, (100, 600) passes, (50, 300) fails on start and (200, 700)
            // fails on end.
            bool ret = true;
            if (start < this.Start && Math.Abs(start - this.Start) > Constants.DeltaInDoubleComparsion)
            {
                ret = false;
            }

            if (end > this.End && Math.Abs(end - this.End) > Constants.DeltaInDoubleComparsion)
            {
                ret = false;
            }
            return ret;
        }
        /// <summary>
        /// Clears the offsets and rotations.
        /// </summary>
        public static void ClearOffsetsAndRotations()
        {
            // New zero vectors are assigned instead of editing the old ones, so a SpaceXYZ taken
            // earlier from these fields keeps its previous values.
            InternalOffset = new SpaceXYZ(0, 0, 0);
            UserRotationZ = 0;
            RotationPoint = new SpaceXYZ(0, 0, 0);
        }
        /// <summary>
        /// Gets the coordinates of the point given by its distance from the start of an alignment and a vartical profile of an alignment.
        /// </summary>
        /// <param name="length">The length (distance from start).</param>
        /// <param name="verticalProfile">The vertical profile - if not setm default value: null.</param>
        /// <returns>SpaceXYZ object representing a 3D point</returns>
        public SpaceXYZ GetPointAtLength(double length, List<IVerticalElement> verticalProfile = null)
        {
            SpaceXYZ outPoint = null;
            double fixedLength = length;
            // A station past End by more than the tolerance is clamped to End; the next check then
            // sees it equal to End and moves fixedLength there too. So with End 1250, a request
            // for 1300 is evaluated and reported as 1250.
            if (length > (this.Length + this.m_Start) && Math.Abs(length - (this.Length + this.m_Start)) > Constants.DeltaInDoubleComparsion)
            {
                length = this.Length + this.m_Start;
            }
            if (Math.Abs(length - (this.Length + this.m_Start)) < Constants.DeltaInDoubleComparsion)
                fixedLength = this.Length + this.m_Start;
            if (m_horizontalProfile.Count == 0)
                return null;
            // Running station: it starts at the first element's StartLength and, after each
            // addition, holds the end station of the element just visited, so the elements are
            // treated as contiguous and in list order.
            double curHorizontalSegmentStart = m_horizontalProfile[0].StartLength;
            //Find a horizontal element the point lies on
            foreach (IHorizontalElement element in m_horizontalProfile)
            {
                curHorizontalSegmentStart += (element.EndLength - element.StartLength);
                if (fixedLength <= curHorizontalSegmentStart || Math.Abs((fixedLength) - curHorizontalSegmentStart) <= RoadDataModel.Common.Constants.DeltaInDoubleComparsion)
                {
                    // fixedLength - runningEnd + elementLength is the distance from the element's
                    // start. With elements spanning 0 to 100 and then 50 more, station 120 reaches
                    // the second element with running end 150 and passes 120 - 150 + 50 = 20.
                    outPoint = element.GetCenterCoordinates(fixedLength - curHorizontalSegmentStart + (element.EndLength - element.StartLength));
                    if (outPoint == null)
                        break;
                    outPoint.HorizontalSegment = element;
                    break;
                }
            }
            // Fallback when no point was produced but the station is within 0.01 of where the
            // running station stopped: the last element is evaluated at its full Length, giving
            // its end point.
            if (outPoint == null && Math.Abs(fixedLength - curHorizontalSegmentStart) < 0.01)
            {
                IHorizontalElement element = m_horizontalProfile[m_horizontalProfile.Count - 1];
                double toEndOfElement = element.Length;
                outPoint = element.GetCenterCoordinates(toEndOfElement);
            }
            //Calculating z coordinate if vertical profile specified
            if (verticalProfile != null && outPoint != null)
            {
                outPoint.Z = null;

                // An empty vertical profile makes the whole result null, even though a horizontal
                // point was found.
                if (verticalProfile.Count == 0)
                    return null;
                // A station just outside the profile's first start X or last end X, within
                // tolerance, is snapped onto that end; a station farther outside is left as it is.
                if (fixedLength < verticalProfile[0].StartPoint.X)
                {
                    if (Math.Abs(fixedLength - verticalProfile[0].StartPoint.X) < Constants.DeltaInDoubleComparsion)
                    {
                        fixedLength = verticalProfile[0].StartPoint.X;

                    }
                    else
                    {
                        outPoint.Z = null;
                    }
                }
                else if (fixedLength > verticalProfile[verticalProfile.Count - 1].EndPoint.X)
                {
                    if (Math.Abs(fixedLength - verticalProfile[verticalProfile.Count - 1].EndPoint.X) < Constants.DeltaInDoubleComparsion)
                    {
                        fixedLength = verticalProfile[verticalProfile.Count - 1].EndPoint.X;
                    }
                    else
                    {
                        outPoint.Z = null;
                    }
                }
                // The running variable is reused to sum the vertical elements' X spans.
                // GetZCoordinate receives the absolute station, and a station before the first
                // element still passes the first comparison, so the first element is used for it.
                curHorizontalSegmentStart = verticalProfile[0].StartPoint.X;
                foreach (IVerticalElement element in verticalProfile)
                {
                    curHorizontalSegmentStart += (element.EndPoint.X - element.StartPoint.X);
                    if (fixedLength <= curHorizontalSegmentStart || Math.Abs((fixedLength) - curHorizontalSegmentStart) <= RoadDataModel.Common.Constants.DeltaInDoubleComparsion)
                    {
                        if (outPoint == null)
                            break;
                        outPoint.Z = element.GetZCoordinate(fixedLength);
                        outPoint.VerticalSegment = element;
                        break;
                    }
                }
                // Z is still null only when no vertical element matched, that is, when the station
                // lies past the summed spans. The last element is then evaluated at that summed
                // end X.
                if (outPoint.Z == null)
                {
                    outPoint.Z = verticalProfile[verticalProfile.Count - 1].GetZCoordinate(curHorizontalSegmentStart);
                    outPoint.VerticalSegment = verticalProfile[verticalProfile.Count - 1];
                }
            }
            if (outPoint != null)
                outPoint.Length = fixedLength;
            return outPoint;

        }

        public List<SpaceXYZ> GetMainAlignmentPoints(double start, double end)
        {
            // Reversed ranges return null; a start equal to the end gives a list holding only the
            // point at the end.
            if (start > end)
                return null;
            double curLength = start;
            List<SpaceXYZ> outList = new List<SpaceXYZ>();
            SpaceXYZ curPoint;
            // Samples start, start + DistanceStep and so on while below end, skipping stations
            // where no point is found. No vertical profile is passed, so no Z is computed from
            // one.
            while (curLength < end)
            {
                curPoint = GetPointAtLength(curLength, null);
                if (curPoint != null)
                {
                    curPoint.Code = SpaceXYZ.PointCodeEnum.SurfacePoint;
                    outList.Add(curPoint);
                }
                curLength += Constants.DistanceStep;
            }
            // The end station is added last, so the list reaches end even when end is not a whole
            // number of steps from start. Unlike the samples, this point keeps the Code that
            // GetPointAtLength gave it.
            SpaceXYZ lastPoint = GetPointAtLength(end, null);
            if (lastPoint != null)
            {
                outList.Add(lastPoint);
            }
            return outList;
        }
        public abstract CrossSectionCollection GetCrossectionFromRange(double start, double end);
    }
}
