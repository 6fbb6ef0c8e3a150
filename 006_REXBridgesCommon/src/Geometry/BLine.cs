/*
 * Models a straight segment between two BXyz points and gives 2D line tests in the XY and YZ
 * planes. The constructor computes the length once through GetLength and passes it to BCurve, so
 * Length stays tied to the endpoints given at construction. Drawing maps both endpoints through
 * the same BXyz projection and joins them with one GDI+ segment. The intersection methods turn
 * lines into slope-intercept form, handle lines parallel to the vertical axis separately, and
 * solve the two equations with the same three terms m, b and k.
 */
#region Namespaces

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using REX.Bridges.Common.Geometry;

#endregion

namespace REX.Bridges.Common.Geometry
{
  public class BLine : BCurve
  {
    /// <summary>
    /// </summary>
    /// <param name="start"> </param>
    /// <param name="end"> </param>
    /// <returns> </returns>
    public static double GetLength(BXyz start, BXyz end)
    {
      // The distance is the length of the difference vector, so swapping start and end gives the
      // same value.
      double length = end.Subtract(start).Length;
      return length;
    }

    /// <summary>
    /// </summary>
    /// <param name="size"> </param>
    /// <param name="topLeft"> </param>
    /// <param name="bottomRight"> </param>
    /// <returns> </returns>
    public override GraphicsPath AsDrawable(Size size, BXyz topLeft, BXyz bottomRight)
    {
      // The caller owns the returned path, which is IDisposable, and should dispose it after
      // drawing.
      var gp = new GraphicsPath();
      // Both endpoints use the same size and bounds, so they land in one shared pixel frame.
      Point p1 = Start.AsDrawable(size, topLeft, bottomRight);
      Point p2 = End.AsDrawable(size, topLeft, bottomRight);
      gp.AddLine(p1, p2);

      return gp;
    }

    /// <summary>
    /// Will transform the shape to a set size and positional alignment.
    /// </summary>
    /// <param name="size"> </param>
    /// <param name="topLeft"> </param>
    /// <param name="bottomRight"> </param>
    /// <returns> </returns>
    public override GraphicsPath AsDrawableYZ(Size size, BXyz topLeft, BXyz bottomRight)
    {
      var gp = new GraphicsPath();
      // Same as AsDrawable, but the endpoints are projected through the YZ view.
      Point p1 = Start.AsDrawableYZ(size, topLeft, bottomRight);
      Point p2 = End.AsDrawableYZ(size, topLeft, bottomRight);
      gp.AddLine(p1, p2);

      return gp;
    }

    /// <summary>
    /// Will do a flip of this line, returning a copy.
    /// </summary>
    /// <returns> </returns>
    public override BCurve GetFlipped()
    {
      // The new line recomputes its length, which matches this one because only the order of the
      // endpoints changes.
      return new BLine(End, Start);
    }

