using System;

namespace Geometry
{
  internal class AngleMath
  {
    /// <summary>
    /// Multiply radians by this value to get degrees.
    /// </summary>
    public const double RadiansToDegrees = 180.0 / System.Math.PI;  //57.29577951308232286464772187173;
    public AngleMath()
    {
    }


    /// <summary>
    /// Calculates the angle [rad] between 0 and 2*pi from its cosine and sine.
    /// </summary>
    /// <param name="cos"></param>
    /// <param name="sin"></param>
    /// <returns></returns>
    public double AngleFromCosSin(double cos, double sin)
    {
      // The acos result lies between 0 and pi; a negative sine with a magnitude over 0.001 mirrors
      // it to 2*pi minus that result.
      double result = ArcCosine(cos);

      if (sin < 0.0 && System.Math.Abs(sin) > 0.001)
        result = 2.0 * System.Math.PI - result;

      return result;
    }

    /// <summary>
    /// Calculates the angle [rad] between two vectors.
    /// </summary>
    /// <param name="vectorToCheck"></param>
    /// <param name="perpendicularCheckingVector"></param>
    /// <returns></returns>
    public double AngleBetween(double[] vectorToCheck, double[] perpendicularCheckingVector)
    {
      double dot = DotProduct(vectorToCheck, perpendicularCheckingVector);

      double cos = dot / (Magnitude(vectorToCheck) * Magnitude(perpendicularCheckingVector));

      // The sine is computed from the cosine and is never negative, so the result stays between 0
      // and pi.
      double sin = 1 - cos * cos;
      sin = System.Math.Sqrt(sin);

      return AngleFromCosSin(cos, sin);
    }

    /// <summary>
    /// Wrapper around acos.  The answer is always between 0 and pi.
    /// </summary>
    /// <param name="value"></param>
    public double ArcCosine(double value)
    {
      double RetVal;

      // Values with an absolute value from 1.000 up to but not including 2.000, truncated to three
      // decimals, snap to 0 or pi; this avoids dividing by zero in the atan formula.
      if ((long)(System.Math.Abs(value) * 1000.0) / 1000L == 1)
      {
        if (value > 0)
          RetVal = 0;
        else
          RetVal = 4 * System.Math.Atan(1);
      }
      else
        RetVal = System.Math.Atan(-value / System.Math.Sqrt(-value * value + 1)) +
                               2 * System.Math.Atan(1);

      return RetVal;
    }

    /// <summary>
    /// Subtracts two vectors. 
    /// </summary>
    /// <param name="toPoint"></param>
    /// <param name="fromPoint"></param>
    public double[] Subtract(double[] toPoint, double[] fromPoint)
    {
      double[] result = new double[3];

      for (int i = 0; i < 3; i++)
        result[i] = fromPoint[i] - toPoint[i];

      return result;
    }

    #region Length calculations.

    /// <summary>
    /// Returns the vector scaled to unit length.
    /// </summary>
    /// <param name="theVectorTobeNormalized"></param>
    /// <returns></returns>
    public double[] Normalize(double[] theVectorTobeNormalized)
    {
      double[] result = new double[3];
      double Length = Magnitude(theVectorTobeNormalized);
      // A zero-length vector returns the zero vector.
      if (Length != 0)
      {
        for (int i = 0; i < theVectorTobeNormalized.Length; i++)
          result[i] = theVectorTobeNormalized[i] / Length;
      }

      return result;
    }

    /// <summary>
    /// Returns the length of the vector.  Use when you will not need
    /// to know the actual vector.
    /// </summary>
    /// <param name="TheVector"></param>
    /// <returns></returns>
    public double Magnitude(double[] TheVector)
    {
      double sum = 0;
      for (int i = 0; i < TheVector.Length; i++)
        sum += TheVector[i] * TheVector[i];

      return System.Math.Sqrt(sum);
    }

    /// <summary>
    /// Scales to a unit vector perpendicular to the provided unit vector.
    /// </summary>
    /// <param name="input"></param>
    /// <returns></returns>
    public double[] Perpendicular2D(double[] input)
    {
      double[] overZ = new double[3];
      // Rotates x and y by -90 degrees and keeps z; (1,0,0) becomes (0,-1,0).
      overZ[0] = input[1];
      overZ[1] = -input[0];
      overZ[2] = input[2];

      return Normalize(overZ);
    }

    #endregion

    #region Manipulation calculations.

    /// <summary>
    /// Adds one coordinate to another.
    /// </summary>
    /// <param name="toCoordinate"></param>
    /// <param name="fromCoordinate"></param>
    /// <returns></returns>
    public double[] Add(double[] toCoordinate, double[] fromCoordinate)
    {
      double[] result = new double[3];
      for (int i = 0; i < toCoordinate.Length; i++)
        result[i] = toCoordinate[i] + fromCoordinate[i];

      return result;
    }

