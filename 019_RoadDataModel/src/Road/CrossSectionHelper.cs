#region

using System;
using RoadDataModel;

using RoadDataModel.Common;

#endregion

namespace RoadDataModel.Road
{
	public class CrossSectionHelper
	{
		#region static methods

		/// <summary>
		/// Получить вычисленные знаения элементов нового поперечного сечения для случая, когда новое поперечное сечение находится в районе уклона и 
		/// находится между двумя существующими поперечными сечениями, один из которых находится на кривой.
		/// </summary>
		/// <param name="precedingCs">Предыдущее поперечное сечение</param>
		/// <param name="followingCs">Следующее поперечное сечение</param>
		/// <param name="newCsSta">Пикетаж нового поперечника</param>
		public static void GetMiddleCrossectionValues(
			CrossSection precedingCs, CrossSection followingCs,
			double newCsSta,
			out double rightOffset, out double leftOffset, out double rightSlope, out double leftSlope, out double pglOffset)
		{
			// The distances are measured from the new station to each neighbour, so newCsSta must
			// lie strictly between precedingCs.Sta and followingCs.Sta. If it equals either
			// station, a distance is zero and its weight becomes infinite, so every output is NaN.
			double dist1 = followingCs.Sta - newCsSta;
			double dist2 = newCsSta - precedingCs.Sta;

			// Inverse-distance weights: the nearer section gets the larger weight. With two
			// sections this is the same as linear interpolation along the station. For example,
			// preceding Sta 100 with offset 4 and following Sta 110 with offset 6, at station 102:
			// dist1=8 and dist2=2, so k1=0.125 and k2=0.5. The result is (0.75+2)/0.625 = 4.4.
			double k1 = 1 / dist1;
			double k2 = 1 / dist2;

			// Each weight pairs with the section at the opposite distance. k1 comes from the
			// distance to the following section but multiplies its values, and dividing by k1+k2
			// normalises the weights to sum to 1.
			leftOffset = (k1 * followingCs.LeftOffset + k2 * precedingCs.LeftOffset) / (k1 + k2);
			rightOffset = (k1 * followingCs.RightOffset + k2 * precedingCs.RightOffset) / (k1 + k2);
			leftSlope = (k1 * followingCs.LeftSlope + k2 * precedingCs.LeftSlope) / (k1 + k2);
			rightSlope = (k1 * followingCs.RightSlope + k2 * precedingCs.RightSlope) / (k1 + k2);
			pglOffset = (k1 * followingCs.PglOffset + k2 * precedingCs.PglOffset) / (k1 + k2);
		}

		/// <summary>
		/// Searches the whole collection from index 0.
		/// </summary>
		public static int FindPrecedingAndFollowingCs(CrossSectionCollection collection, SpaceXYZ point, out CrossSection preceding, out CrossSection following)
		{
			return FindPrecedingAndFollowingCs(collection, point, 0, out preceding, out following);
		}

		/// <summary>
		/// Assumes the collection is ordered by ascending CenterPoint.Length. Returns the index of
		/// the following section. If the point matches a section within
		/// Constants.DeltaInDoubleComparsion, preceding and following are the same section. If the
		/// point lies before the first section, preceding is null and the result is 0. If it lies
		/// past the last section, or startIndex is beyond the end, both are null and the result is
		/// also 0. Callers must therefore check the outputs rather than the index.
		/// </summary>
		public static int FindPrecedingAndFollowingCs(
			CrossSectionCollection collection, SpaceXYZ point, int startIndex,
			out CrossSection preceding, out CrossSection following)
		{
			if (startIndex > collection.Count - 1)
			{
				preceding = null;
				following = null;
			}


			for (int i = startIndex; i < collection.Count; i++)
			{
				// The tolerance test comes before the less-than test, so a point within the delta
				// of a section takes that section rather than the interval after it.
				if (Math.Abs(point.Length - collection[i].CenterPoint.Length) < Constants.DeltaInDoubleComparsion)
				{
					preceding = collection[i];
					following = collection[i];
					return i;
				}

				if (point.Length < collection[i].CenterPoint.Length)
				{
					if (i == 0)
					{
						preceding = null;
					}
					else
					{
						preceding = collection[i - 1];
					}

					following = collection[i];
					return i;
				}
			}

			// Reached when no section lies at or beyond the point, including an empty collection.
			preceding = null;
			following = null;
			return 0;
		}

