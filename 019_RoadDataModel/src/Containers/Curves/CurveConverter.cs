/*
 * Converts horizontal and vertical alignment elements between line, arc and spiral forms while
 * keeping their end points and start station. Each result gets cloned points, so it shares no
 * point objects with the source element. Conversions to arcs set the radius as a multiple of the
 * chord and let the curve class find the center and length. They then point the new points back at
 * the new arc.
 */
using System;

using RoadDataModel.Common;

using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Curves.Vertical;

using RoadDataModel.Curves.Common;

namespace RoadDataModel.Containers.Curves
{
    [Serializable()]
	public class CurveConverter
	{
		public static HorizontalLine ArcToLine(HorizontalArc curve)
        {
            HorizontalLine l = new HorizontalLine(curve.StartPoint.Clone(), curve.EndPoint.Clone(), curve.StartLength);
            return l;
        }

		public static HorizontalLine SpiralToLine(CommonSpiral curve)
        {
            HorizontalLine l = new HorizontalLine(curve.StartPoint.Clone(), curve.EndPoint.Clone(), curve.StartLength);
            return l;
        }

		public static HorizontalArc SpiralToArc(CommonSpiral spiral)
        {
            double r = GeomUtility.GetLength(spiral.EndPoint, spiral.StartPoint);
            // The chord is used as a diameter, so the arc is a half circle: a chord of 10 gives l
            // = 5π, about 15.71, and the center lands at the chord midpoint.
            double l = r / 2 * Math.PI;

            SpaceXYZ sp = GeomUtility.MovePoint(spiral.StartPoint, GeomUtility.SubXYZ(spiral.EndPoint, spiral.StartPoint), r / 2);

            HorizontalArc arc = new HorizontalArc(spiral.StartPoint.Clone(), spiral.EndPoint.Clone(), l, spiral.StartLength);
            arc.Center = sp;

            return arc;
        }

		public static HorizontalArc LineToArc(HorizontalLine line, CoordGeomCurve.CurveDirection direction)
        {
            double r = GeomUtility.GetLength(line.EndPoint, line.StartPoint);
            // The radius ends up at 2.5 times the chord, e.g. a chord of 4 gives r = 20 and Radius
            // 10, which passes the half-chord check in FindCenterPoints.
            r *= 5;
            // domyslnie tworzony jest lewy lk
            HorizontalArc arc = new HorizontalArc(line.StartPoint.Clone(), line.EndPoint.Clone(), 0, line.StartLength, direction);

            arc.Direction = CoordGeomCurve.CurveDirection.LEFT;
            arc.Radius = r / 2;
            // The two candidates lie on opposite sides of the chord; the first one is taken.
            SpaceXYZ[] centers = arc.FindCenterPoints();

            arc.Center = centers[0];
            // Length was passed as 0 to the constructor and is only derived here from the center,
            // so EndLength has to be recomputed after it.
            arc.Length = arc.CalculateLength();
            arc.EndLength = arc.Length + arc.StartLength;
            arc.StartPoint.HorizontalSegment = arc;
            arc.EndPoint.HorizontalSegment = arc;
            arc.Center.HorizontalSegment = arc;
            return arc;
        }

		public static VerticalLine ArcToLine(VerticalArc curve)
        {
            VerticalLine l = new VerticalLine(curve.StartPoint.Clone(),curve.EndPoint.Clone(),curve.StartLength);
            return l;
        }

		public static VerticalArc LineToArc(VerticalLine line, CoordGeomCurve.CurveDirection direction)
        {
            double r = GeomUtility.GetLength(line.EndPoint, line.StartPoint);
            // The radius becomes 5 times the chord; for a chord of 4 that is 20.
            r *= 10;

            // domyslnie tworzony jest lewy lk
            VerticalArc arc = new VerticalArc(line.StartPoint.Clone(), line.EndPoint.Clone(), 0, line.StartLength, direction);
            arc.Direction = CoordGeomCurve.CurveDirection.LEFT;

            arc.Radius = r / 2;
            SpaceXYZ[] centers = arc.FindCenterPoints();

            // Keeps the candidate with the smaller Y; on a tie the first one is used.
            if (centers[0].Y > centers[1].Y)
                arc.Center = centers[1];
            else
                arc.Center = centers[0];

            arc.Length = arc.CalculateLength();
            arc.EndLength = arc.Length + arc.StartLength;
            arc.StartPoint.VerticalSegment = arc;
            arc.EndPoint.VerticalSegment = arc;
            arc.Center.VerticalSegment = arc;
            arc.RecalculatePVIPnt();
            return arc;
        }
    }
}
