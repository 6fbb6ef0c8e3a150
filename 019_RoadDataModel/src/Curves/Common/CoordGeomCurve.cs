/*
 * Models a circular arc by its start, end and center points plus descriptive curve values. It
 * provides the operations the alignment code needs: length from the center, the tangent line at a
 * point, translation, and the choice between the two possible centers for a given radius.
 * FindCenterPoints supplies the candidate centers from Radius and the chord, and FlipCenterPoint
 * uses them to move Center to the other side. Radius, StartPoint and EndPoint must be set before
 * these calls, and Center must be set before length, tangent or flip calculations.
 */
using System;

using RoadDataModel.Common;
using RoadDataModel.Resources.Strings;
using RoadDataModel.Exceptions;

namespace RoadDataModel.Curves.Common
{
    [Serializable()]
    public class CoordGeomCurve : CoordGeom
    {
        public enum CurveDirection
        {
            /// <summary>
            /// Left and right carry opposite signs, 1 and -1.
            /// </summary>
            LEFT = 1,
            RIGHT = -1
        };

        public enum CurveTypeEnum
        {
            arc,
            undefinied
        };

        public double DirStart
        {
            get;
            set;
        }
        public double DirEnd
        {
            get;
            set;
        }
        public SpaceXYZ PI
        {
            get;
            set;
        }
        public SpaceXYZ Center
        {
            get;
            set;
        }
        public string Rot
        {
            get;
            set;
        }
        public double Chord
        {
            get;
            set;
        }
        public CurveTypeEnum CrvType
        {
            get;
            set;
        }
        public double Delta
        {
            get;
            set;
        }
        public double External
        {
            get;
            set;
        }
        public double MidOrd
        {
            get;
            set;
        }
        public double Radius
        {
            get;
            set;
        }
        public double Tangent
        {
            get;
            set;
        }

        public CurveDirection Direction
        {
            get;
            set;
        }


        public CoordGeomCurve(SpaceXYZ startPoint, SpaceXYZ endPoint, double length, double startLength)
        {
            Length = length;
            StartPoint = startPoint;
            EndPoint = endPoint;
            Length = length;
            StartLength = startLength;
            // The end station follows from the start station and the length, e.g. start 100 and
            // length 25 give 125.
            EndLength = startLength+length;
            // Direction defaults to left; the five-argument constructor overrides it.
            Direction = CurveDirection.LEFT;
        }

        public CoordGeomCurve(SpaceXYZ startPoint, SpaceXYZ endPoint, double length, double startLength,CurveDirection direction):this(startPoint, endPoint, length, startLength)
        {
            Direction = direction;
        }

        protected double calcRadius(SpaceXYZ a, SpaceXYZ b)
        {
            // Distance in plan only; Z is ignored.
            double r = Math.Sqrt(Math.Pow((a.X - b.X), 2) + Math.Pow((a.Y - b.Y), 2)); 
            
            // Coincident points throw instead of returning a zero radius.
            if (r != 0)
                return r;
            else
                throw new NotImplementedException("promien nie moze byc rowny zero");
        }

        protected double calcAngleFromAxisX(SpaceXYZ point, SpaceXYZ center)
        {
            double angle = Math.Atan2((point.Y - center.Y), (point.X - center.X));

            // Atan2 returns angles in (-π, π]; negative angles are shifted into [0, 2π), e.g. a
            // point straight below the center gives -π/2, returned as 3π/2.
            if (angle < 0)
            {
                angle = 2 * Math.PI + angle;
            }
            return angle;
        }

        public override double[] GetTangentParameters(SpaceXYZ point)
        {
            double[] vector = new double[3];

            // The radius vector from the center is normal to the tangent, so its components serve
            // as the line's a and b coefficients.
            SpaceXYZ rVektor = GeomUtility.SubXYZ(point, Center);

            // iloczny skalarny wektora normalnego i wektora do punktu
            double c = -rVektor.X * point.X - rVektor.Y * point.Y;

            // c makes the point satisfy a·x + b·y + c = 0; for center (0,0) and point (3,4) the
            // result is [3, 4, -25].
            vector[0] = Math.Round(rVektor.X, Constants.DoubleRoundValue);
            vector[1] = Math.Round(rVektor.Y, Constants.DoubleRoundValue);
            vector[2] = Math.Round(c, Constants.DoubleRoundValue);

            return vector;
        }

