/*
 * Evaluates cubic Hermite curves for scalars, SpaceXYZ points and PointF points, and builds the
 * tangents they need. The scalar GetValue holds the Hermite basis, and the point overloads apply
 * it to each coordinate. The station-based GetValue overloads turn station/value pairs into PointF
 * points and take tangents from GetTangent. With only three pairs, they extrapolate a fourth point
 * with GetNext or GetPrevious, which rotate a chord by the turn between successive segments. Only
 * the Y of the PointF result is returned, so values pass through float precision.
 */
namespace RoadDataModel.Common
{
    using System;
    using System.Drawing;

	public abstract class Hermite
	{
		/// <summary>
		/// Percent 0 returns value1 and percent 1 returns value2. At percent 0.5 the bases are 0.5,
		/// 0.5, 0.125 and -0.125, so the result is (value1 + value2) / 2 + (tangent1 - tangent2) /
		/// 8. Percent outside 0..1 is not clamped and extrapolates the cubic.
		/// </summary>
		public static double GetValue(double percent, double value1, double value2, double tangent1, double tangent2)
		{
			double percent2 = percent * percent;
			double percent3 = percent2 * percent;

			double basis1 =  2.0 * percent3 - 3.0 * percent2 + 1.0;
			double basis2 = -2.0 * percent3 + 3.0 * percent2;
			double basis3 = percent3 - 2.0 * percent2 + percent;
			double basis4 = percent3 - percent2;

			double result = basis1 * value1 + basis2 * value2 + basis3 * tangent1 + basis4 * tangent2;
			return result;
		}

		/// <summary>
		/// A missing Z counts as zero in every input, so the result always carries a Z.
		/// </summary>
		public static SpaceXYZ GetValue(double percent, SpaceXYZ point1, SpaceXYZ point2, SpaceXYZ tangent1, SpaceXYZ tangent2)
		{
			double valuex = GetValue(percent, point1.X, point2.X, tangent1.X, tangent2.X);
			double valuey = GetValue(percent, point1.Y, point2.Y, tangent1.Y, tangent2.Y);
			double valuez = GetValue(percent, point1.Z ?? 0, point2.Z ?? 0, tangent1.Z ?? 0, tangent2.Z ?? 0);
			SpaceXYZ result = new SpaceXYZ(valuex, valuey, valuez);
			return result;
		}

		/// <summary>
		/// Each coordinate is computed in double and cast back to float.
		/// </summary>
		public static PointF GetValue(double percent, PointF point1, PointF point2, PointF tangent12, PointF tangent21)
		{
			double valuex = GetValue(percent, point1.X, point2.X, tangent12.X, tangent21.X);
			double valuey = GetValue(percent, point1.Y, point2.Y, tangent12.Y, tangent21.Y);
			PointF result = new PointF((float)valuex, (float)valuey);
			return result;
		}

		/// <summary>
		/// Kochanek-Bartels style tangent at value1 built from its neighbours. With tension,
		/// continuity and bias all zero it averages both differences, e.g. values 0, 1, 4 give 0.5
		/// * 1 + 0.5 * 3 = 2.
		/// </summary>
		public static double GetIncomingTangent(double tension, double continuity, double bias, double value0, double value1, double value2)
		{
			var value_1_0 = (1 - tension) * (1 - continuity) * (1 + bias) / 2 * (value1 - value0);
			var value_2_1 = (1 - tension) * (1 + continuity) * (1 - bias) / 2 * (value2 - value1);
			var result = value_1_0 + value_2_1;
			return result;
		}

		public static SpaceXYZ GetIncomingTangent(double tension, double continuity, double bias, SpaceXYZ point0, SpaceXYZ point1, SpaceXYZ point2)
		{
			var valuex = GetIncomingTangent(tension, continuity, bias, point0.X, point1.X, point2.X);
			var valuey = GetIncomingTangent(tension, continuity, bias, point0.Y, point1.Y, point2.Y);
			var valuez = GetIncomingTangent(tension, continuity, bias, point0.Z ?? 0, point1.Z ?? 0, point2.Z ?? 0);
			var result = new SpaceXYZ(valuex, valuey, valuez);
			return result;
		}

