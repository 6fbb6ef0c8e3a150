/*
 * Models a parabolic vertical curve y = p·(x − x0)² + y0 in the profile plane. It is fitted so
 * that its tangents at both ends are the grade lines from the center PVI point to the last and
 * next PVI points, and so that the curve between the two tangent points has the given length. The
 * three PVI points are the stored definition; calcCoordinates derives p, the vertex and the end
 * points from them, and Move translates them and derives again. GetZCoordinate and
 * GetTangentParameters read only those derived values.
 */
using System;
using Common = RoadDataModel.Curves.Common;
using CommonDataModel = RoadDataModel.Common;
using Strings = RoadDataModel.Resources.Strings;
using RoadOperationException = RoadDataModel.Exceptions.RoadOperationException;

namespace RoadDataModel.Curves.Vertical
{
    /// <summary>
    /// Generic parabola
    /// </summary>
    [Serializable]
    public class VerticalParabola : CoordGeom, Common.IElement, IVerticalElement, ICloneable
    {
        /// <summary>
        /// Calculated parabola parameters
        /// </summary>
        [Serializable]
        private class calcedParabolaParams
        {
            /// <summary>
            /// p sets the curvature, and a negative p opens the curve downward. x0 and y0 are the
            /// vertex, and the two points are where the curve touches the grade lines.
            /// </summary>
            public double p;
            public double x0;
            public double y0;
            public CommonDataModel.SpaceXYZ startPoint;
            public CommonDataModel.SpaceXYZ endPoint;

            public calcedParabolaParams(double pp, double x0p, double y0p, double s1x, double s1y, double s2x, double s2y)
            {
                this.p = pp;
                this.x0 = x0p;
                this.y0 = y0p;
                this.startPoint = new CommonDataModel.SpaceXYZ(s1x, s1y);
                this.endPoint = new CommonDataModel.SpaceXYZ(s2x, s2y);
            }

            public calcedParabolaParams()
            {
            }
        }
        /// <summary>
        /// Set by calcCoordinates; GetZCoordinate and GetTangentParameters read only this.
        /// </summary>
        private calcedParabolaParams _calcParabolaParams;
        private CommonDataModel.SpaceXYZ _lastPVIPoint;
        private CommonDataModel.SpaceXYZ _centerPVIPoint;
        private CommonDataModel.SpaceXYZ _nextPVIPoint;

        /// <summary>
        /// Creates parabola connecting three points and of given arc length
        /// </summary>
        /// <param name="lastPVIPoint">Left tangent's point</param>
        /// <param name="centerPVIPoint">Tangents' intersection point</param>
        /// <param name="nextPVIPoint">Right tangent's point</param>
        /// <param name="length">Desired parabola length</param>
        /// <param name="startLength">Desired start length for the parabola</param>
        public VerticalParabola(CommonDataModel.SpaceXYZ lastPVIPoint,
                                CommonDataModel.SpaceXYZ centerPVIPoint,
                                CommonDataModel.SpaceXYZ nextPVIPoint,
                                double length,
                                double startLength)
        {
            // Length has to be set before calcCoordinates, which reads it as the target curve
            // length.
            Length = length;
            StartLength = startLength;
            EndLength = startLength + length;

            this._lastPVIPoint = lastPVIPoint;
            this._nextPVIPoint = nextPVIPoint;
            this._centerPVIPoint = centerPVIPoint;

            calcCoordinates();
        }

        private void calcCoordinates()
        {
            this._calcParabolaParams = calcParabolaParams(
                this._lastPVIPoint,
                this._centerPVIPoint,
                this._nextPVIPoint, this.Length);

            // StartPoint is the tangent point with the smaller X, whichever grade line it lies on.
            if (this._calcParabolaParams.startPoint.X < this._calcParabolaParams.endPoint.X)
            {
                this.StartPoint = this._calcParabolaParams.startPoint;
                this.EndPoint = this._calcParabolaParams.endPoint;
            }
            else
            {
                this.StartPoint = this._calcParabolaParams.endPoint;
                this.EndPoint = this._calcParabolaParams.startPoint;
            }
        }

        /// <summary>
        /// Tangent to parabola at exact point
        /// </summary>
        /// <param name="point">Point of parabola at which we need a tangent</param>
        /// <returns></returns>
        public override double[] GetTangentParameters(CommonDataModel.SpaceXYZ point)
        {
            // Computes the slope 2p(x − x0) at point.X and returns it as diff·x − y + c = 0, with
            // b fixed at -1. For example, p = -0.0002 and x0 = 100 give slope -0.02 at X 150.
            double diff = 2 * this._calcParabolaParams.p * (point.X - this._calcParabolaParams.x0);
            double cConst = point.Y - diff * point.X;

            double[] tangent = new double[3];
            tangent[0] = diff;
            tangent[1] = -1;
            tangent[2] = cConst;
            return tangent;
        }

