/*
 * Represents a straight alignment segment between two points, with its start and end stations. The
 * three-argument constructor derives Length from the points, while the four-argument one takes it
 * as given. Positions along the segment, its tangent line and translation all work from the two
 * end points.
 */
using System;
using RoadDataModel.Common;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Curves.Common
{
    [Serializable()]
    public class CoordGeomLine : CoordGeom
    {
        public CoordGeomLine(SpaceXYZ startPoint, SpaceXYZ endPoint, double length, double startLength)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
            Length = length;
            StartLength = startLength;
            EndLength = startLength + length;
        }

        public CoordGeomLine(SpaceXYZ startPoint, SpaceXYZ endPoint, double startLength)
        {
            // Length comes from the points, so EndLength matches the geometry.
            Length = GeomUtility.GetLength(endPoint, startPoint);
            StartPoint = startPoint;
            EndPoint = endPoint;
            StartLength = startLength;
            EndLength = startLength + Length;
        }

        public double Dir
        {
            get;
            set;
        }

        public SpaceXYZ GetCenterCoordinates(double length)
        {
            // length is measured from StartPoint along the segment, not as a station; from (0,0)
            // to (10,0) a length of 4 gives (4,0).
            return GeomUtility.MovePoint(StartPoint, GeomUtility.SubXYZ(EndPoint, StartPoint), length);
        }

        public override double[] GetTangentParameters(SpaceXYZ point)
        {
            // A line is its own tangent, so the point argument is not used.
            return GeomUtility.GetLineBetween2Points(EndPoint, StartPoint);
        }

        public override double CalculateLength()
        {
            return GeomUtility.GetLength(StartPoint, EndPoint);
        }

        public override string ToString()
        {
           return Texts.CU_LINE;
        }

        public override void Move(SpaceXYZ movementVector)
        {
            StartPoint = GeomUtility.AddXYZ(StartPoint, movementVector);
            EndPoint = GeomUtility.AddXYZ(EndPoint, movementVector);
        }
    }
}
