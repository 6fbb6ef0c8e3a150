/*
 * Models a straight segment of a horizontal alignment between StartPoint and EndPoint. Finding
 * points along it, extending it and trimming it all move a point along the StartPoint–EndPoint
 * vector. Length is then measured again from the end points, and the station at the moved end is
 * derived from the one that stays fixed.
 */
using System;
using Common = RoadDataModel.Curves.Common;
using CommonDataModel = RoadDataModel.Common;
using Strings = RoadDataModel.Resources.Strings;

namespace RoadDataModel.Curves.Horizontal
{
    [Serializable]
    public class HorizontalLine : Common.CoordGeomLine, Common.IElement, Common.IModifyable, IHorizontalElement, ICloneable
    {
        public HorizontalLine(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double length, double startLength)
            : base(startPoint, endPoint, length, startLength)
        {
        }

        public HorizontalLine(CommonDataModel.SpaceXYZ startPoint, CommonDataModel.SpaceXYZ endPoint, double startLength)
            : base(startPoint, endPoint, startLength)
        {
        }

        #region ICloneable Members

        public object Clone()
        {
            // The copy is built without passing Length, and Dir is the only other value copied.
            HorizontalLine hLine = new HorizontalLine(StartPoint.Clone(), EndPoint.Clone(), StartLength);

            hLine.Dir = Dir;

            return hLine;
        }

        #endregion

        public override string ToString()
        {
            return Strings.Texts.CU_LINE;
        }

        /// <summary>
        /// Returns StartPoint moved by length along the vector towards EndPoint, the straight
        /// counterpart of the arc's method of the same name.
        /// </summary>
        public CommonDataModel.SpaceXYZ GetCenterCoordinates(double length)
        {
            return CommonDataModel.GeomUtility.MovePoint(this.StartPoint,
                                                          CommonDataModel.GeomUtility.SubXYZ(this.EndPoint, this.StartPoint),
                                                          length);
        }

        public void Rotate(double angleRad, CommonDataModel.SpaceXYZ rotationPoint)
        {
            this.StartPoint = CommonDataModel.GeomUtility.RoatatePoint(this.StartPoint, rotationPoint, angleRad);
            this.EndPoint = CommonDataModel.GeomUtility.RoatatePoint(this.EndPoint, rotationPoint, angleRad);
        }

        #region Implementation of IElement

        public void Extend(double newLength, bool end)
        {
            if (end)
            {
                CommonDataModel.SpaceXYZ lineDir = CommonDataModel.GeomUtility.SubXYZ(EndPoint, StartPoint);
                // The end moves by the difference newLength - Length, so a smaller newLength pulls
                // it back toward the start. Example: Length 100 and newLength 120 move EndPoint 20
                // further, and EndLength becomes StartLength + 120.
                EndPoint = CommonDataModel.GeomUtility.MovePoint(EndPoint, lineDir, newLength - Length);
                // Length is measured again rather than copied from newLength, so it matches the
                // moved points.
                Length = CommonDataModel.GeomUtility.GetLength(StartPoint, EndPoint);
                EndLength = StartLength + Length;
                StartPoint.Length = StartLength;
                EndPoint.Length = EndLength;
            }
            else
            {
                // The vector points from end to start, so a positive difference moves StartPoint
                // away from EndPoint. EndLength stays fixed and StartLength is derived from it.
                CommonDataModel.SpaceXYZ lineDir = CommonDataModel.GeomUtility.SubXYZ(StartPoint, EndPoint);
                StartPoint = CommonDataModel.GeomUtility.MovePoint(StartPoint, lineDir, newLength - Length);
                Length = CommonDataModel.GeomUtility.GetLength(StartPoint, EndPoint);
                StartLength = EndLength - Length;
                StartPoint.Length = StartLength;
                EndPoint.Length = EndLength;
            }
        }

        /// <summary>
        /// These are the same moves as Extend, except that the station values stored on the two
        /// points are not refreshed.
        /// </summary>
        public void Trim(double newLength, bool end)
        {
            if (end)
            {
                CommonDataModel.SpaceXYZ lineDir = CommonDataModel.GeomUtility.SubXYZ(EndPoint, StartPoint);
                EndPoint = CommonDataModel.GeomUtility.MovePoint(EndPoint, lineDir, newLength - Length);
                Length = CommonDataModel.GeomUtility.GetLength(StartPoint, EndPoint);
                EndLength = StartLength + Length;
            }
            else
            {
                CommonDataModel.SpaceXYZ lineDir = CommonDataModel.GeomUtility.SubXYZ(StartPoint, EndPoint);
                StartPoint = CommonDataModel.GeomUtility.MovePoint(StartPoint, lineDir, newLength - Length);
                Length = CommonDataModel.GeomUtility.GetLength(StartPoint, EndPoint);
                StartLength = EndLength - Length;
            }
        }

        #endregion
    }
}