		/// <summary>
		/// Rotation cross section at a given angle relative to the vertical axis around the origin.
		/// Отрисовка поперечника.
		/// Поперечное сечение состоит из трех вершин, рассчитанных ранее для XZ плоскости.
		/// Если плоскость наклонена в продольном направлении, то предполагается, что она вертикальна на уровне измеряемого поперечника.
		/// </summary>
		/// <param name="centerPoint">Точка вращения, начало координат.</param>
		/// <param name="alignmentTangent">Касательный вектор, d0/ds, s- это длина дуги</param>
		/// <param name="leftWidth">Левая половина поперечника, L</param>
		/// <param name="leftSlope">Наклон левой половины поперечника, %</param>
		/// <param name="rightWidth">Правая половина поперечника, R</param>
		/// <param name="rightSlope">Наклон правой половины поперечника, %</param>
		/// <param name="rotatedLeftPoint">Левый край поперечника</param>
		/// <param name="rotatedRightPoint">Правый край поперечника</param>
		/// <param name="rotatedBottomPoint">Нижняя точка поперечника</param>
		public static void RotationCrossSection(
								  SpaceXYZ centerPoint, SpaceXYZ alignmentTangent,
								  double leftWidth, double leftSlope,
								  double rightWidth, double rightSlope,
								  double rotationAngleRad,
								  out SpaceXYZ rotatedLeftPoint, out SpaceXYZ rotatedRightPoint, out SpaceXYZ rotatedBottomPoint, out SpaceXYZ rotationRad)
		{
			// Outputs start as null, so any failed precondition leaves all four null.
			rotatedLeftPoint = null;
			rotatedRightPoint = null;
			rotatedBottomPoint = null;
			rotationRad = null;

			// The tangent's Z is nullable here. Without it no grade angle can be found, so nothing
			// is produced.
			if (centerPoint != null && alignmentTangent != null && alignmentTangent.Z != null)
			{
				// Section rotation angle (around Z axis)
				double rotationHorizontalRad = Math.Atan2(alignmentTangent.Y, alignmentTangent.X);

				// Сalculate rotation angle of the alignment                           
				double rotationVerticalRad = Math.Atan2((double)alignmentTangent.Z, Math.Sqrt((alignmentTangent.X * alignmentTangent.X) + (alignmentTangent.Y * alignmentTangent.Y)));

				// X is the heading plus a quarter turn plus the extra angle, so the section's
				// local Y axis is carried across the alignment. Y is the negated grade angle.
				// These two values feed the first and second Euler angles of Matrix3x3.
				rotationRad = new SpaceXYZ(rotationHorizontalRad + (Math.PI / 2) + rotationAngleRad, -rotationVerticalRad, 0);

				float[,] rm = Matrix3x3((float)rotationRad.X, (float)rotationRad.Y, 0);

				// The section is built in the local YZ plane (X = 0), with the left edge at +Y and
				// the right edge at -Y. A slope in percent becomes a height drop through ×0.01,
				// and a positive slope lowers the edge. For example, width 3.5 with a 2% slope
				// gives Z = -0.07.
				Point3Df rotatedLeftPointf = new Point3Df(0, (float)leftWidth, -(float)(leftWidth * leftSlope) * 0.01f);
				Point3Df rotatedRightPointf = new Point3Df(0, -(float)rightWidth, -(float)(rightWidth * rightSlope) * 0.01f);
				// A unit vector pointing straight down. After rotation it gives the section's
				// tilted downward direction, offset from the centre point.
				Point3Df rotatedBottomPointf = new Point3Df(0, 0, -1);

				Point3Df rLPf = Multiply(rotatedLeftPointf, rm);
				Point3Df rRPf = Multiply(rotatedRightPointf, rm);
				Point3Df rBPf = Multiply(rotatedBottomPointf, rm);

				if (rLPf != null && rRPf != null)
				{
					// The rotation is about the local origin, so the centre point is added back
					// only after multiplying.
					rotatedLeftPoint = new SpaceXYZ(rLPf.X + centerPoint.X, rLPf.Y + centerPoint.Y, rLPf.Z + centerPoint.Z);
					rotatedRightPoint = new SpaceXYZ(rRPf.X + centerPoint.X, rRPf.Y + centerPoint.Y, rRPf.Z + centerPoint.Z);
					rotatedBottomPoint = new SpaceXYZ(rBPf.X + centerPoint.X, rBPf.Y + centerPoint.Y, rBPf.Z + centerPoint.Z);

					GeomUtility.RoundPoint(rotatedLeftPoint);
					GeomUtility.RoundPoint(rotatedRightPoint);
					GeomUtility.RoundPoint(rotatedBottomPoint);
				}
			}
		}

		public static SpaceXYZ GetRotation(SpaceXYZ origin, SpaceXYZ normal, double skewAngle)
		{
			// RotationCrossSection adds π/2 to the heading, and passing -(skew+π/2) cancels that.
			// The returned X is therefore heading minus skew. The unit widths and zero slopes only
			// matter for the edge points, which are discarded.
			double rotationAngleRad = skewAngle + Math.PI / 2;

			SpaceXYZ rotatedLeftPoint;
			SpaceXYZ rotatedRightPoint;
			SpaceXYZ rotatedBottomPoint;
			SpaceXYZ rotation;
			RotationCrossSection(origin, normal, 1, 0, 1, 0, -rotationAngleRad, out rotatedLeftPoint, out rotatedRightPoint, out rotatedBottomPoint, out rotation);

			return rotation;
		}

