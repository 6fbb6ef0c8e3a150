#region Namespaces

using System.Drawing;
using System.Drawing.Drawing2D;

#endregion

namespace REX.Bridges.Common.Geometry
{
  /// <summary>
  /// Base for curves that keep a fixed start, end and length, all set once by the constructor and
  /// only read afterwards. Derived types supply flipping, drawing and the horizontal intersection
  /// test.
  /// </summary>
  public abstract class BCurve
  {
    private BXyz mEnd;
    private double mLength;
    private BXyz mStart;

    public virtual BXyz End
    {
      get { return mEnd; }
    }

    public virtual double Length
    {
      get { return mLength; }
    }

    public virtual BXyz Start
    {
      get { return mStart; }
    }

    /// <summary>
    /// Will do a flip of this curve, returning a copy.
    /// </summary>
    /// <returns> </returns>
    public abstract BCurve GetFlipped();

    /// <summary>
    /// Will transform the line to a set size and positional alignment.
    /// </summary>
    /// <param name="size"> The first value represents the coordinates to draw, 
    /// the second the size of the resulting object. Produces a path that can be used to draw through GDI. </param>
    /// <param name="bottomRight"> </param>
    /// <param name="topLeft"> </param>
    /// <returns> </returns>
    public abstract GraphicsPath AsDrawable(Size size, BXyz topLeft, BXyz bottomRight);

    /// <summary>
    /// Will transform the shape to a set size and positional alignment.
    /// </summary>
    /// <param name="size"> </param>
    /// <param name="topLeft"> </param>
    /// <param name="bottomRight"> </param>
    /// <returns> </returns>
    public abstract GraphicsPath AsDrawableYZ(Size size, BXyz topLeft, BXyz bottomRight);

    /// <summary>
    /// </summary>
    /// <param name="line"> </param>
    /// <returns> </returns>
    public abstract bool IntersectsHorizontal(BLine line);

    #region Constructors

    /// <summary>
    /// </summary>
    /// <param name="start"> </param>
    /// <param name="end"> </param>
    /// <param name="length"> </param>
    protected BCurve(BXyz start, BXyz end, double length)
    {
      // Length is taken as given rather than computed from start and end, so a derived curve can
      // pass its own arc length; BLine passes the straight distance.
      mStart = start;
      mEnd = end;
      mLength = length;
    }

    #endregion
  }
}