		public static PointF GetIncomingTangent(double tension, double continuity, double bias, PointF point0, PointF point1, PointF point2)
		{
			var valuex = GetIncomingTangent(tension, continuity, bias, point0.X, point1.X, point2.X);
			var valuey = GetIncomingTangent(tension, continuity, bias, point0.Y, point1.Y, point2.Y);
			var result = new PointF((float)valuex, (float)valuey);
			return result;
		}

		/// <summary>
		/// Differs from GetIncomingTangent only in the sign of continuity in each term, so with
		/// continuity zero both give the same tangent.
		/// </summary>
		public static double GetOutgoingTangent(double tension, double continuity, double bias, double value0, double value1, double value2)
		{
			var value_1_0 = (1 - tension) * (1 + continuity) * (1 + bias) / 2 * (value1 - value0);
			var value_2_1 = (1 - tension) * (1 - continuity) * (1 - bias) / 2 * (value2 - value1);
			var result = value_1_0 + value_2_1;
			return result;
		}

		public static SpaceXYZ GetOutgoingTangent(double tension, double continuity, double bias, SpaceXYZ point0, SpaceXYZ point1, SpaceXYZ point2)
		{
			var valuex = GetOutgoingTangent(tension, continuity, bias, point0.X, point1.X, point2.X);
			var valuey = GetOutgoingTangent(tension, continuity, bias, point0.Y, point1.Y, point2.Y);
			var valuez = GetOutgoingTangent(tension, continuity, bias, point0.Z ?? 0, point1.Z ?? 0, point2.Z ?? 0);
			var result = new SpaceXYZ(valuex, valuey, valuez);
			return result;
		}

		public static PointF GetOutgoingTangent(double tension, double continuity, double bias, PointF point0, PointF point1, PointF point2)
		{
			var valuex = GetOutgoingTangent(tension, continuity, bias, point0.X, point1.X, point2.X);
			var valuey = GetOutgoingTangent(tension, continuity, bias, point0.Y, point1.Y, point2.Y);
			var result = new PointF((float)valuex, (float)valuey);
			return result;
		}

		/// <summary>
		/// Central difference across the middle point scaled by 5/6 rather than halved; values 0
		/// and 6 give 5.
		/// </summary>
		public static double GetTangent(double value0, double value2)
		{
			var result = (value2 - value0) * 5 / 6;
			return result;
		}

		public static SpaceXYZ GetTangent(SpaceXYZ point0, SpaceXYZ point2)
		{
			var valuex = GetTangent(point0.X, point2.X);
			var valuey = GetTangent(point0.Y, point2.Y);
			var valuez = GetTangent(point0.Z ?? 0, point2.Z ?? 0);
			var result = new SpaceXYZ(valuex, valuey, valuez);
			return result;
		}

		public static PointF GetTangent(PointF point0, PointF point2)
		{
			var valuex = GetTangent(point0.X, point2.X);
			var valuey = GetTangent(point0.Y, point2.Y);
			var result = new PointF((float)valuex, (float)valuey);
			return result;
		}

		/// <summary>
		/// The chord point0→point2 is turned by the plan-angle and Z-axis-angle differences between
		/// segments point0→point1 and point1→point2, then added to point1. SubXYZ drops Z when
		/// either point lacks it, and the angle helpers then treat it as zero.
		/// </summary>
		public static SpaceXYZ GetNext(SpaceXYZ point0, SpaceXYZ point1, SpaceXYZ point2)
		{
			var a = GeomUtility.SubXYZ(point1, point0);
			var b = GeomUtility.SubXYZ(point2, point1);
			var p = GeomUtility.SubXYZ(point2, point0);
			var angleXY = GeomUtility.AngleXY(a, b);
			var angleLZ = GeomUtility.AngleLZ(a, b);
			var rotated = GeomUtility.RotateXYZ(p, angleXY, angleLZ, 0);
			var result = GeomUtility.AddXYZ(point1, rotated);
			return result;
		}