		public static SpaceXYZ GetRotation(SpaceXYZ origin, SpaceXYZ normal)
		{
			SpaceXYZ rotation = GetRotation(origin, normal, 0);

			return rotation;
		}

		/// <summary>
		/// Rotation cross section at a given angle relative to the vertical axis around the origin.
		/// Отрисовка поперечника.
		/// Поперечное сечение состоит из трех вершин, рассчитанных ранее для XZ плоскости.
		/// Если плоскость наклонена в продольном направлении, то предполагается, что она вертикальна на уровне измеряемого поперечника.
		/// </summary>
		/// <param name="centerPoint">Точка вращения, начало координат.</param>
		/// <param name="w1">Левая половина поперечника, Left half of the section [meters]</param>
		/// <param name="s1">Наклон левой половины поперечника, Slant of the left half of the transverse [%]</param>
		/// <param name="w2">Правая половина поперечника, Right half of the section [meters]</param>
		/// <param name="s2">Наклон правой половины поперечника, Slant of the right half of the transverse [%]</param>
		/// <param name="rotationAngleRad">Skew angle [radiens]</param>
		/// <param name="horizontalLineParameters"> Parameters of approximating line in the XY plane [0.7071; -0.7071; -6.525e-17]</param>
		/// <param name="verticalLineParameters">Parameters of approximating line in the XZ plane [0.104632555313151; - 5.47748200950228e-17; - 0.994511943318772]</param>
		/// <param name="rotatedLeftPoint">Левый край поперечника</param>
		/// <param name="rotatedRightPoint">Правый край поперечника</param>
		/// <param name="rotatedBottomPoint">Нижняя точка поперечника</param>
		public static void RotationCrossSection(
								  SpaceXYZ centerPoint,
								  double w1, double s1,
								  double w2, double s2,
								  double rotationAngleRad,
								  double[] horizontalLineParameters,
								  double[] verticalLineParameters,
								  out SpaceXYZ rotatedLeftPoint, out SpaceXYZ rotatedRightPoint, out SpaceXYZ rotatedBottomPoint, out SpaceXYZ rotationRad)
		{
			rotatedLeftPoint = null;
			rotatedRightPoint = null;
			rotatedBottomPoint = null;
			rotationRad = null;

			// The fitted-line arrays give the angles here in place of a tangent vector.
			if (centerPoint != null &&
				horizontalLineParameters != null &&
				horizontalLineParameters.Length > 0 &&
				verticalLineParameters != null &&
				verticalLineParameters.Length > 0)
			{
				// Section rotation angle (around Z axis)
				float rotationHorizontalRad = GetRotationAngleRadFromPlaneLineXY(horizontalLineParameters) ?? 0f;

				// Сalculate rotation angle of the alignment                           
				float rotationVerticalRad = GetRotationAngleRadFromPlaneLineXY(verticalLineParameters) ?? 0f;

				// Unlike the tangent overload, no quarter turn is added, so the line-derived angle
				// must already point across the alignment.
				rotationRad = new SpaceXYZ(rotationHorizontalRad + rotationAngleRad, -rotationVerticalRad, 0);

				float[,] rm = Matrix3x3((float)rotationRad.X, (float)rotationRad.Y, 0);

				// As in the tangent overload, a positive slope lowers the edge.
				Point3Df rotatedLeftPointf = new Point3Df(0, (float)w1, -(float)(w1 * s1) * 0.01f);
				Point3Df rotatedRightPointf = new Point3Df(0, -(float)w2, -(float)(w2 * s2) * 0.01f);
				Point3Df rotatedBottomPointf = new Point3Df(0, 0, -1);

				Point3Df rLPf = Multiply(rotatedLeftPointf, rm);
				Point3Df rRPf = Multiply(rotatedRightPointf, rm);
				Point3Df rBPf = Multiply(rotatedBottomPointf, rm);

				if (rLPf != null && rRPf != null)
				{
					rotatedLeftPoint = new SpaceXYZ(rLPf.X + centerPoint.X, rLPf.Y + centerPoint.Y, rLPf.Z + centerPoint.Z);
					rotatedRightPoint = new SpaceXYZ(rRPf.X + centerPoint.X, rRPf.Y + centerPoint.Y, rRPf.Z + centerPoint.Z);
					rotatedBottomPoint = new SpaceXYZ(rBPf.X + centerPoint.X, rBPf.Y + centerPoint.Y, rBPf.Z + centerPoint.Z);

					GeomUtility.RoundPoint(rotatedLeftPoint);
					GeomUtility.RoundPoint(rotatedRightPoint);
					GeomUtility.RoundPoint(rotatedBottomPoint);
				}
			}
		}