    /// <summary>
    /// </summary>
    /// <param name="line"> </param>
    /// <returns> </returns>
    public override bool IntersectsHorizontal(BLine line)
    {
      var xyzM = new double[2]; // Slope Array.
      var xyzB = new double[2]; // Insertion Point Array.

      // Only X and Y are used. The first branch takes two non-vertical lines, the second any case
      // where the other line is vertical (both vertical included), and the third a vertical line
      // here against a sloped other line.
      if (End.X - Start.X != 0 && line.End.X - line.Start.X != 0)
      {
        xyzM[0] = (End.Y - Start.Y) / (End.X - Start.X);
        xyzB[0] = Start.Y - Start.X * xyzM[0];
        xyzM[1] = (line.End.Y - line.Start.Y) / (line.End.X - line.Start.X);
        xyzB[1] = line.Start.Y - line.Start.X * xyzM[1];
      }
      else if (line.Start.X == line.End.X)
      {
        // Only X ranges are compared: the other line counts as crossing when its X lies within
        // this line's X span, whatever their Y values.
        double minx = Math.Min(Start.X, End.X);
        double maxx = Math.Max(Start.X, End.X);

        if (line.Start.X >= minx && line.Start.X <= maxx)
        {
          return true;
        }

        return false;
      }
      else
      {
        // This line is vertical and the other is not, so the other line's Y at this line's X is
        // tested against this line's Y range.
        double miny = Math.Min(Start.Y, End.Y);
        double maxy = Math.Max(Start.Y, End.Y);
        // This interpolates along the other line, which cannot divide by zero because this branch
        // is reached only when the other line is not vertical.
        double y = line.Start.Y + (Start.X - line.Start.X) * (line.End.Y - line.Start.Y) / (line.End.X - line.Start.X);

        if (y >= miny && y <= maxy)
        {
          return true;
        }

        return false;
      }

      // Solving m0*x+b0 = m1*x+b1 gives x = (b0-b1)/(m1-m0) and y = (m1*b0-m0*b1)/(m1-m0); e.g.
      // this (0,0)-(2,2) gives m0=1, b0=0, other (0,2)-(2,0) gives m1=-1, b1=2, so m=-2, b=-2,
      // k=-2 and the crossing is (1,1).
      double m = xyzM[1] - xyzM[0];
      double b = xyzB[0] - xyzB[1];
      double k = xyzM[1] * xyzB[0] - xyzB[1] * xyzM[0];

      // Equal slopes, parallel or collinear, skip this block and return false.
      if (m != 0)
      {
        double x = b / m;
        double y = k / m;
        double minX = Math.Min(Start.X, End.X);
        double maxX = Math.Max(Start.X, End.X);

        // Only this line's extent is tested, so the other line acts as unbounded; if the X test
        // fails, the crossing still counts when its Y lies in this line's Y range.
        if (x >= minX && x <= maxX)
        {
          return true;
        }

        double minY = Math.Min(Start.Y, End.Y);
        double maxY = Math.Max(Start.Y, End.Y);

        if (y >= minY && y <= maxY)
        {
          return true;
        }
      }

      return false;
    }

    /// <summary>
    /// </summary>
    /// <param name="line1"> </param>
    /// <param name="line2"> </param>
    /// <returns> </returns>
    public static BXyz GetIntersectionYZ(BLine line1, BLine line2)
    {
      var xyzM = new double[2];
      var xyzB = new double[2];
      BXyz intersect =  new BXyz(0, 0, 0);

      // Same scheme as GetIntersectionXY but in the YZ plane, with Y as the run and Z as the rise,
      // and X of every result set to 0.
      if (line1.End.Y - line1.Start.Y != 0 && line2.End.Y - line2.Start.Y != 0)
      {
        xyzM[0] = (line1.End.Z - line1.Start.Z)/(line1.End.Y - line1.Start.Y);
        xyzB[0] = line1.Start.Z - line1.Start.Y*xyzM[0];
        xyzM[1] = (line2.End.Z - line2.Start.Z)/(line2.End.Y - line2.Start.Y);
        xyzB[1] = line2.Start.Z - line2.Start.Y*xyzM[1];
      }
      else if (BComparer.EqualsLength(line1.Start.Y, line1.End.Y))
      {
        double y = line1.Start.Y;
        // A line1 of constant Y and a line2 of constant Z meet directly at (0, line1 Y, line2 Z).
        if (BComparer.EqualsLength(line2.Start.Z, line2.End.Z))
        {
          double z = line2.Start.Z;
          return new BXyz(0, y, z);
        }

        // Two lines of constant Y give no single point, so the origin is returned.
        if (line2.End.Y == line2.Start.Y) return new BXyz(0, 0, 0);
        xyzM[1] = (line2.End.Z - line2.Start.Z) / (line2.End.Y - line2.Start.Y);
        xyzB[1] = line2.Start.Z - xyzM[1] * line2.Start.Y;    
    
        double z2 = xyzM[1] * y + xyzB[1];
        return new BXyz(0, y, z2);
      }
      else if (BComparer.EqualsLength(line2.Start.Y, line2.End.Y))
      {

        double yz = line2.Start.Y;
        if (BComparer.EqualsLength(line1.Start.Z, line1.End.Z))
        {
          double zy = line1.Start.Z;
          return new BXyz(0, yz, zy);
        }

        // Here line1 does not have constant Y under the comparer, so it is evaluated at line2's Y.
        xyzM[0] = (line1.End.Z - line1.Start.Z) / (line1.End.Y - line1.Start.Y);
        xyzB[0] = line1.Start.Z - xyzM[0] * line1.Start.Y;

        double z3 = xyzM[0] * yz + xyzB[0];
        return new BXyz(0, yz, z3);
      }
      else
      {
        return new BXyz(0, 0, 0);
      }

      // The same m, b, k solution as in IntersectsHorizontal, with Y in place of x and Z in place
      // of y.
      double m = xyzM[1] - xyzM[0];
      double b = xyzB[0] - xyzB[1];
      double k = xyzM[1] * xyzB[0] - xyzB[1] * xyzM[0];

      if (m != 0)
      {
        double y = b / m;
        double z = k / m;
        intersect = new BXyz(0, y, z);
      } 
      else 
      {
        intersect = new BXyz(0, 0, 0);
      }

      return intersect;
    }

