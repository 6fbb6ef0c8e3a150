/*
 * Locates points on a clothoid transition curve at a distance from its start by working in a local
 * frame and then fitting that frame onto the real start and end points. GetCenterCoordinates
 * computes the local end point (TotalX, TotalY) and the local point from series expansions. It
 * measures from the start or from the end depending on which radius is infinite. TestLine then
 * rotates and scales the result so the local end lands on EndPoint. PI must be set because it
 * decides which side the curve turns to. Rotate and Clone keep the start, end and PI together.
 */
using System;

using RoadDataModel.Common;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Curves.Horizontal
{
    /// <summary>
    /// Klasa reprezentujaca krzywa klatoidalna.
    /// </summary>
    [Serializable()]
    public class Clothoid : CommonSpiral, RoadDataModel.Curves.Common.IElement, IHorizontalElement, ICloneable
    {
        #region Constructors
        public Clothoid(SpaceXYZ startPoint, SpaceXYZ endPoint, double length, double startLength)
            : base(startPoint, endPoint, length, startLength)
        { }
        #endregion
        #region Public methods
        /// <summary>
        /// Funkcja oblicza wspolrzedne dla podanej odleglosci do klotoidy 
        /// </summary>
        public override SpaceXYZ GetCenterCoordinates(double length)
        {
            SpaceXYZ center = null;
            // The requested length is relative to the element start and must not reach past
            // EndLength; longer values return null, and the spiral's tangent calculation then
            // tries the other side.
            if ((StartLength + length <= EndLength) || Math.Abs(StartLength + length - EndLength) < Constants.DeltaInDoubleComparsion)
            {
                if (length == 0)
                    return StartPoint;

                // The sign of the cross product of start→PI and start→end tells which side of the
                // chord PI lies on; wsp1 turns it into ±1.
                double s = (this.PI.X - this.StartPoint.X) * (this.EndPoint.Y - this.StartPoint.Y) - (this.PI.Y - this.StartPoint.Y) * (this.EndPoint.X - this.StartPoint.X);
                double wsp1 = (s >= 0) ? 1 : -1;
                double theta; 
                double rad;

                // klotoida zaczyna sie od prostej
                if (this.RadiusStart == Double.PositiveInfinity || this.RadiusStart == Double.MaxValue)
                {
                    // The spiral starts on a tangent, so the finite radius is the end radius.
                    rad = this.RadiusEnd;

                    // wyznaczenie x,y od przeciwka
                    theta = (Length * Length) / (rad * rad);
                    // Series for the local end point with x along the start tangent: for Length
                    // 100 and radius 200, theta is 0.25, TotalX about 99.38 and TotalY about 8.30.
                    TotalX = Length * (1 - (theta / 40) + ((theta * theta) / 3456));
                    TotalY = (theta * rad / 6) * (1 - (theta / 56) + ((theta * theta) / 7040));
                }
                else
                {
                    rad = this.RadiusStart;
                    theta = (Length * Length) / (rad * rad);
                    TotalX = Length * (1 - (theta / 40) + ((theta * theta) / 3456));
                    TotalY = (theta * rad / 6) * (1 - (theta / 56) + ((theta * theta) / 7040));
                }
                double x, y;
                double v = length;
                double startX = 0, startY = 0, wsp3 = 1;

                // wyznaczenie za pomoca wzoru jak dla liczenia od prostej
                if (RadiusStart != Double.PositiveInfinity && RadiusStart != Double.MaxValue)
                {
                    // With a finite start radius, the point is measured back from the curved end,
                    // mirrored (wsp3 = -1) from the local end point.
                    v = (Length - length);
                    wsp3 = -1;
                    startX = TotalX;
                    startY = TotalY;
                }

                // theta is the tangent angle after v: with Length 100, radius 200 and v 50 it is
                // 0.0625, giving x about 49.98 and y about 1.04.
                theta = (v * v) / (2 * rad * Length);
                x = startX + wsp3 * (v * (1 - (theta * theta / 10) + (Math.Pow(theta, 4) / 216)));
                y = wsp1 * (-startY + v * (theta / 3 - (Math.Pow(theta, 3) / 42) + (Math.Pow(theta, 5) / 1320)));
                // The combined sign flips the local end point's Y to the side the curve turns to.
                center = TestLine(x, y, wsp1 * wsp3);
            }
            return center;
        }
        public override void Rotate(double angleRad, SpaceXYZ rotationPoint)
        {
            StartPoint = GeomUtility.RoatatePoint(StartPoint, rotationPoint, angleRad);
            EndPoint = GeomUtility.RoatatePoint(EndPoint, rotationPoint, angleRad);
            // PI is rotated with the end points so that the turn side given by the cross product
            // stays the same.
            PI = GeomUtility.RoatatePoint(PI, rotationPoint, angleRad);
        }
        public object Clone()
        {
            Clothoid newObject = new Clothoid(this.StartPoint.Clone(), this.EndPoint.Clone(), this.Length, this.StartLength);
            // EndLength is copied after construction because the constructor recomputes it from
            // StartLength and Length.
            newObject.EndLength = this.EndLength;
            newObject.RadiusEnd = this.RadiusEnd;
            newObject.RadiusStart = this.RadiusStart;
            newObject.Rot = this.Rot;
            newObject.SpiralType = this.SpiralType;
            newObject.Theta = this.Theta;
            newObject.TotalY = this.TotalY;
            newObject.TotalX = this.TotalX;
            newObject.TanLong = this.TanLong;
            newObject.TanShort = this.TanShort;
            // PI is optional, so it is cloned only when present.
            if (this.PI != null)
                newObject.PI = this.PI.Clone();
            return newObject;
        }
        #endregion
        #region Public methods
        public override string ToString()
        {
            return Texts.CU_CLOTHOID;
        }
        #endregion

        #region Private methods
        /// <summary>
        /// Funkcja liczy wspolrzedne punktow klatoidy na podstawie parametrow x i y. Jest to konieczne albowiem wyliczone parametry x,y nie znajduja
        /// sie na linii miedzy startPoint i endPoint. Tutaj wspolrzedne sa przeksztalacane tak aby uzyskac prawidlowe polozenie punktu. 
        /// Funkcja metody GetCenterCoordinates()
        /// </summary>
        private SpaceXYZ TestLine(double x, double y, double orient)
        {
            double deltaY = this.EndPoint.Y - this.StartPoint.Y;
            double deltaX = this.EndPoint.X - this.StartPoint.X;

            // TotalY is overwritten here with its signed value; GetCenterCoordinates recomputes it
            // before each call.
            this.TotalY = orient * this.TotalY;

            // U and P are the cosine and sine parts of a rotation with scaling that maps (TotalX,
            // TotalY) onto the chord (deltaX, deltaY), so the local end point lands exactly on
            // EndPoint.
            double P = (this.TotalX * deltaY - this.TotalY * deltaX) / (Math.Pow(this.TotalX, 2) + Math.Pow(this.TotalY, 2));
            double U = (this.TotalX * deltaX + this.TotalY * deltaY) / (Math.Pow(this.TotalX, 2) + Math.Pow(this.TotalY, 2));

            double xw = U * x - P * y;
            double yw = P * x + U * y;
            
            yw += this.StartPoint.Y;
            // Shifting by StartPoint puts the local origin on the real start; Z is set to 0.
            xw += this.StartPoint.X;

            return new SpaceXYZ(xw, yw, 0);
        }
        #endregion
    }
}