        public override double CalculateLength()
        {
            double[] arc = GeomUtility.GetArcLength(Center, StartPoint, EndPoint);
            // Only the first element of the GetArcLength result is used as the length.
            return arc[0];
        }

        public override string ToString()
        {
            return Texts.CU_ARC;
        }

        public override void Move(SpaceXYZ movementVector)
        {
            StartPoint = GeomUtility.AddXYZ(StartPoint, movementVector);
            Center = GeomUtility.AddXYZ(Center, movementVector);
            EndPoint = GeomUtility.AddXYZ(EndPoint, movementVector);

            // PI is optional, so it is moved only when present.
            if (PI != null)
            {
                PI = GeomUtility.AddXYZ(PI, movementVector);
            }
        }

        public SpaceXYZ[] FindCenterPoints()
        {
            SpaceXYZ diffVector = GeomUtility.SubXYZ(EndPoint, StartPoint);
            double diffDistEndLine = GeomUtility.GetLength(diffVector) / 2;
            SpaceXYZ middlePoint = GeomUtility.MovePoint(StartPoint, diffVector, diffDistEndLine);
            // R² minus the squared half chord is the squared distance from the chord midpoint to
            // each center.
            double tmpVal = Math.Pow(Radius, 2) - Math.Pow(diffDistEndLine, 2);

            if (tmpVal < 0)
            {
                throw new LandXMLOperationException("Radius must be at least equal to the half of distance between start and end point");
            }

            // The positive and negative roots place the centers symmetrically on either side of
            // the chord; with start (0,0), end (6,0) and Radius 5 the offset is 4, giving centers
            // 4 units either side of (3,0). When Radius equals the half chord, both centers
            // coincide at the midpoint.
            double radDiffVal = Math.Sqrt(tmpVal);
            double radDiffVal1 = -Math.Sqrt(tmpVal);
            double[] perpendicY = GeomUtility.GetLineBetween2Points(StartPoint, EndPoint);

            SpaceXYZ[] centersPnt = new SpaceXYZ[2];
            // The first two coefficients of the line through the end points give the offset
            // direction.
            centersPnt[0] = GeomUtility.MovePoint(middlePoint, new SpaceXYZ(perpendicY[0], perpendicY[1]), radDiffVal);
            centersPnt[1] = GeomUtility.MovePoint(middlePoint, new SpaceXYZ(perpendicY[0], perpendicY[1]), radDiffVal1);

            return centersPnt;
        }

        public void FlipCenterPoint()
        {
            SpaceXYZ[] centerpoints = FindCenterPoints();
            double dist1 = GeomUtility.GetLength(centerpoints[0], Center);
            double dist2 = GeomUtility.GetLength(centerpoints[1], Center);

            // Equal distances mean Center lies on the chord line; it is then toggled by checking
            // whether it matches the first candidate.
            if (Math.Abs(dist1 - dist2) < Constants.DeltaInDoubleComparsion)
            {
                if (Center.Equal3D(centerpoints[0]))
                {
                    // Coordinates are copied into the existing Center object rather than replacing
                    // it, so every holder of that reference sees the new position.
                    Center.X = centerpoints[1].X;
                    Center.Y = centerpoints[1].Y;
                    Center.Z = centerpoints[1].Z;
                    return;
                }
                else
                {
                    Center.X = centerpoints[0].X;
                    Center.Y = centerpoints[0].Y;
                    Center.Z = centerpoints[0].Z;
                    return;
                }
            }
            // Otherwise Center moves to whichever candidate is farther from it, which is the one
            // on the other side of the chord.
            if (dist1 > dist2)
            {
                Center.X = centerpoints[0].X;
                Center.Y = centerpoints[0].Y;
                Center.Z = centerpoints[0].Z;
                return;
            }
            Center.X = centerpoints[1].X;
            Center.Y = centerpoints[1].Y;
            Center.Z = centerpoints[1].Z;
        }
    }
}
