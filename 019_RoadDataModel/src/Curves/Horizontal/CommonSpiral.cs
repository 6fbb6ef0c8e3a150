using System;
using RoadDataModel.Common;
using RoadDataModel.Exceptions;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Curves.Horizontal
{
    [Serializable()]
    public partial class CommonSpiral : CoordGeom, RoadDataModel.Curves.Common.IElement, IHorizontalElement, ICloneable
    {
        /// <summary>
        /// Typ klotoidy.
        /// </summary>
        public enum SpiralTypeEnum
        {
            clothoid,
            undefinied
        }
        #region Constructors
        internal CommonSpiral()
        {
        }
        /// <summary>
        /// Konstruktor.
        /// </summary>
        internal CommonSpiral(SpaceXYZ startPoint, SpaceXYZ endPoint, double length, double startLength)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
            Length = length;
            StartLength = startLength;
            // EndLength is derived from start station plus length.
            EndLength = startLength + length;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Pobiera lub ustawia promien na koncu klotidy.
        /// </summary>
        public double RadiusEnd { get; set; }
        /// <summary>
        /// Pobiera lub ustawia promien na poczatku klotidy.
        /// </summary>
        public double RadiusStart { get; set; }
        /// <summary>
        /// Pobiera lub ustawia obrot klotidy.
        /// </summary>
        public string Rot { get; set; }
        /// <summary>
        /// Pobiera lub ustawia typ klotidy. Uzywac jako atrybut Clothoid.
        /// </summary>
        public SpiralTypeEnum SpiralType { get; set; }
        /// <summary>
        /// Pobiera lub ustawia Theta nieuzywane.
        /// </summary>
        public double Theta { get; set; }
        /// <summary>
        /// Pobiera lub ustawia TotalY wyliczone Y.
        /// </summary>
        public double TotalY { get; set; }
        /// <summary>
        /// Pobiera lub ustawia TotalX wyliczone X.
        /// </summary>
        public double TotalX { get; set; }
        /// <summary>
        /// Pobiera lub ustawia TanLong nieuzywane.
        /// </summary>
        public double TanLong { get; set; }
        /// <summary>
        /// Pobiera lub ustawia TanShort nieuzywane.
        /// </summary>
        public double TanShort { get; set; }
        /// <summary>
        /// Pobiera lub ustawia wspolrzedne punktu przeciecia.
        /// </summary>
        public SpaceXYZ PI { get; set; }
        #endregion
        #region Public methods
        /// <summary>
        /// Liczy wspolczynniki rownania prostej stycznej do podanego punktu klotoidy.
        /// </summary>
        public override double[] GetTangentParameters(SpaceXYZ point)
        {
            // The tangent comes from a second point a small step ahead on the spiral, with
            // stations made relative to the spiral start.
            double newLength = point.Length + Constants.DeltaClothoidTangent;
            double startLength = this.StartLength;
            double oldLength = point.Length - Constants.DeltaClothoidTangent - startLength;
            newLength = newLength - startLength;

            SpaceXYZ centerCoordinates = point.HorizontalSegment.GetCenterCoordinates(newLength);

            if (centerCoordinates != null)
            {
                return GeomUtility.GetLineBetween2Points(point, centerCoordinates);
            }
            else
            {
                // Past the spiral end the lookup returns null, so a point a small step behind is
                // used instead.
                centerCoordinates = point.HorizontalSegment.GetCenterCoordinates(oldLength);

                if (centerCoordinates != null)
                {
                    // Point order is swapped so the line keeps the same direction as in the
                    // forward case.
                    return GeomUtility.GetLineBetween2Points(centerCoordinates, point);
                }
                else
                {
                    throw new RoadOperationException("unable to count tangent parameters for clothoid at length " + Length.ToString());
                }
            }
        }
        /// <summary>
        /// Zwraca dlugosc krzywej klotoidalnej.
        /// </summary>
        public override double CalculateLength()
        {
            // Length is returned as stored, not recomputed from the geometry.
            return Length;
        }
        /// <summary>
        /// Zwraca opis krzywej.
        /// </summary>
        public override string ToString()
        {
            switch (SpiralType)
            {
                case SpiralTypeEnum.clothoid:
                    return Texts.CU_CLOTHOID;
                default:
                    return Texts.CU_UNKNOWN;
            }
        }
        /// <summary>
        /// Przesuwa krzywa o zadany wektor.
        /// </summary>
        public override void Move(SpaceXYZ movementVector)
        {
            this.StartPoint = GeomUtility.AddXYZ(this.StartPoint, movementVector);
            this.EndPoint = GeomUtility.AddXYZ(this.EndPoint, movementVector);

            if (PI != null)
            {
                this.PI = GeomUtility.AddXYZ(PI, movementVector);
            }
        }
        #endregion
    }
}