		/// <summary>
		/// The chord point0→point2 is rotated counterclockwise by the turn from the first segment
		/// to the second and added to point1. For (0,0), (1,0), (2,0) there is no turn, so the
		/// chord (2,0) gives (3,0).
		/// </summary>
		public static PointF GetNext(PointF point0, PointF point1, PointF point2)
		{
			var a = PointF.Subtract(point1, new SizeF(point0));
			var b = PointF.Subtract(point2, new SizeF(point1));
			var p = PointF.Subtract(point2, new SizeF(point0));

			var angleB = Math.Atan2(b.Y, b.X);
			var angleA = Math.Atan2(a.Y, a.X);
			var angleAB = angleB - angleA;
			var cosAB = Math.Cos(angleAB);
			var sinAB = Math.Sin(angleAB);

			var rotatedValuex = p.X * cosAB - p.Y * sinAB;
			var rotatedValuey = p.X * sinAB + p.Y * cosAB;

			var rotatedPoint = new PointF((float)rotatedValuex, (float)rotatedValuey);
			var result = PointF.Add(point1, new SizeF(rotatedPoint));
			return result;
		}

		/// <summary>
		/// Stations become X and values Y in float; only the extrapolated Y is returned.
		/// </summary>
		public static double GetNext(double station0, double value0, double station1, double value1, double station2, double value2)
		{
			var point0 = new PointF((float)station0, (float)value0);
			var point1 = new PointF((float)station1, (float)value1);
			var point2 = new PointF((float)station2, (float)value2);
			return GetNext(point0, point1, point2).Y;
		}

		/// <summary>
		/// Runs GetNext on the reversed points, giving a point before point0; (0,0), (1,0), (2,0)
		/// yield (-1,0).
		/// </summary>
		public static SpaceXYZ GetPrevious(SpaceXYZ point0, SpaceXYZ point1, SpaceXYZ point2)
		{
			var result = GetNext(point2, point1, point0);
			return result;
		}

		public static PointF GetPrevious(PointF point0, PointF point1, PointF point2)
		{
			var result = GetNext(point2, point1, point0);
			return result;
		}

		public static double GetPrevious(double station0, double value0, double station1, double value1, double station2, double value2)
		{
			var result = GetNext(station2, value2, station1, value1, station0, value0);
			return result;
		}

		/// <summary>
		/// Interpolates between the second and third pairs, while the outer pairs only set the
		/// tangents. Equal station1 and station2 make percent non-finite. For linear data 0..3 at
		/// stations 0..3, both tangent Ys are 5/3, so station 1.5 yields 1.5.
		/// </summary>
		public static double GetValue(double station, double station0, double value0, double station1, double value1, double station2, double value2, double station3, double value3)
		{
			var point0 = new PointF((float)station0, (float)value0);
			var point1 = new PointF((float)station1, (float)value1);
			var point2 = new PointF((float)station2, (float)value2);
			var point3 = new PointF((float)station3, (float)value3);

			var percent = (station - station1) / (station2 - station1);

			var tangent1 = GetTangent(point0, point2);
			var tangent2 = GetTangent(point1, point3);

			return GetValue(percent, point1, point2, tangent1, tangent2).Y;
		}

		public static double GetValue(double station, double station0, double value0, double station1, double value1, double station2, double value2)
		{
			var point0 = new PointF((float)station0, (float)value0);
			var point1 = new PointF((float)station1, (float)value1);
			var point2 = new PointF((float)station2, (float)value2);

			PointF point3;
			double percent;

			// After station1 the span is station1..station2, and the fourth point is extrapolated
			// past point2.
			if (station > station1)
			{
				point3 = GetNext(point0, point1, point2);
				percent = (station - station1) / (station2 - station1);
			}
			else
			{
				// At or before station1 the points shift one slot later and a new point0 is
				// extrapolated before the old first point, so the span is station0..station1. A
				// station equal to station1 gives percent 1 and returns value1.
				point3 = point2;
				point2 = point1;
				point1 = point0;
				point0 = GetPrevious(point1, point2, point3);
				percent = (station - station0) / (station1 - station0);
			}

			var tangent1 = GetTangent(point0, point2);
			var tangent2 = GetTangent(point1, point3);

			return GetValue(percent, point1, point2, tangent1, tangent2).Y;
		}
	}
}