        public override double CalculateLength()
        {
            // Returns the stored target length, not a measured one.
            return Length;
        }

        public override string ToString()
        {
            return Strings.Texts.CU_PARABOLA;
        }

        public override void Move(CommonDataModel.SpaceXYZ movementVector)
        {
            // Only the defining points move; StartLength and EndLength keep their values.
            this._lastPVIPoint = CommonDataModel.GeomUtility.AddXYZ(this._lastPVIPoint, movementVector);
            this._nextPVIPoint = CommonDataModel.GeomUtility.AddXYZ(this._nextPVIPoint, movementVector);
            this._centerPVIPoint = CommonDataModel.GeomUtility.AddXYZ(this._centerPVIPoint, movementVector);

            calcCoordinates();
        }

        private calcedParabolaParams calcParabolaParams(CommonDataModel.SpaceXYZ lastPVIPoint,
                                CommonDataModel.SpaceXYZ centerPVIPoint,
                                CommonDataModel.SpaceXYZ nextPVIPoint, double length)
        {
            if (lastPVIPoint != null && centerPVIPoint != null && nextPVIPoint != null)
            {
                double x0 = centerPVIPoint.X;
                double y0 = centerPVIPoint.Y;
                double x1 = lastPVIPoint.X;
                double y1 = lastPVIPoint.Y;
                double x2 = nextPVIPoint.X;
                double y2 = nextPVIPoint.Y;
                double l = length;

                // These are the grades of the two lines through the center PVI point. If x1 or x2
                // equals x0 the division is by zero, and equal grades make part 0, so the results
                // are not finite.
                double k1 = (y1 - y0) / (x1 - x0);
                double k2 = (y2 - y0) / (x2 - x0);

                double sq1 = Math.Sqrt(Math.Pow(k2, 2) + 1);
                double sq2 = Math.Sqrt(Math.Pow(k1, 2) + 1);

                double y = Math.Abs((k2 + sq1) / (k1 + sq2));
                // part is s·√(s²+1) + asinh(s) taken between k1 and k2, which is 4p times the
                // curve length of y = p·u² between those slopes. So p = part / (4l) gives length
                // l, and the tangent points then sit at u = k / (2p).
                double part = k2 * sq1 - k1 * sq2 + Math.Log(y, Math.E);

                double p = part / (4 * l);
                double x1p = 2 * l * k1 / part;
                double x2p = 2 * l * k2 / part;
                // These are the heights at u = 0 of the tangent lines at the two tangent points.
                // The lines cross at u = (x1k0 − x2k0)/(k2 − k1), and shifting by that crossing
                // puts it on the center PVI point.
                double x1k0 = x1p * (p * x1p - k1);
                double x2k0 = x2p * (p * x2p - k2);

                // Example: last (0,8), center (100,10), next (200,8) and length 100 give k1 0.02,
                // k2 -0.02, part about -0.08 and p -0.0002. The tangent points are at u -50 and 50
                // with both heights 0.5, so the vertex is (100, 9.5), the start (50, 9) and the
                // end (150, 9).
                double x00 = x0 - (x1k0 - x2k0) / (k2 - k1);
                double y00 = y0 - (k2 * x1k0 - k1 * x2k0) / (k2 - k1);

                calcedParabolaParams res = new calcedParabolaParams();
                res.p = p;
                res.x0 = x00;
                res.y0 = y00;
                res.startPoint = new CommonDataModel.SpaceXYZ(x1p + x00, p * x1p * x1p + y00);
                res.endPoint = new CommonDataModel.SpaceXYZ(x2p + x00, p * x2p * x2p + y00);

                return res;
            }

            throw new RoadOperationException("parameters can't be null");
        }

        #region ICloneable Members

        /// <summary>
        /// The copy is rebuilt from clones of the three PVI points, so its derived values are
        /// computed afresh.
        /// </summary>
        public object Clone()
        {
            VerticalParabola vParabola = new VerticalParabola(
                this._lastPVIPoint.Clone(), this._centerPVIPoint.Clone(), this._nextPVIPoint.Clone(), this.Length, this.StartLength);

            vParabola.EndLength = EndLength;

            return vParabola;
        }

        #endregion

        #region Implementation of IVerticalElement

        /// <summary>
        /// length is used as an X value, in the same units as the PVI points.
        /// </summary>
        public double GetZCoordinate(double length)
        {
            return this._calcParabolaParams.p * Math.Pow(length - this._calcParabolaParams.x0, 2) + this._calcParabolaParams.y0;
        }

        public double FindZMoveFactorForThickness(double thickness, double length)
        {
            // Like the arc and the line, this returns an offset from the elevation, not the
            // lowered elevation itself.
            return -thickness;
        }

        #endregion
    }
}
