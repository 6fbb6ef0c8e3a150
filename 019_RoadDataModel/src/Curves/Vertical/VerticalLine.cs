/*
 * Models a straight grade of a vertical profile, with X as the distance along the road and Y as
 * the elevation. GetZCoordinate reads the elevation from the line through the two end points, and
 * Extend and Trim move only EndPoint.X.
 */
using System;
using Common = RoadDataModel.Curves.Common;
using CommonDataModel = RoadDataModel.Common;
using Strings = RoadDataModel.Resources.Strings;

namespace RoadDataModel.Curves.Vertical
{
    [Serializable]
    public class VerticalLine : Common.CoordGeomLine, Common.IElement, Common.IModifyable, IVerticalElement, ICloneable
    {
        public VerticalLine(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double length, double startLength)
            : base(startPoint, endPoint, length, startLength)
        {
        }

        public VerticalLine(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double startLength)
            : base(startPoint, endPoint, startLength)
        {
        }

        #region ICloneable Members

        public object Clone()
        {
            VerticalLine vLine = new VerticalLine(StartPoint.Clone(), EndPoint.Clone(), StartLength);

            vLine.Dir = Dir;

            return vLine;
        }

        #endregion

        public override string ToString()
        {
            return Strings.Texts.CU_LINE;
        }

        #region Implementation of IElement

        public void Extend(double newLength, bool end)
        {
            if (end)
            {
                // EndPoint.Y is kept, so the slope follows from the new X span; changes at the
                // start throw.
                this.EndPoint.X = this.StartPoint.X + newLength;
                this.EndLength = this.StartLength + newLength;
                this.Length = this.EndPoint.X - this.StartPoint.X;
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
                this.EndPoint.X = this.StartPoint.X + newLength;
                this.EndLength = this.StartLength + newLength;
                this.Length = this.EndPoint.X - this.StartPoint.X;
            }
            else
            {
                throw new NotSupportedException();
            }
        }

        #endregion

        #region Implementation of IVerticalElement

        public double GetZCoordinate(double length)
        {
            // Solves a·x + b·y + c = 0 for y; for example, StartPoint (0,10) and EndPoint (100,12)
            // give 11 at length 50.
            double[] eq1 = CommonDataModel.GeomUtility.GetLineBetween2Points(this.StartPoint, this.EndPoint);

            // When b is exactly zero, y cannot be solved from the line, so the higher end
            // elevation is returned.
            if (eq1[1] == 0)
            {
                return this.StartPoint.Y > this.EndPoint.Y ? this.StartPoint.Y : this.EndPoint.Y;
            }
            return (-eq1[0] * length - eq1[2]) / eq1[1];
        }

        public double FindZMoveFactorForThickness(double thickness, double length)
        {
            double[] lineCoeff = CommonDataModel.GeomUtility.GetLineBetween2Points(this.EndPoint, this.StartPoint);
            double yForThickness = 0;

            // Takes the line's elevation at StartPoint.X, lowers it by thickness and negates the
            // difference from StartPoint.Y; for example, StartPoint (0,10) and thickness 0.5 give
            // -0.5. When |b| is within DeltaInDoubleComparsion of zero, yForThickness stays 0 and
            // the result is -StartPoint.Y.
            if (Math.Abs(lineCoeff[1]) > CommonDataModel.Constants.DeltaInDoubleComparsion)
            {
                yForThickness = -(lineCoeff[0] / lineCoeff[1]) * this.StartPoint.X - (lineCoeff[2] / lineCoeff[1]) - thickness;
            }

            return (this.StartPoint.Y - yForThickness) * (-1);
        }

        #endregion
    }
}