		/// <summary>
		/// Rotation cross section at a given angle relative to the vertical axis are projected on the XY plane around the origin.
		/// Отрисовка поперечника.
		/// Поперечное сечение состоит из трех вершин, рассчитанных ранее для XZ плоскости.
		/// Если плоскость наклонена в продольном направлении, то предполагается, что она вертикальна на уровне измеряемого поперечника.
		/// </summary>
		/// <param name="centerPoint">Точка вращения, начало координат.</param>
		/// <param name="w1">Левая половина поперечника, Left half of the section [meters]</param>
		/// <param name="s1">Наклон левой половины поперечника, Slant of the left half of the transverse [%]</param>
		/// <param name="w2">Правая половина поперечника, Right half of the section [meters]</param>
		/// <param name="s2">Наклон правой половины поперечника, Slant of the right half of the transverse [%]</param>
		/// <param name="rotationAngleRad">Skew angle [radiens]</param>
		/// <param name="horizontalLineParameters"> Parameters of approximating line in the XY plane [0.7071; -0.7071; -6.525e-17]</param>
		/// <param name="verticalLineParameters">Parameters of approximating line in the XZ plane [0.104632555313151; - 5.47748200950228e-17; - 0.994511943318772]</param>
		/// <param name="rotatedLeftPoint">Левый край поперечника</param>
		/// <param name="rotatedRightPoint">Правый край поперечника</param>
		public static void RotationCrossSection(
								  SpaceXYZ centerPoint,
								  double w1, double s1,
								  double w2, double s2,
								  double rotationAngleRad,
								  double[] horizontalLineParameters,
								  double[] verticalLineParameters,
								  out SpaceXYZ rotatedLeftPoint, out SpaceXYZ rotatedRightPoint)
		{
			rotatedLeftPoint = null;
			rotatedRightPoint = null;

			if (centerPoint != null &&
				horizontalLineParameters != null &&
				horizontalLineParameters.Length > 0 &&
				verticalLineParameters != null &&
				verticalLineParameters.Length > 0)
			{
				// Section rotation angle (around Z axis)
				float? rotationHorizontalRad = GetRotationAngleRadFromPlaneLineXY(horizontalLineParameters);

				// Сalculate rotation angle of the alignment                           
				float? rotationVerticalRad = GetRotationAngleRadFromPlaneLineXY(verticalLineParameters);

				if (rotationHorizontalRad != null && rotationVerticalRad != null)
				{
					// The extra angle goes in as the third Euler angle, applied first about local
					// Z, rather than being added to the heading.
					float[,] rm = Matrix3x3((float)rotationHorizontalRad, (float)rotationVerticalRad, (float)rotationAngleRad);

					Point3Df rotatedLeftPointf = new Point3Df(0, (float)w1, (float)(w1 * s1) * 0.01f);
					Point3Df rotatedRightPointf = new Point3Df(0, -(float)w2, (float)(w2 * s2) * 0.01f);

					Point3Df rLPf = Multiply(rotatedLeftPointf, rm);
					Point3Df rRPf = Multiply(rotatedRightPointf, rm);

					if (rLPf != null && rRPf != null)
					{
						rotatedLeftPoint = new SpaceXYZ(rLPf.X + centerPoint.X, rLPf.Y + centerPoint.Y, rLPf.Z + centerPoint.Z);
						rotatedRightPoint = new SpaceXYZ(rRPf.X + centerPoint.X, rRPf.Y + centerPoint.Y, rRPf.Z + centerPoint.Z);

						GeomUtility.RoundPoint(rotatedLeftPoint);
						GeomUtility.RoundPoint(rotatedRightPoint);
					}
				}
			}
		}

