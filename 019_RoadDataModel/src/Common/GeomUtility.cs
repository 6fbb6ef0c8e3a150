namespace RoadDataModel.Common
{
	using System;
	using System.Linq;

	using RoadDataModel.Exceptions;
	using RoadDataModel.Topography;

	/// <summary>
	/// Collection of geometrical utility
	/// </summary>
	public static class GeomUtility
	{
		/// <summary>
		/// Used for double comarpsion
		/// </summary>
		public static double Epsilon = Constants.DeltaInDoubleComparsion / 10.0;

		#region SpaceXYZ

		/// <summary>
		/// Get length beetwer two points
		/// </summary>
		/// <param name="p1">SpaceXYZ</param>
		/// <param name="p2">SpaceXYZ</param>
		/// <returns>Get length</returns>
		public static double GetLength(SpaceXYZ p1, SpaceXYZ p2)
		{
			// The rounded clones are never used below; the distance is taken from the unrounded
			// inputs, which stay unchanged.
			var tmpP1 = p1.Clone();
			var tmpP2 = p2.Clone();
			RoundPoint(tmpP1);
			RoundPoint(tmpP2);

			double x = p1.X - p2.X;
			double y = p1.Y - p2.Y;
			double z = 0.0;
			// Z counts only when both points carry it, so a point without Z gives a plan (XY)
			// distance.
			if (p1.Z.HasValue && p2.Z.HasValue)
			{
				z = p1.Z.Value - p2.Z.Value;
			}
			// Each square and the result are rounded to 6 places, so differences below about 0.001
			// vanish: a delta of 0.0005 squares to 0.00000025 and rounds to zero.
			return RoundValue(Math.Sqrt(RoundValue(x * x) + RoundValue(y * y) + RoundValue(z * z)));
		}

		/// <summary>
		/// Get length of vector
		/// </summary>
		/// <param name="vector">Vector defining length</param>
		/// <returns>Length of vector</returns>
		public static double GetLength(SpaceXYZ vector)
		{
			double x = vector.X;
			double y = vector.Y;
			double z = 0.0;
			if (vector.Z.HasValue)
			{
				z = vector.Z.Value;
			}
			return RoundValue(Math.Sqrt(RoundValue(x * x) + RoundValue(y * y) + RoundValue(z * z)));
		}

		/// <summary>
		/// Sub to SpaceXYZ
		/// </summary>
		/// <param name="pEnd">End point</param>
		/// <param name="pStart">Start point</param>
		/// <returns>Vector</returns>
		public static SpaceXYZ SubXYZ(SpaceXYZ pEnd, SpaceXYZ pStart)
		{
			// Cloning the end point keeps its type and extra data; when either Z is missing, the
			// result has no Z.
			var newSpaceXYZ = pEnd.Clone();
			newSpaceXYZ.X = pEnd.X - pStart.X;
			newSpaceXYZ.Y = pEnd.Y - pStart.Y;
			if (pEnd.Z.HasValue && pStart.Z.HasValue)
			{
				newSpaceXYZ.Z = pEnd.Z.Value - pStart.Z.Value;
			}
			else
			{
				newSpaceXYZ.Z = null;
			}

			// Components below Epsilon (0.0001, a tenth of DeltaInDoubleComparsion) are snapped to
			// zero so nearly axis-aligned vectors compare as exact.
			if (Math.Abs(newSpaceXYZ.X) < Epsilon)
			{
				newSpaceXYZ.X = 0.0;
			}

			if (Math.Abs(newSpaceXYZ.Y) < Epsilon)
			{
				newSpaceXYZ.Y = 0.0;
			}

			if (newSpaceXYZ.Z.HasValue)
			{
				if (Math.Abs(newSpaceXYZ.Z.Value) < Epsilon)
				{
					newSpaceXYZ.Z = 0.0;
				}
			}

			return newSpaceXYZ;
		}

		/// <summary>
		/// Multiply vector
		/// </summary>
		/// <param name="vector">Vector</param>
		/// <param name="ratio">Ratio</param>
		/// <returns>new SpaceXYZ</returns>
		public static SpaceXYZ MultiplyVector(SpaceXYZ vector, double ratio)
		{
			var newSpaceXYZ = vector.Clone();
			newSpaceXYZ.X = vector.X * ratio;
			newSpaceXYZ.Y = vector.Y * ratio;
			// Nullable arithmetic: a missing Z stays missing after scaling.
			newSpaceXYZ.Z = vector.Z * ratio;
			return newSpaceXYZ;
		}

		/// <summary>
		/// Add vector to point
		/// </summary>
		/// <param name="p1">SpaceXYZ</param>
		/// <param name="p2">SpaceXYZ</param>
		/// <returns>SpaceXYZ</returns>
		public static SpaceXYZ AddXYZ(SpaceXYZ p1, SpaceXYZ p2)
		{
			var newSpaceXYZ = p1.Clone();
			newSpaceXYZ.X = p1.X + p2.X;
			newSpaceXYZ.Y = p1.Y + p2.Y;
			// A missing Z on either operand gives a result without Z.
			newSpaceXYZ.Z = p1.Z + p2.Z;
			return newSpaceXYZ;
		}

		/// <summary>
		/// Add vector to point
		/// </summary>
		/// <param name="p1">SpaceXYZ</param>
		/// <param name="p2">SpaceXYZ</param>
		/// <returns>SpaceXYZ</returns>
		public static TopographyPoint AddXYZ(TopographyPoint p1, SpaceXYZ p2)
		{
			// Z follows nullable arithmetic, so a missing Z on either input leaves the new point's
			// Z null.
			var pointXY = new TopographyPoint { X = p1.X + p2.X, Y = p1.Y + p2.Y, Z = p1.Z + p2.Z };
			return pointXY;
		}

		/// <summary>
		/// Calculate point coordinated on direction
		/// </summary>
		/// <param name="point">Base vector</param>
		/// <param name="direction">Direction</param>
		/// <param name="length">Lenght in direction</param>
		/// <returns>new point</returns>
		public static SpaceXYZ MovePoint(SpaceXYZ point, SpaceXYZ direction, double length)
		{
			// A zero-length direction divides by zero and yields NaN or infinite coordinates.
			var line = GetLength(direction);
			var multiplied = MultiplyVector(direction, length / line);
			return AddXYZ(point, multiplied);
		}

		/// <summary>
		/// Creates or thogonal vectors to start point with defined length
		/// </summary>
		/// <param name="p1">SpaceXYZ</param>
		/// <param name="p2">SpaceXYZ</param>
		/// <returns>2 or thogonal vectors</returns>
		public static SpaceXYZ[] GetOrthogonalVectors(SpaceXYZ p1, SpaceXYZ p2)
		{
			// Both vectors are the difference rotated by plus and minus 90 degrees in XY; they
			// keep its length and carry no Z.
			SpaceXYZ[] vectors = new SpaceXYZ[2];
			var sub = SubXYZ(p2, p1);
			var vector1 = new SpaceXYZ();
			vector1.X = sub.Y; // коэффициенты ортогонального вектора
			vector1.Y = sub.X * -1;
			vectors[0] = vector1;

			var vector2 = new SpaceXYZ();
			vector2.X = sub.Y * -1;
			vector2.Y = sub.X; // коэффициенты ортогонального вектора
			vectors[1] = vector2;
			return vectors;
		}

		/// <summary>
		/// Get parameters of orthogonal line
		/// </summary>
		/// <param name="p1">SpaceXYZ</param>
		/// <param name="p2">SpaceXYZ</param>
		/// <param name="crossPoint">Cross point</param>
		/// <returns>double[] { a, b, c}, - параметры прямой ax + by + c = 0</returns>
		public static double[] GetOrthogonalLineParameters(SpaceXYZ p1, SpaceXYZ p2, SpaceXYZ crossPoint)
		{
			// The difference vector is used as the line normal, so the line is perpendicular to
			// p1-p2 and passes through crossPoint.
			double[] parameters = new double[3];
			var sub = SubXYZ(p2, p1);
			double a = sub.X;
			double b = sub.Y;
			double c = (-a) * crossPoint.X - b * crossPoint.Y;
			parameters[0] = a;
			parameters[1] = b;
			parameters[2] = c;

			return parameters;
		}

		/// <summary>
		/// Get line between two points
		/// </summary>
		/// <param name="p1">SpaceXYZ</param>
		/// <param name="p2">SpaceXYZ</param>
		/// <returns>Parameters</returns>
		public static double[] GetLineBetween2Points(SpaceXYZ p1, SpaceXYZ p2)
		{
			double[] parameters = new double[3];

			// Coefficients of ax + by + c = 0 through both points; equal points give all zeros.
			double a = (p1.Y - p2.Y);
			double b = (p2.X - p1.X);
			double c = (p1.X * (p2.Y - p1.Y) - p1.Y * (p2.X - p1.X));
			parameters[0] = a;
			parameters[1] = b;
			parameters[2] = c;

			return parameters;
		}

		/// <summary>
		/// Find the cross point of two lines
		/// </summary>
		/// <param name="line1Params">First line parameters</param>
		/// <param name="line2Params">Second line parameters</param>
		/// <returns>Cross point</returns>
		public static SpaceXYZ FindCrossPoint(double[] line1Params, double[] line2Params)
		{
			// Cramer's rule; parallel lines make d zero, so the result is infinite or NaN rather
			// than an exception.
			var d = (line1Params[0] * line2Params[1]) - (line2Params[0] * line1Params[1]);
			var dx = (-line1Params[2] * line2Params[1]) + (line2Params[2] * line1Params[1]);
			var dy = (-line1Params[0] * line2Params[2]) + (line2Params[0] * line1Params[2]);
			return new SpaceXYZ(x: dx / d, y: dy / d, z: 0.0);
		}

		/// <summary>
		/// Normalizes vector
		/// </summary>
		/// <param name="vector">Vector</param>
		/// <returns>Normalized vector</returns>
		public static SpaceXYZ NormalizeVector(SpaceXYZ vector)
		{
			// A zero vector divides by zero; a missing Z stays null.
			var length = GetLength(vector);
			var x = vector.X / length;
			var y = vector.Y / length;
			var z = vector.Z / length;
			return new SpaceXYZ(x, y, z);
		}

		/// <summary>
		/// Get y value for circle with crossPoint and raduis
		/// </summary>
		/// <param name="x">X tp evaluate for</param>
		/// <param name="circleCenter">Center of circle</param>
		/// <param name="radius">Circle radius</param>
		/// <returns>Y-values</returns>
		public static double[] GetYValueForCircle(double x, SpaceXYZ circleCenter, double radius)
		{
			double[] results = new double[2];
			// Substituting x into (x-cx)^2 + (y-cy)^2 = r^2 gives y^2 - 2cy*y + valTemp = 0,
			// solved below.
			var valTemp = Math.Pow(x, 2) - (2 * circleCenter.X * x) + Math.Pow(circleCenter.X, 2) +
						  Math.Pow(circleCenter.Y, 2) - Math.Pow(radius, 2);
			var discriminant = (4 * Math.Pow(circleCenter.Y, 2)) - (4 * valTemp);
			// A negative discriminant means x lies outside the circle's horizontal span.
			if (discriminant < 0)
			{
				throw new RoadOperationException("point doesn't belong to the curve");
			}

			var sqrtDiscriminant = Math.Sqrt(discriminant);
			// Lower root first: centre (0,0), r 5, x 3 gives -4 and 4.
			results[0] = ((2 * circleCenter.Y) - sqrtDiscriminant) / 2; // (x, y1)
			results[1] = ((2 * circleCenter.Y) + sqrtDiscriminant) / 2; // (x, y2)
			return results;
		}

		/// <summary>
		/// Rount values to 6 decimal places
		/// </summary>
		/// <param name="val">Value to round</param>
		/// <returns>Rounded value</returns>
		private static double RoundValue(double val)
		{
			return Math.Round(val, 6);
		}

		/// <summary>
		/// Get arc length between three points
		/// </summary>
		/// <param name="center">Center of an arck</param>
		/// <param name="startPoint">Start point</param>
		/// <param name="endPoint">End point</param>
		/// <returns>Arc</returns>
		public static double[] GetArcLength(SpaceXYZ center, SpaceXYZ startPoint, SpaceXYZ endPoint)
		{
			// округляем все точки до 6 знаков после запятой
			startPoint.X = RoundValue(startPoint.X);
			// These assignments change the caller's points in place.
			startPoint.Y = RoundValue(startPoint.Y);
			endPoint.X = RoundValue(endPoint.X);
			endPoint.Y = RoundValue(endPoint.Y);
			center.X = RoundValue(center.X);
			center.Y = RoundValue(center.Y);

			var startRad = SubXYZ(startPoint, center);
			var endRad = SubXYZ(endPoint, center);
			// Radius is measured from the end point, so an end point off the start point's circle
			// gives a length on that other radius.
			var fr = RoundValue(GetLength(endPoint, center));

			// вычиляем по полученному косинусу дугу в радианах
			double cosA = (RoundValue(startRad.X) * RoundValue(endRad.X)
							 + RoundValue(startRad.Y) * RoundValue(endRad.Y))
							 / (RoundValue(GetLength(startRad)) * RoundValue(GetLength(endRad)));

			double rad = 0.0;

			// косинус может незначительно выходить за предел 1, что выдает ArgumentException
			if (cosA >= 1.0)
			{
				rad = (0.0);
			}
			else if (cosA <= -1.0)
			{
				rad = RoundValue(Math.PI);
			}
			else
			{
				rad = RoundValue(Math.Acos(cosA));
			}

			// Only the first element is set; the second always stays zero.
			var val = new double[2];
			// Radius 10 with a quarter turn gives 10 * 1.570796 = 15.70796.
			val[0] = RoundValue(fr * rad);
			return val;
		}
		#endregion SpaceXYZ

		#region Line

		/// <summary>
		/// Get azymut of line from to poins
		/// </summary>
		/// <param name="firstPoint">Point from</param>
		/// <param name="seccondPoint">Point to/param>
		/// <returns>Azymur from 0 to 2 PI</returns>
		public static double GetAzymut(SpaceXYZ firstPoint, SpaceXYZ seccondPoint)
		{
			// The angle is measured from the +Y (north) unit vector.
			var lineVector = SubXYZ(seccondPoint, firstPoint);
			var northVector = firstPoint.Clone();
			northVector.Y += 1;
			var northVect = SubXYZ(northVector, firstPoint);
			var angle = GeomUtility.AngleBetweenVect(lineVector, northVect);
			// The cross product sign gives positive for lines east of north and negative west, so
			// the range is -PI to PI; due south gives PI and a zero vector gives zero.
			var mulitplier = Math.Sign(lineVector.X * northVect.Y - lineVector.Y * northVect.X);
			return mulitplier == 0 ? angle : angle * mulitplier;
		}

		/// <summary>
		/// Get oriented director angle between two vectors
		/// </summary>
		/// <param name="Vect1">First vector</param>
		/// <param name="Vect2">Second vector</param>
		/// <returns>Angle</returns>
		public static double OrientedAngleBetweenVect(SpaceXYZ Vect1, SpaceXYZ Vect2)
		{
			var angle = AngleBetweenVect(Vect1, Vect2);
			// The sign is zero for collinear vectors, so the unsigned angle is returned: 0 or
			// PI.
			var multiply = Math.Sign(Vect2.X * Vect1.Y - Vect2.Y * Vect1.X);
			return multiply == 0 ? angle : multiply * angle;
		}

		/// <summary>
		/// Get director angle between two vectors
		/// </summary>
		/// <param name="Vect1">First vector</param>
		/// <param name="Vect2">Second vector</param>
		/// <returns>Angle</returns>
		public static double AngleBetweenVect(SpaceXYZ Vect1, SpaceXYZ Vect2)
		{
			var vectorLength1 = GetLength(Vect1);
			var vectorLength2 = GetLength(Vect2);
			double cosA = 1;
			// A zero-length vector leaves cosA at 1, so the angle is 0 instead of a division by
			// zero.
			if (vectorLength1 * vectorLength2 > 0)
			{
				cosA = MultiplyScalar(Vect1, Vect2) / (vectorLength1 * vectorLength2);
			}

			double azymuth = 0.0;

			if (cosA >= 1.0)
			{
				azymuth = (0.0);
			}
			else if (cosA <= -1.0)
			{
				azymuth = RoundValue(Math.PI);
			}
			else
			{
				azymuth = RoundValue(Math.Acos(cosA));
			}

			return azymuth;
		}

		/// <summary>
		/// Multiplied vector
		/// </summary>
		/// <param name="Vect1">SpaceXYZ</param>
		/// <param name="Vect2">SpaceXYZ</param>
		/// <returns>Multiply scalar</returns>
		public static double MultiplyScalar(SpaceXYZ Vect1, SpaceXYZ Vect2)
		{
			// Z counts only when both vectors carry it; otherwise this is the plan dot product.
			if (Vect1.Z.HasValue && Vect2.Z.HasValue)
			{
				return Vect1.X * Vect2.X + Vect1.Y * Vect2.Y + Vect1.Z.Value * Vect2.Z.Value;
			}

			return Vect1.X * Vect2.X + Vect1.Y * Vect2.Y;
		}

		/// <summary>
		/// Rotates point in X, Y space
		/// </summary>
		/// <param name="pointToRotate">Point to rotate</param>
		/// <param name="basePoint">Base point</param>
		/// <param name="rotationAngleRad">Rotation angle in Rad</param>
		/// <returns>Rotated point</returns>
		public static SpaceXYZ RoatatePoint(SpaceXYZ pointToRotate, SpaceXYZ basePoint, double rotationAngleRad)
		{
			// трансформируем x' в x''
			double xx = (pointToRotate.X - basePoint.X) * Math.Cos(rotationAngleRad) + (pointToRotate.Y - basePoint.Y) * Math.Sin(rotationAngleRad);
			// и y' в y'
			double yy = -(pointToRotate.X - basePoint.X) * Math.Sin(rotationAngleRad) + (pointToRotate.Y - basePoint.Y) * Math.Cos(rotationAngleRad);
			// The passed point is changed in place and the same instance returned.
			pointToRotate.X = xx + basePoint.X; // и x'' в x
			pointToRotate.Y = yy + basePoint.Y; // и y'' в y
			return pointToRotate;
		}

		/// <summary>
		/// Rotates point in X, Y space
		/// </summary>
		/// <param name="pointToRotate">Point to rotate</param>
		/// <param name="basePoint">Base point</param>
		/// <param name="rotationAngleRad">Rotation angle in Rad</param>
		/// <returns>Rotated point</returns>
		public static TopographyPoint RoatatePoint(TopographyPoint pointToRotate, SpaceXYZ basePoint, double rotationAngleRad)
		{
			// трансформируем x' в x''
			double xx = (pointToRotate.X - basePoint.X) * Math.Cos(rotationAngleRad) + (pointToRotate.Y - basePoint.Y) * Math.Sin(rotationAngleRad);
			// и y' в y'
			double yy = -(pointToRotate.X - basePoint.X) * Math.Sin(rotationAngleRad) + (pointToRotate.Y - basePoint.Y) * Math.Cos(rotationAngleRad);
			// The passed point is changed in place and the same instance returned.
			pointToRotate.X = xx + basePoint.X; // и x'' в x
			pointToRotate.Y = yy + basePoint.Y; // и y'' в y
			return pointToRotate;
		}

		/// <summary>
		/// Rounds the point
		/// </summary>
		/// <param name="point">SpaceXYZ to round</param>
		public static void RoundPoint(SpaceXYZ point)
		{
			point.X = Math.Round(point.X, Constants.DoubleRoundValue);
			point.Y = Math.Round(point.Y, Constants.DoubleRoundValue);
			if (point.Z.HasValue)
			{
				point.Z = Math.Round(point.Z.Value, Constants.DoubleRoundValue);
			}
		}

		/// <summary>
		/// Radians to degree
		/// </summary>
		/// <param name="rad">Radians</param>
		/// <returns>Degree</returns>
		public static double RadToDegree(double rad)
		{
			// The constants are truncated, so conversions carry an error near 1e-8 per radian.
			return rad * Constants.RadiansToDegrees;
		}

		/// <summary>
		/// Degree to radians
		/// </summary>
		/// <param name="rad">Degree</param>
		/// <returns>Radians</returns>
		public static double DegreeToRad(double rad)
		{
			return rad * Constants.DegreesToRadians;
		}

		#endregion Line

		#region 3d Geometry

		/// <summary>
		/// Angle of XY plane
		/// </summary>
		/// <param name="vector">SpaceXYZ</param>
		/// <param name="other">SpaceXYZ</param>
		/// <returns>Angle of XY plane</returns>
		public static double AngleXY(SpaceXYZ vector, SpaceXYZ other)
		{
			double a = Math.Atan2(vector.Y, vector.X);
			double b = Math.Atan2(other.Y, other.X);
			// The difference is not wrapped and can range from -2PI to 2PI.
			double result = b - a;
			return result;
		}

		/// <summary>
		/// Angle of LZ plane
		/// </summary>
		/// <param name="vector">SpaceXYZ</param>
		/// <param name="other">SpaceXYZ</param>
		/// <returns>Angle of LZ plane</returns>
		public static double AngleLZ(SpaceXYZ vector, SpaceXYZ other)
		{
			double l1 = Math.Sqrt(vector.X * vector.X + vector.Y * vector.Y);
			double l2 = Math.Sqrt(other.X * other.X + other.Y * other.Y);
			// Measured from +Z: a horizontal vector gives PI/2; a missing Z counts as zero.
			double a = Math.Atan2(l1, vector.Z ?? 0);
			double b = Math.Atan2(l2, other.Z ?? 0);
			double result = b - a;
			return result;
		}

		/// <summary>
		/// Negate direction
		/// </summary>
		/// <param name="vector">Vector in direction</param>
		/// <returns>Negation of direction</returns>
		public static SpaceXYZ NegateXYZ(SpaceXYZ vector)
		{
			double x = -vector.X;
			double y = -vector.Y;
			// The result always carries a Z, zero when the input had none.
			return new SpaceXYZ(x, y, -(vector.Z ?? 0));
		}

		/// <summary>
		/// Rotate point
		/// </summary>
		/// <param name="vector">Point radius</param>
		/// <param name="angleXY">Angle of XY plane</param>
		/// <param name="angleLZ">Angle of LZ plane</param>
		/// <param name="angleXZ">Angle of XZ plane</param>
		/// <returns>Rotated point</returns>
		public static SpaceXYZ RotateXYZ(SpaceXYZ vector, double angleXY, double angleLZ, double angleXZ)
		{
			double sina_XY = Math.Sin(angleXY);
			double cosa_XY = Math.Cos(angleXY);
			double sina_LZ = Math.Sin(angleLZ);
			double cosa_LZ = Math.Cos(angleLZ);
			double sina_XZ = Math.Sin(angleXZ);
			double cosa_XZ = Math.Cos(angleXZ);
			// Composed rotation about Z by angleXY, then by angleLZ and angleXZ; the result always
			// carries a Z.
			double a11 = cosa_XY * cosa_LZ;
			double a21 = sina_XY * cosa_LZ;
			double a31 = -sina_LZ;
			double a12 = -sina_XY * cosa_XZ + cosa_XY * sina_LZ * sina_XZ;
			double a22 = cosa_XY * cosa_XZ + sina_XY * sina_LZ * sina_XZ;
			double a32 = cosa_LZ * sina_XZ;
			double a13 = sina_XY * sina_XZ + cosa_XY * sina_LZ * cosa_XZ;
			double a23 = -cosa_XY * sina_XZ + sina_XY * sina_LZ * cosa_XZ;
			double a33 = cosa_LZ * cosa_XZ;
			double mx = vector.X * a11 + vector.Y * a12 + (vector.Z ?? 0) * a13;
			double my = vector.X * a21 + vector.Y * a22 + (vector.Z ?? 0) * a23;
			double mz = vector.X * a31 + vector.Y * a32 + (vector.Z ?? 0) * a33;
			var result = new SpaceXYZ(mx, my, mz);
			return result;
		}
		#endregion 3d Geometry
	}
}
