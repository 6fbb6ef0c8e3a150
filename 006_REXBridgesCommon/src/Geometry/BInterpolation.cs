#region Namespaces


#endregion

namespace REX.Bridges.Common.Geometry
{
  /// <summary>
  /// Hermite interpolation between y1 and y2, with y0 and y3 shaping the tangents.
  /// </summary>
  public abstract class BInterpolation
  {
    protected BInterpolation() {}

    /// <summary>
    /// </summary>
    /// <param name="y0"> </param>
    /// <param name="y1"> </param>
    /// <param name="y2"> </param>
    /// <param name="y3"> </param>
    /// <param name="mu"> </param>
    /// <param name="tension"> </param>
    /// <param name="bias"> </param>
    /// <returns> </returns>
    protected static double HermiteInterpolate(double y0, double y1, double y2, double y3, double mu, double tension, double bias)
    {
      // mu runs from 0 at y1 to 1 at y2. The tangents blend the neighbouring differences, weighted
      // by bias and scaled by tension.
      double m0, m1;
      double mu2 = mu*mu;
      double mu3 = mu2*mu;

      m0 = (y1 - y0)*(1 + bias)*(1 - tension)/2;
      m0 += (y2 - y1)*(1 - bias)*(1 - tension)/2;
      m1 = (y2 - y1)*(1 + bias)*(1 - tension)/2;
      m1 += (y3 - y2)*(1 - bias)*(1 - tension)/2;
      // Hermite basis: at mu 0 only a0 is 1, and at mu 1 only a3 is 1, so the curve passes through
      // y1 and y2.
      double a0 = 2*mu3 - 3*mu2 + 1;
      double a1 = mu3 - 2*mu2 + mu;
      double a2 = mu3 - mu2;
      double a3 = -2*mu3 + 3*mu2;

      return a0*y1 + a1*m0 + a2*m1 + a3*y2;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="y0"></param>
    /// <param name="y1"></param>
    /// <param name="y2"></param>
    /// <param name="y3"></param>
    /// <param name="mu"></param>
    /// <returns></returns>
    public static double Hermite(double y0, double y1, double y2, double y3, double mu)
    {
      // Zero tension and bias give Catmull-Rom tangents. For 0, 1, 2, 3 at mu 0.5 the result is
      // 1.5.
      double y = HermiteInterpolate(y0, y1, y2, y3, mu, 0, 0);
      return y;
    }
  }
}