		/// <summary>
		/// Featured according to the given coordinates of track points of the section on the given plane line equations
		/// </summary>
		/// <param name="centerPoint">point to rotate around</param>
		/// <param name="leftPoint">left the edge of the mounting plane</param>
		/// <param name="rightPoint">right the edge of the mounting plane</param>
		/// <param name="rotationAngleRad">Skew angle [radiens]</param>
		/// <param name="horizontalLineParameters"> Parameters of approximating line in the XY plane [0.7071; -0.7071; -6.525e-17]</param>
		/// <param name="verticalLineParameters">Parameters of approximating line in the XZ plane [0.104632555313151; - 5.47748200950228e-17; - 0.994511943318772]</param>
		/// <param name="rotatedLeftPoint">Left the edge of the mounting plane</param>
		/// <param name="rotatedRightPoint">Right the edge of the mounting plane</param>
		/// <param name="rotatedBottomPoint">The lowest point of the cross section</param>
		public static void RotationCrossSection(
								  SpaceXYZ centerPoint,
								  SpaceXYZ leftPoint, SpaceXYZ rightPoint,
								  double rotationAngleRad,
								  double[] horizontalLineParameters,
								  double[] verticalLineParameters,
								  out SpaceXYZ rotatedLeftPoint, out SpaceXYZ rotatedRightPoint, out SpaceXYZ rotatedBottomPoint)
		{
			rotatedLeftPoint = null;
			rotatedRightPoint = null;
			rotatedBottomPoint = null;

			if (centerPoint != null &&  leftPoint!=null && rightPoint!=null &&
				horizontalLineParameters != null &&
				horizontalLineParameters.Length > 0 &&
				verticalLineParameters != null &&
				verticalLineParameters.Length > 0)
			{
				// Section rotation angle (around Z axis)
				float? rotationHorizontalRad = GetRotationAngleRadFromPlaneLineXY(horizontalLineParameters);

				// Сalculate rotation angle of the alignment                           
				float? rotationVerticalRad = GetRotationAngleRadFromPlaneLineXY(verticalLineParameters);

				if (rotationHorizontalRad != null && rotationVerticalRad != null)
				{
					// The skewed matrix is used because the input edge points are already
					// positioned in world axes and not in the local section plane.
					float[,] rm = Matrix3x3Skewed((float)rotationHorizontalRad, (float)rotationVerticalRad, (float)rotationAngleRad);

					// Edges are shifted so that the centre point is the origin, rotated, then
					// shifted back.
					Point3Df rotatedLeftPointf = new Point3Df((float)(leftPoint.X-centerPoint.X), (float)(leftPoint.Y - centerPoint.Y), (float)(leftPoint.Z-centerPoint.Z));
					Point3Df rotatedRightPointf = new Point3Df((float)(rightPoint.X-centerPoint.X), (float)(rightPoint.Y - centerPoint.Y), (float)(rightPoint.Z-centerPoint.Z));
					Point3Df rotatedBottomPointf = new Point3Df(0f, 0, -1);

					Point3Df rLPf = Multiply(rotatedLeftPointf, rm);
					Point3Df rRPf = Multiply(rotatedRightPointf, rm);
					Point3Df rBPf = Multiply(rotatedBottomPointf, rm);

					if (rLPf != null && rRPf != null)
					{
						rotatedLeftPoint = new SpaceXYZ(rLPf.X + centerPoint.X, rLPf.Y + centerPoint.Y, rLPf.Z + centerPoint.Z);
						rotatedRightPoint = new SpaceXYZ(rRPf.X + centerPoint.X, rRPf.Y + centerPoint.Y, rRPf.Z + centerPoint.Z);
						rotatedBottomPoint = new SpaceXYZ(rBPf.X + centerPoint.X, rBPf.Y + centerPoint.Y, rBPf.Z + centerPoint.Z);
					}
				}
			}
		}

		/// <summary>
		/// Featured according to the given coordinates of track points of the section on the given plane line equations
		/// </summary>
		/// <param name="centerPoint">point to rotate around</param>
		/// <param name="leftPoint">left the edge of the mounting plane</param>
		/// <param name="rightPoint">right the edge of the mounting plane</param>
		/// <param name="rotationAngleRad">Skew angle [radiens]</param>
		/// <param name="horizontalLineParameters"> Parameters of approximating line in the XY plane [0.7071; -0.7071; -6.525e-17]</param>
		/// <param name="verticalLineParameters">Parameters of approximating line in the XZ plane [0.104632555313151; - 5.47748200950228e-17; - 0.994511943318772]</param>
		/// <param name="rotatedLeftPoint">Left the edge of the mounting plane</param>
		/// <param name="rotatedRightPoint">Right the edge of the mounting plane</param>
		/// <param name="rotatedBottomPoint">The lowest point of the cross section</param>
		/// <param name="rotation">rotation of the section as euler angles</param>
		public static void RotationCrossSection(
								  SpaceXYZ centerPoint,
								  SpaceXYZ leftPoint, SpaceXYZ rightPoint,
								  double rotationAngleRad,
								  double[] horizontalLineParameters,
								  double[] verticalLineParameters,
								  out SpaceXYZ rotatedLeftPoint, out SpaceXYZ rotatedRightPoint, out SpaceXYZ rotatedBottomPoint, out SpaceXYZ rotation)
		{
			rotatedLeftPoint = null;
			rotatedRightPoint = null;
			rotatedBottomPoint = null;
			rotation = null;

			if (centerPoint != null && leftPoint != null && rightPoint != null &&
				horizontalLineParameters != null &&
				horizontalLineParameters.Length > 0 &&
				verticalLineParameters != null &&
				verticalLineParameters.Length > 0)
			{
				// Section rotation angle (around Z axis)
				float? rotationHorizontalRad = GetRotationAngleRadFromPlaneLineXY(horizontalLineParameters);

				// Сalculate rotation angle of the alignment
				float? rotationVerticalRad = GetRotationAngleRadFromPlaneLineXY(verticalLineParameters);

				if (rotationHorizontalRad != null && rotationVerticalRad != null)
				{
					// The Euler angles are returned exactly as fed to the matrix, with the grade
					// angle not negated here.
					rotation = new SpaceXYZ((double)rotationHorizontalRad, (double)rotationVerticalRad, rotationAngleRad);

					float[,] rm = Matrix3x3Skewed((float)rotationHorizontalRad, (float)rotationVerticalRad, (float)rotationAngleRad);

					Point3Df rotatedLeftPointf = new Point3Df((float)(leftPoint.X - centerPoint.X), (float)(leftPoint.Y - centerPoint.Y), (float)(leftPoint.Z - centerPoint.Z));
					Point3Df rotatedRightPointf = new Point3Df((float)(rightPoint.X - centerPoint.X), (float)(rightPoint.Y - centerPoint.Y), (float)(rightPoint.Z - centerPoint.Z));
					Point3Df rotatedBottomPointf = new Point3Df(0f, 0, -1);

					Point3Df rLPf = Multiply(rotatedLeftPointf, rm);
					Point3Df rRPf = Multiply(rotatedRightPointf, rm);
					Point3Df rBPf = Multiply(rotatedBottomPointf, rm);

					if (rLPf != null && rRPf != null)
					{
						rotatedLeftPoint = new SpaceXYZ(rLPf.X + centerPoint.X, rLPf.Y + centerPoint.Y, rLPf.Z + centerPoint.Z);
						rotatedRightPoint = new SpaceXYZ(rRPf.X + centerPoint.X, rRPf.Y + centerPoint.Y, rRPf.Z + centerPoint.Z);
						rotatedBottomPoint = new SpaceXYZ(rBPf.X + centerPoint.X, rBPf.Y + centerPoint.Y, rBPf.Z + centerPoint.Z);
					}
				}
			}
		}