    /// <summary>
    /// </summary>
    /// <returns> </returns>
    public override string ToString()
    {
      // Each endpoint is formatted by BXyz's own ToString.
      string text = "Line: " +
                    "  Start: " + Start +
                    " End: " + End;

      
      return text;
    }    

    /// <summary>
    /// 
    /// </summary>
    /// <param name="line1"></param>
    /// <param name="line2"></param>
    /// <returns></returns>
    public static BXyz GetIntersectionXY(BLine line1, BLine line2)
    {
      var xyzM = new double[2];
      var xyzB = new double[2];
      BXyz intersect = new BXyz(0, 0, 0);;

      // The result is for the unbounded lines: segment ends are not checked, so a crossing beyond
      // either segment is still returned.
      if (line1.End.X - line1.Start.X != 0 && line2.End.X - line2.Start.X != 0)
      {
        xyzM[0] = (line1.End.Y - line1.Start.Y)/(line1.End.X - line1.Start.X);
        xyzB[0] = line1.Start.Y - line1.Start.X*xyzM[0];
        xyzM[1] = (line2.End.Y - line2.Start.Y)/(line2.End.X - line2.Start.X);
        xyzB[1] = line2.Start.Y - line2.Start.X*xyzM[1];
      }
      else if (BComparer.EqualsLength(line1.Start.X, line1.End.X))
      {
        // For a vertical line1, a horizontal line2 gives the corner at once, e.g. x=1 and y=5 give
        // (1,5,0); otherwise line2 is evaluated at line1's X.
        double x = line1.Start.X;
        if (BComparer.EqualsLength(line2.Start.Y, line2.End.Y))
        {
          double y = line2.Start.Y;
          return new BXyz(x, y, 0);
        }

        // Two vertical lines have no single crossing, so the origin is returned.
        if (line2.End.X == line2.Start.X) return new BXyz(0, 0, 0);
        xyzM[1] = (line2.End.Y - line2.Start.Y) / (line2.End.X - line2.Start.X);
        xyzB[1] = line2.Start.Y - xyzM[1] * line2.Start.X;
        double y2 = xyzM[1] * x + xyzB[1];
        return new BXyz(x, y2, 0);

      }
      else if (BComparer.EqualsLength(line2.Start.X, line2.End.X))
      {

        double xy = line2.Start.X;
        if (BComparer.EqualsLength(line1.Start.Y, line1.End.Y))
        {
          double yx = line1.Start.Y;
          return new BXyz(xy, yx, 0);
        }

        if (line1.End.X == line1.Start.X) return new BXyz(0, 0, 0);
        xyzM[0] = (line1.End.Y - line1.Start.Y) / (line1.End.X - line1.Start.X);
        xyzB[0] = line1.Start.Y - xyzM[0] * line1.Start.X;

        double y3 = xyzM[0] * xy + xyzB[0];
        return new BXyz(xy, y3, 0);
      }
      else 
      {
        return new BXyz(0, 0, 0);
      }

      // Example: line1 (0,0)-(4,2) gives m0=0.5, b0=0, and line2 (0,3)-(3,0) gives m1=-1, b1=3, so
      // m=-1.5, b=-3, k=-1.5 and the result is (2,1,0).
      double m = xyzM[1] - xyzM[0];
      double b = xyzB[0] - xyzB[1];
      double k = xyzM[1] * xyzB[0] - xyzB[1] * xyzM[0];

      if (m != 0)
      {
        double x = b/m;
        double y = k/m;
        intersect = new BXyz(x, y, 0);
      } 
      else 
      {
        // Parallel lines give the origin, the same value as a real crossing at (0,0,0).
        intersect = new BXyz(0, 0, 0);
      }

      return intersect;
    }

    #region Constructors

    /// <summary>
    /// </summary>
    /// <param name="start"> </param>
    /// <param name="end"> </param>
    public BLine(BXyz start, BXyz end) : base(start, end, GetLength(start, end)) {}

    #endregion
  }
}
