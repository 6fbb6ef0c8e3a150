/*
 * Models a circular arc of a vertical profile, with X as the distance along the road and Y as the
 * elevation. The optional PVI, where the tangents at both ends meet, decides which of the two
 * circle heights at a given X belongs to the profile; without it, Direction decides.
 * GetZCoordinate gives the elevation, and FindZMoveFactorForThickness gives the vertical drop to a
 * concentric circle one layer thickness inside. Extend and Trim move only the end, shifting Center
 * sideways and recomputing Radius.
 */
using System;
using Common = RoadDataModel.Curves.Common;
using CommonDataModel = RoadDataModel.Common;
using RoadOperationException = RoadDataModel.Exceptions.RoadOperationException;

namespace RoadDataModel.Curves.Vertical
{
    [Serializable]
    public class VerticalArc : Common.CoordGeomCurve, Common.IElement, Common.IModifyable, IVerticalElement, ICloneable
    {
        private CommonDataModel.SpaceXYZ _pviPoint;

        public VerticalArc(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double length, double startLength)
            : base(startPoint, endPoint, length, startLength)
        {
        }

        public VerticalArc(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double length, double startLength, CurveDirection direction)
            : base(startPoint, endPoint, length, startLength, direction)
        {
        }

        public CommonDataModel.SpaceXYZ PVI
        {
            get { return _pviPoint; }
            set { _pviPoint = value; }
        }

        /// <summary>
        /// Intersects the two end tangents. Example: Center (0,0), Radius 10, StartPoint (10,0) and
        /// EndPoint (0,10) give the lines x = 10 and y = 10, so PVI is (10,10). It must be called
        /// again after the arc changes, because Extend does not refresh PVI.
        /// </summary>
        public void RecalculatePVIPnt()
        {
            double[] fLine1 = calcLineCoordinatesBetweenPointAndCenter(StartPoint);
            double[] fLine2 = calcLineCoordinatesBetweenPointAndCenter(EndPoint);
            PVI = CommonDataModel.GeomUtility.FindCrossPoint(fLine1, fLine2);
        }

        /// <summary>
        /// Returns the coefficients a, b, c of the line a·x + b·y + c = 0 solving (q − C)·(point −
        /// C) = Radius². That line is the tangent at point when point lies on the circle of Radius
        /// about Center.
        /// </summary>
        private double[] calcLineCoordinatesBetweenPointAndCenter(CommonDataModel.SpaceXYZ point)
        {
            double[] result = new double[3];

            result[0] = point.X - Center.X;
            result[1] = point.Y - Center.Y;
            result[2] = Math.Pow(Center.X, 2) - Center.X * point.X + Math.Pow(Center.Y, 2) - Center.Y * point.Y - Math.Pow(Radius, 2);

            return result;
        }

        #region ICloneable Members

        public object Clone()
        {
            VerticalArc vArc = new VerticalArc(StartPoint.Clone(), EndPoint.Clone(), Length, StartLength);

            vArc.Center = Center.Clone();
            vArc.EndLength = EndLength;
            vArc.DirStart = DirStart;
            vArc.DirEnd = DirEnd;

            if (PI != null)
            {
                vArc.PI = PI.Clone();
            }

            vArc.Rot = Rot;
            vArc.Chord = Chord;
            vArc.CrvType = CrvType;
            vArc.Delta = Delta;
            vArc.External = External;
            vArc.MidOrd = MidOrd;
            vArc.Radius = Radius;
            vArc.Tangent = Tangent;
            vArc.Direction = Direction;

            // PVI is optional and is copied only when set.
            if (PVI != null)
            {
                vArc.PVI = PVI.Clone();
            }

            return vArc;
        }

        #endregion

        #region Implementation of IElement

        public void Extend(double newLength, bool end)
        {
            if (end)
            {
                // The span is measured on X, so Length ends up as the horizontal span and not the
                // length along the curve.
                double length = this.EndPoint.X - this.StartPoint.X;
                this.EndPoint.X = newLength + this.StartPoint.X;

                // Center moves by half the change, so an arc whose Center lies midway between the
                // end X values stays symmetric: X 0 to 100 extended to 120 moves Center from 50 to
                // 60. The Y values are kept, and Radius follows from the distance between Center
                // and StartPoint.
                double delta = (newLength - length) / 2;
                this.Center.X += delta;
                this.Radius = CommonDataModel.GeomUtility.GetLength(this.Center, this.StartPoint);
                this.Length = this.EndPoint.X - this.StartPoint.X;
            }
            else
            {
                throw new NotSupportedException();
            }

        }