    /// <summary>
    /// Multiplies all coordinates of a vector by a scale.
    /// </summary>
    /// <param name="vector"></param>
    /// <param name="scalar"></param>
    /// <returns></returns>
    public double[] Scale(double[] vector, double scalar)
    {
      double[] result = new double[3];
      for (int i = 0; i < vector.Length; i++)
        result[i] = vector[i] * scalar;

      return result;
    }

    /// <summary>
    /// Rotates the x, y coordinates of a vector by Angle.  Positive Angles follow
    /// the counter-clockwise right-hand rule.
    /// </summary>
    /// <param name="a"></param>
    /// <param name="angle"></param>
    /// <returns></returns>
    public double[] RotateAboutZ(double[] a, double angle)
    {
      double[] result = new double[3];
      result[0] = System.Math.Cos(angle) *
                  a[0] - System.Math.Sin(angle) *
                  a[1];
      result[1] = System.Math.Sin(angle) *
                  a[0] + System.Math.Cos(angle) *
                  a[1];

      result[2] = a[2];
      return result;
    }


    public double[] CreateZeroVector()
    {
      double[] result = new double[3];
      return result;
    }


    /// <summary>
    /// Returns the coefficients of the line ax + by + c = 0 that passes
    /// through point a in direction b.
    /// </summary>
    /// <param name="a"></param>
    /// <param name="b"></param>
    public double[] PerpendicularInPlane(double[] a, double[] b)
    {
      double[] alphaBetaGamma = new double[3];
      alphaBetaGamma[0] = b[1];
      alphaBetaGamma[1] = -b[0];
      // c is chosen so that the line passes through a; the normal is (b[1], -b[0]).
      alphaBetaGamma[2] = -alphaBetaGamma[0] * a[0] - alphaBetaGamma[1] * a[1];

      return alphaBetaGamma;
    }

    /// <summary>
    /// Computes the intersection of two equations of two lines.
    /// The output point is a 2D vector, not 3D.
    /// Method returns null if the two are determined to be parallel.
    /// Equation of lines are ax + by + c = 0 - form
    /// </summary>
    /// <param name="l1"></param>
    /// <param name="l2"></param>
    /// <returns></returns>
    public double[] IntersectLines2D(double[] l1, double[] l2)
    {
      double[] v;

      // The determinant is compared with exactly 0, so nearly parallel lines still give very large
      // values.
      double w = l1[0] * l2[1] - l2[0] * l1[1];

      if (w == 0)
        return null;

      double x = -l1[2] * l2[1] + l2[2] * l1[1];
      double y = -l1[0] * l2[2] + l2[0] * l1[2];

      v = new double[2];
      v[0] = x / w;
      v[1] = y / w;

      return v;
    }
    #endregion

    /// <summary>
    /// Intersects the two lines through the corner point in the given directions,
    /// each moved sideways by the offset.
    /// </summary>
    /// <param name="corner"></param>
    /// <param name="firstDirection"></param>
    /// <param name="secondDirection"></param>
    /// <param name="offset"></param>
    public double[] IntersectOffsetLines(double[] corner, double[] firstDirection, double[] secondDirection, double offset)
    {
      // Both lines are shifted to opposite sides of the corner, and the result is the 2D corner
      // point of the offset lines, or null for parallel lines.
      double[] Vc = Add(corner,
                        Scale(Perpendicular2D(firstDirection), -offset));
      double[] d3 = Add(corner,
                        Scale(Perpendicular2D(secondDirection), offset));

      Vc = PerpendicularInPlane(Vc, Normalize(firstDirection));
      d3 = PerpendicularInPlane(d3, Normalize(secondDirection));

      Vc = IntersectLines2D(Vc, d3);
      return Vc;
    }
    /// <summary>
    /// This is the cross product of two vectors.
    /// </summary>
    /// <param name="a"></param>
    /// <param name="b"></param>
    public double[] CrossProduct(double[] a, double[] b)
    {
      double[] result = new double[3];
      result[0] = a[1] * b[2] - a[2] * b[1];
      result[1] = -(a[0] * b[2] - a[2] * b[0]);
      result[2] = a[0] * b[1] - a[1] * b[0];
      return result;
    }

    /// <summary>
    /// This is the dot product of two vectors.
    /// </summary>
    /// <param name="a"></param>
    /// <param name="b"></param>
    public double DotProduct(double[] a, double[] b)
    {
      return a[0] * b[0] + a[1] * b[1] + a[2] * b[2];
    }

    public double[] ProjectPointOntoPlane(double[] point,
                                          double[] basePoint,
                                          double[] direction)
    {
      double[] unitDirection = Normalize(direction);
      // Subtract returns point minus basePoint, so distance is the signed length along the
      // direction.
      double distance = DotProduct(Subtract(basePoint, point),
                                   unitDirection);
      double[] projected = Add(point,
                               Scale(unitDirection, -distance));

      return projected;
    }

  }
}
