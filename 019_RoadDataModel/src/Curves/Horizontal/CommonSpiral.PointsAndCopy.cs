using System;
using RoadDataModel.Common;

namespace RoadDataModel.Curves.Horizontal
{
    /// <summary>
    /// Second half of the spiral base: the point at a distance, rotation and copy. A spiral of
    /// undefined type has no known shape, so its points lie on the chord from start to end, as
    /// CurveConverter.SpiralToLine treats it; Clothoid overrides the point and the rotation.
    /// </summary>
    public partial class CommonSpiral
    {
        #region Public methods
        /// <summary>
        /// Zwraca wspolrzedne punktu w podanej odleglosci od poczatku spirali.
        /// </summary>
        public virtual SpaceXYZ GetCenterCoordinates(double length)
        {
            // Same range rule as Clothoid: past the end gives null, the end station itself is kept.
            if ((StartLength + length > EndLength) && Math.Abs(StartLength + length - EndLength) >= Constants.DeltaInDoubleComparsion)
                return null;

            if (length == 0)
                return StartPoint;

            double chord = GeomUtility.GetLength(EndPoint, StartPoint);
            if (Length == 0 || chord == 0)
                return new SpaceXYZ(StartPoint.X, StartPoint.Y, 0);

            // The distance along the spiral is scaled onto the chord, so the end station maps to
            // the end point.
            double t = length / Length;
            return new SpaceXYZ(StartPoint.X + t * (EndPoint.X - StartPoint.X), StartPoint.Y + t * (EndPoint.Y - StartPoint.Y), 0);
        }
        /// <summary>
        /// Obraca spirale o kat w radianach wokol podanego punktu.
        /// </summary>
        public virtual void Rotate(double angleRad, SpaceXYZ rotationPoint)
        {
            StartPoint = GeomUtility.RoatatePoint(StartPoint, rotationPoint, angleRad);
            EndPoint = GeomUtility.RoatatePoint(EndPoint, rotationPoint, angleRad);

            if (PI != null)
            {
                PI = GeomUtility.RoatatePoint(PI, rotationPoint, angleRad);
            }
        }
        /// <summary>
        /// Kopiuje spirale; punkty sa klonowane, wiec kopia moze byc przesuwana niezaleznie.
        /// </summary>
        public object Clone()
        {
            CommonSpiral newObject = new CommonSpiral(this.StartPoint.Clone(), this.EndPoint.Clone(), this.Length, this.StartLength);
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
            if (this.PI != null)
                newObject.PI = this.PI.Clone();
            return newObject;
        }
        #endregion
    }
}