		/// <summary>
		/// ZYZ Euler rotation Rz(x)·Ry(y)·Rz(z), stored as m[row, column]. Applied to a column
		/// vector, the third angle rotates first and the first angle rotates last.
		/// </summary>
		private static float[,] Matrix3x3(float rotationX, float rotationY, float rotationZ)
		{
			float sinx = (float)Math.Sin(rotationX);
			float cosx = (float)Math.Cos(rotationX);

			float siny = (float)Math.Sin(rotationY);
			float cosy = (float)Math.Cos(rotationY);

			float sinz = (float)Math.Sin(rotationZ);
			float cosz = (float)Math.Cos(rotationZ);

			float[,] m = new float[3, 3];

			m[0, 0] = cosx * cosy * cosz - sinx * sinz;
			m[1, 0] = sinx * cosy * cosz + cosx * sinz;
			m[2, 0] = -siny * cosz;

			m[0, 1] = -cosx * cosy * sinz - sinx * cosz;
			m[1, 1] = -sinx * cosy * sinz + cosx * cosz;
			m[2, 1] = siny * sinz;

			m[0, 2] = cosx * siny;
			m[1, 2] = sinx * siny;
			m[2, 2] = cosy;

			return m;
		}

		/// <summary>
		/// Retrieves the angle of rotation around the Z axis based on direction vectors approximating straight. XY plane
		/// </summary>
		/// <param name="lineParameters"></param>
		/// <returns></returns>
		private static float? GetRotationAngleRadFromPlaneLineXY(double[] lineParameters)
		{
			// Reads two entries, so the array needs at least two elements even though the guard
			// checks only for a non-empty array.
			if (lineParameters != null && lineParameters.Length > 0)
			{
				float lineParameterX = (float)lineParameters[0];
				float lineParameterY = (float)lineParameters[1];
				// The angle is atan2(a, -b) of the line's first two coefficients. For example,
				// [0.7071, -0.7071] gives atan2(0.7071, 0.7071) = π/4.
				float rotationAngleRad = (float)Math.Atan2(lineParameterX, -lineParameterY);
				return rotationAngleRad;
			}

			return null;
		}

		private static Point3Df Multiply(Point3Df point, Point3Df point0, float[,] m)
		{
			if (point0 != null &&
				point != null &&
				m != null &&
				m.Length != 9)
			{
				Point3Df p = new Point3Df(point.X - point0.X, point.Y - point0.Y, point.Z - point0.Z);

				Point3Df rotatedPoint = new Point3Df();

				rotatedPoint.X = (p.X * m[0, 0]) + (p.Y * m[1, 0]) + (p.Z * m[2, 0]);
				rotatedPoint.Y = (p.X * m[1, 0]) + (p.Y * m[1, 1]) + (p.Z * m[1, 2]);
				rotatedPoint.Z = (p.X * m[2, 0]) + (p.Y * m[2, 1]) + (p.Z * m[2, 2]);

				rotatedPoint.X += point0.X;
				rotatedPoint.Y += point0.Y;
				rotatedPoint.Z += point0.Z;

				return rotatedPoint;
			}

			return null;
		}

