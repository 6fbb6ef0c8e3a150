/*
 * A mutable value type holding X, Y and Z coordinates plus an integer kind, which Set assigns in
 * one call.
 */
namespace Primitives
{
  internal struct ProfilePoint
  {
    public double X;
    public double Y;
    public double Z;
    public int Kind;

    public void Set(double x, double y, double z, int kind)
    {
      X = x;
      Y = y;
      Z = z;
      Kind = kind;
    }
  }
}