        public void Trim(double newLength, bool end)
        {
            Extend(newLength, end);
        }

        #endregion

        /// <summary>
        /// The base line's sign follows the side of the centre; it is matched to increasing station
        /// (as HorizontalArc matches its own to the travel), so a crest is not read as a grade turned over.
        /// </summary>
        public override double[] GetTangentParameters(CommonDataModel.SpaceXYZ point)
        {
            // A positive b is made negative, which matches the sign of b in VerticalParabola,
            // whose tangents always have b = -1.
            double[] tangent = base.GetTangentParameters(point);
            return tangent[1] > 0 ? new double[] { -tangent[0], -tangent[1], -tangent[2] } : tangent;
        }

        #region Implementation of IVerticalElement

        public double GetZCoordinate(double length)
        {
            // There are two heights for each X. With PVI set, the one nearer to it wins, and y[0]
            // wins a tie; without PVI, LEFT takes the higher height and any other direction takes
            // the lower.
            double[] y = CommonDataModel.GeomUtility.GetYValueForCircle(length, this.Center, this.Radius);

            if (this.PVI != null)
            {
                double point1Length = CommonDataModel.GeomUtility.GetLength(this.PVI,
                         new CommonDataModel.SpaceXYZ(length, y[0]));
                double point2Length = CommonDataModel.GeomUtility.GetLength(this.PVI,
                         new CommonDataModel.SpaceXYZ(length, y[1]));

                return point1Length > point2Length ? y[1] : y[0];
            }
            else if (this.Direction == CurveDirection.LEFT)
            {
                return y[0] > y[1] ? y[0] : y[1];
            }
            return y[0] > y[1] ? y[1] : y[0];
        }

        public double FindZMoveFactorForThickness(double thickness, double length)
        {
            // A thickness larger than Radius would leave no inner circle.
            if (Radius < thickness)
            {
                throw new RoadOperationException("thickness is larger than circle radius");
            }

            double[] y = CommonDataModel.GeomUtility.GetYValueForCircle(length, Center, Radius);

            // Only the inner circle lookup is guarded: if it throws RoadOperationException the
            // method returns 1, while an exception from the outer lookup above propagates.
            try
            {
                double[] yT = CommonDataModel.GeomUtility.GetYValueForCircle(length, Center, Radius - thickness);

                double y0 = 0;
                double y1 = 0;

                // Both circles use the same branch rule as GetZCoordinate. Example: Center (0,0),
                // Radius 10, thickness 2, LEFT and no PVI give heights 10 and 8 at X 0, so the
                // result is 2. At X 6 the heights are 8 and about 5.29, so the result is about
                // 2.71.
                if (PVI != null)
                {
                    double point1Length = CommonDataModel.GeomUtility.GetLength(this.PVI,
                             new CommonDataModel.SpaceXYZ(length, y[0]));
                    double point2Length = CommonDataModel.GeomUtility.GetLength(this.PVI,
                             new CommonDataModel.SpaceXYZ(length, y[1]));

                    y0 = point1Length > point2Length ? y[1] : y[0];

                    point1Length = CommonDataModel.GeomUtility.GetLength(this.PVI,
                             new CommonDataModel.SpaceXYZ(length, yT[0]));
                    point2Length = CommonDataModel.GeomUtility.GetLength(this.PVI,
                             new CommonDataModel.SpaceXYZ(length, yT[1]));

                    y1 = point1Length > point2Length ? yT[1] : yT[0];
                }
                else if (Direction == CurveDirection.LEFT)
                {
                    y0 = y[0] > y[1] ? y[0] : y[1];
                    y1 = yT[0] > yT[1] ? yT[0] : yT[1];
                }
                else
                {
                    y0 = y[0] > y[1] ? y[1] : y[0];
                    y1 = yT[0] > yT[1] ? yT[1] : yT[0];
                }

                // This is the absolute difference, so the result is never negative.
                return Math.Abs(y0 - y1);
            }
            catch (RoadOperationException ex)
            {
                string s = ex.ToString();
                return 1;
            }
        }

        #endregion
    }
}