		/// <summary>
		/// Row-by-column product m·p. Length 9 is the element count of a 3×3 array. Any other
		/// shape, or a null point or matrix, gives null.
		/// </summary>
		private static Point3Df Multiply(Point3Df point, float[,] m)
		{
			if (point != null &&
				m != null &&
				m.Length == 9)
			{
				Point3Df rotatedPoint = new Point3Df();

				rotatedPoint.X = (point.X * m[0, 0]) + (point.Y * m[0, 1]) + (point.Z * m[0, 2]);
				rotatedPoint.Y = (point.X * m[1, 0]) + (point.Y * m[1, 1]) + (point.Z * m[1, 2]);
				rotatedPoint.Z = (point.X * m[2, 0]) + (point.Y * m[2, 1]) + (point.Z * m[2, 2]);

				return rotatedPoint;
			}

			return null;
		}

		/// <summary>
		/// The ZYZ matrix pre-multiplied by a rotation through the first angle about Z. Its third
		/// column matches Matrix3x3.
		/// </summary>
		private static float[,] Matrix3x3Skewed(float rotationX, float rotationY, float rotationZ)
		{
			float sinx = (float)Math.Sin(rotationX);
			float cosx = (float)Math.Cos(rotationX);

			float siny = (float)Math.Sin(rotationY);
			float cosy = (float)Math.Cos(rotationY);

			float sinz = (float)Math.Sin(rotationZ);
			float cosz = (float)Math.Cos(rotationZ);

			float[,] m = new float[3, 3];

			m[0, 0] = cosx * (cosx * cosy * cosz - sinx * sinz) + sinx * (cosx * cosy * sinz + sinx * cosz);
			m[1, 0] = cosx * (sinx * cosy * cosz + cosx * sinz) + sinx * (sinx * cosy * sinz - cosx * cosz);
			m[2, 0] = -cosx * siny * cosz - siny * sinz * sinx;

			m[0, 1] = sinx * (cosx * cosy * cosz - sinx * sinz) - cosx * (cosx * cosy * sinz + sinx * cosz);
			m[1, 1] = sinx * (sinx * cosy * cosz + cosx * sinz) + cosx * (-sinx * cosy * sinz + cosx * cosz);
			m[2, 1] = -siny * cosz * sinx + siny * sinz * cosx;

			m[0, 2] = cosx * siny;
			m[1, 2] = sinx * siny;
			m[2, 2] = cosy;

			return m;
		}

		/// <summary>
		/// Rz(x)·Ry(y)·Rx(z), the yaw-pitch-roll order with the first argument as yaw.
		/// </summary>
		private static float[,] MatrixTranspose(float rotationX, float rotationY, float rotationZ)
		{
			float sinx = (float)Math.Sin(rotationX);
			float cosx = (float)Math.Cos(rotationX);

			float siny = (float)Math.Sin(rotationY);
			float cosy = (float)Math.Cos(rotationY);

			float sinz = (float)Math.Sin(rotationZ);
			float cosz = (float)Math.Cos(rotationZ);

			float[,] m = new float[3, 3];

			m[0, 0] = cosx * cosy;
			m[1, 0] = sinx * cosy;
			m[2, 0] = -siny;

			m[0, 1] = -sinx * cosz + cosx * siny * sinz;
			m[1, 1] = cosx * cosz + sinx * siny * sinz;
			m[2, 1] = cosy * sinz;

			m[0, 2] = sinx * sinz + cosx * siny * cosz;
			m[1, 2] = -cosx * sinz + sinx * siny * cosz;
			m[2, 2] = cosy * cosz;

			return m;
		}

		/// <summary>
		/// Rz(z)·Ry(y)·Rx(x): the same pattern as MatrixTranspose with the X and Z arguments
		/// swapped.
		/// </summary>
		private static float[,] Matrix3x3Transponse(float rotationX, float rotationY, float rotationZ)
		{
			float sinx = (float)Math.Sin(rotationX);
			float cosx = (float)Math.Cos(rotationX);

			float siny = (float)Math.Sin(rotationY);
			float cosy = (float)Math.Cos(rotationY);

			float sinz = (float)Math.Sin(rotationZ);
			float cosz = (float)Math.Cos(rotationZ);

			float[,] m = new float[3, 3];

			m[0, 0] = cosz * cosy;
			m[1, 0] = cosy * sinz;
			m[2, 0] = -siny;

			m[0, 1] = sinx * siny * cosz - cosx * sinz;
			m[1, 1] = cosx * cosz + sinx * siny * sinz;
			m[2, 1] = sinx * cosy;

			m[0, 2] = cosx * siny * cosz + sinx * sinz;
			m[1, 2] = cosx * siny * sinz - sinx * cosz;
			m[2, 2] = cosx * cosy;

			return m;
		}

