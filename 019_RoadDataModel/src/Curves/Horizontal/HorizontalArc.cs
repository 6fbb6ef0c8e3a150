/*
 * Models a circular arc of a horizontal alignment and keeps it consistent when it is cloned,
 * rotated, extended or trimmed. GetCenterCoordinates is the core: it turns a distance along the
 * arc from StartPoint into plan coordinates. Extend, Trim and GetTangentParameters all place
 * points through it. Extend and Trim change the end points and Length together with StartLength
 * and EndLength, the station values at each end. GetTangentParameters takes the line from the base
 * class and orients it by probing a point just ahead of or behind the given point on that point's
 * own horizontal segment.
 */
using System;
using Common = RoadDataModel.Curves.Common;
using CommonDataModel = RoadDataModel.Common;

namespace RoadDataModel.Curves.Horizontal
{
    [Serializable]
    public class HorizontalArc : Common.CoordGeomCurve, Common.IElement, Common.IModifyable, IHorizontalElement, ICloneable
    {
        public HorizontalArc(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double length, double startLength)
            : base(startPoint, endPoint, length, startLength)
        {
        }

        public HorizontalArc(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double length, double startLength, CurveDirection direction)
            : base(startPoint, endPoint, length, startLength, direction)
        {
        }

        #region ICloneable Members

        public object Clone()
        {
            HorizontalArc hArc = new HorizontalArc(StartPoint.Clone(), EndPoint.Clone(), Length, StartLength);

            hArc.Center = Center.Clone();
            hArc.EndLength = EndLength;
            hArc.DirStart = DirStart;
            hArc.DirEnd = DirEnd;

            // PI may be null and is cloned only when present.
            if (PI != null)
            {
                hArc.PI = PI.Clone();
            }

            hArc.Rot = Rot;
            hArc.Chord = Chord;
            hArc.CrvType = CrvType;
            hArc.Delta = Delta;
            hArc.External = External;
            hArc.MidOrd = MidOrd;
            hArc.Radius = Radius;
            hArc.Tangent = Tangent;
            // The copy is built with the constructor that takes no direction, so Direction has to
            // be set here.
            hArc.Direction = Direction;

            return hArc;
        }

        #endregion

        public void Rotate(double angleRad, CommonDataModel.SpaceXYZ rotationPoint)
        {
            this.StartPoint = CommonDataModel.GeomUtility.RoatatePoint(this.StartPoint, rotationPoint, angleRad);
            this.Center = CommonDataModel.GeomUtility.RoatatePoint(this.Center, rotationPoint, angleRad);
            this.EndPoint = CommonDataModel.GeomUtility.RoatatePoint(this.EndPoint, rotationPoint, angleRad);
        }

        /// <summary>
        /// Turns from the start angle around Center by length / r radians. The cross product
        /// chooses clockwise or counter-clockwise from where EndPoint lies, the sign flips again
        /// when the arc sweeps more than pi, and the integer value of Direction scales the angle
        /// last. Example: Center (0,0), StartPoint (10,0), EndPoint (0,10), Length 15.7 and length
        /// 5 give r 10 and lDelta 0.5. The cross product is 100, so no flip, and fullAngle 1.57
        /// gives no flip either, so the angle is startAngle + Direction·0.5.
        /// </summary>
        public CommonDataModel.SpaceXYZ GetCenterCoordinates(double length)
        {
            double r = calcRadius(this.Center, this.StartPoint);
            double lDelta = length / r;
            double startAngle = calcAngleFromAxisX(this.StartPoint, this.Center);
            double fullAngle = this.Length / r;

            // for left directed curve angle of inclination is negative

            double crossProduct = (this.StartPoint.X - this.Center.X) * (this.EndPoint.Y - this.Center.Y) -
                                  (this.StartPoint.Y - this.Center.Y) * (this.EndPoint.X - this.Center.X);

            if (crossProduct < 0)
            {
                lDelta *= -1;
            }

            if (Math.Abs(fullAngle) > Math.PI)
            {
                lDelta *= -1;
            }

            CommonDataModel.SpaceXYZ pCoords = new CommonDataModel.SpaceXYZ(r * Math.Cos((int)this.Direction * lDelta + startAngle) + this.Center.X,
                                                                            r * Math.Sin((int)this.Direction * lDelta + startAngle) + this.Center.Y);
            return pCoords;
        }
        #region Implementation of IElement