		/// <summary>
		/// Double-precision counterpart of Matrix3x3 with identical terms.
		/// </summary>
		private static double[,] RotationMatrix3(double rotationX, double rotationY, double rotationZ)
		{
			double sinx = Math.Sin(rotationX);
			double cosx = Math.Cos(rotationX);

			double siny = Math.Sin(rotationY);
			double cosy = Math.Cos(rotationY);

			double sinz = Math.Sin(rotationZ);
			double cosz = Math.Cos(rotationZ);

			double[,] m = new double[3, 3];

			m[0, 0] = cosx * cosy * cosz - sinx * sinz;
			m[1, 0] = sinx * cosy * cosz + cosx * sinz;
			m[2, 0] = -siny * cosz;

			m[0, 1] = -cosx * cosy * sinz - sinx * cosz;
			m[1, 1] = -sinx * cosy * sinz + cosx * cosz;
			m[2, 1] = siny * sinz;

			m[0, 2] = cosx * siny;
			m[1, 2] = sinx * siny;
			m[2, 2] = cosy;

			return m;
		}

		/// <summary>
		/// A null Z counts as 0.
		/// </summary>
		private static SpaceXYZ Multiply(SpaceXYZ point, double[,] m)
		{
			if (point != null &&
				m != null &&
				m.Length == 9)
			{
				SpaceXYZ rotatedPoint = new SpaceXYZ();
				rotatedPoint.X = (point.X * m[0, 0]) + (point.Y * m[0, 1] + (point.Z ?? 0) * m[0, 2]);
				rotatedPoint.Y = (point.X * m[1, 0]) + (point.Y * m[1, 1] + (point.Z ?? 0) * m[1, 2]);
				rotatedPoint.Z = (point.X * m[2, 0]) + (point.Y * m[2, 1] + (point.Z ?? 0) * m[2, 2]);

				return rotatedPoint;
			}

			return null;
		}


		public static Point3Df Rotate(Point3Df point, Point3Df rotation)
		{
			float[,] matrix = Matrix3x3(rotation.X, rotation.Y, rotation.Z);

			Point3Df rotatedPoint = Multiply(point, matrix);

			return rotatedPoint;
		}

		/// <summary>
		/// For a rotation matrix the transpose equals the inverse, so RotateBack undoes Rotate up
		/// to float rounding.
		/// </summary>
		private static float[,] GetTransponseMatrix(float[,] matrix)
		{
			int imax = matrix.GetLength(0);
			int jmax = matrix.GetLength(1);

			float[,] m = new float[jmax, imax];

			for (int i = 0; i < imax; i++)
			{
				for (int j = 0; j < jmax; j++)
				{
					m[j, i] = matrix[i, j];
				}
			}

			return m;
		}

		/// <summary>
		/// Work is done in float, so large world coordinates lose precision before rounding.
		/// </summary>
		public static SpaceXYZ Rotate(SpaceXYZ point, SpaceXYZ rotation)
		{
			Point3Df p = new Point3Df(point);
			Point3Df r = new Point3Df(rotation);
			float[,] matrix = Matrix3x3(r.X, r.Y, r.Z);

			Point3Df rt = Multiply(p, matrix);

			SpaceXYZ rotatedPoint = new SpaceXYZ(rt.X, rt.Y, rt.Z);
			GeomUtility.RoundPoint(rotatedPoint);

			return rotatedPoint;
		}

		public static SpaceXYZ RotateBack(SpaceXYZ point, SpaceXYZ rotation)
		{
			Point3Df p = new Point3Df(point);
			Point3Df r = new Point3Df(rotation);

			float[,] matrix = Matrix3x3(r.X, r.Y, r.Z);
			float[,] matrixInverse = GetTransponseMatrix(matrix);

			Point3Df rt = Multiply(p, matrixInverse);

			SpaceXYZ rotatedPoint = new SpaceXYZ(rt.X, rt.Y, rt.Z);
			GeomUtility.RoundPoint(rotatedPoint);

			return rotatedPoint;
		}


		/// <summary>
		/// Uses the yaw-pitch-roll matrix, so its angles are not interchangeable with those of
		/// Rotate.
		/// </summary>
		public static SpaceXYZ Rotate2(SpaceXYZ point, SpaceXYZ rotation)
		{
			Point3Df p = new Point3Df(point);
			Point3Df r = new Point3Df(rotation);

			float[,] matrix = MatrixTranspose(r.X, r.Y, r.Z);

			Point3Df rt = Multiply(p, matrix);

			SpaceXYZ rotatedPoint = new SpaceXYZ(rt.X, rt.Y, rt.Z);
			GeomUtility.RoundPoint(rotatedPoint);

			return rotatedPoint;
		}

		public static SpaceXYZ RotateBack2(SpaceXYZ point, SpaceXYZ rotation)
		{
			Point3Df p = new Point3Df(point);
			Point3Df r = new Point3Df(rotation);

			float[,] matrix = MatrixTranspose(r.X, r.Y, r.Z);
			float[,] matrixInverse = GetTransponseMatrix(matrix);

			Point3Df rt = Multiply(p, matrixInverse);

			SpaceXYZ rotatedPoint = new SpaceXYZ(rt.X, rt.Y, rt.Z);
			GeomUtility.RoundPoint(rotatedPoint);

			return rotatedPoint;
		}

		#endregion static methods
	}
}