        public void Extend(double newLength, bool end)
        {
            if (end)
            {
                // This is computed while Length and EndPoint still hold the old values, so the
                // more-than-pi test and the cross product use the old sweep.
                this.EndPoint = GetCenterCoordinates(newLength);
                this.Length = newLength;
                this.EndLength = this.StartLength + this.Length;
                this.StartPoint.Length = this.StartLength;
                this.EndPoint.Length = this.EndLength;
            }
            else
            {
                throw new NotSupportedException();
            }
        }

        public void Trim(double newLength, bool end)
        {
            if (end)
            {
                // Setting the end is the same absolute operation whether the arc grows or shrinks,
                // so Extend serves both.
                Extend(newLength, end);
            }
            else
            {
                // EndPoint and EndLength stay fixed and the new start is the point Length -
                // newLength along the old arc; for example, Length 100 and newLength 30 move the
                // start 70 along.
                this.StartPoint = GetCenterCoordinates(Length - newLength);
                this.Length = newLength;
                this.StartLength = this.EndLength - this.Length;
            }
        }

        #endregion

        #region Implementation of IHorizontalElement

        public override double[] GetTangentParameters(CommonDataModel.SpaceXYZ point)
        {
            double[] tangent = base.GetTangentParameters(point);

            // The probe distance is a small step past the point's station, measured from this
            // arc's StartLength and evaluated on point.HorizontalSegment.
            double clothoidPointLength = point.Length + CommonDataModel.Constants.DeltaClothoidTangent - StartLength;

            CommonDataModel.SpaceXYZ ctrCoords =
                point.HorizontalSegment.GetCenterCoordinates(clothoidPointLength);

            double[] checkTangent = new double[3];

            if (ctrCoords != null)
            {
                checkTangent = CommonDataModel.GeomUtility.GetLineBetween2Points(point, ctrCoords);

                // Signs are compared coefficient by coefficient, and if any pair is opposite all
                // three are negated so the line points along increasing length. A zero coefficient
                // gives a zero product and never triggers the flip.
                if (checkTangent[0] * tangent[0] < 0 ||
                    checkTangent[1] * tangent[1] < 0 ||
                    checkTangent[2] * tangent[2] < 0
                    )
                {
                    tangent[0] *= -1;
                    tangent[1] *= -1;
                    tangent[2] *= -1;
                }
            }
            else
            {
                // Without a point ahead, as at the very end, a point a small step back is tried
                // instead, with the check line drawn from that point towards this one.
                clothoidPointLength = point.Length - CommonDataModel.Constants.DeltaClothoidTangent - StartLength;

                ctrCoords =
                   point.HorizontalSegment.GetCenterCoordinates(clothoidPointLength);

                if (ctrCoords != null)
                {
                    checkTangent = CommonDataModel.GeomUtility.GetLineBetween2Points(ctrCoords, point);

                    if (checkTangent[0] * tangent[0] < 0 ||
                        checkTangent[1] * tangent[1] < 0 ||
                        checkTangent[2] * tangent[2] < 0
                        )
                    {
                        tangent[0] *= -1;
                        tangent[1] *= -1;
                        tangent[2] *= -1;
                    }
                }
                else
                {
                    throw new Exceptions.RoadOperationException(
                        "unable to count tangent parameters for arc at length " + this.Length);
                }
            }

            return tangent;
        }

        #endregion
    }
}
