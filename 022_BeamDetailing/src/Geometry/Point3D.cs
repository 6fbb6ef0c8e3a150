/*
 * Mutable 3D point whose x, y and z sit behind getter and setter pairs; a new point starts at the
 * origin because the fields default to zero.
 */
namespace Geometry

{
  class Point3D

  {

    private double x;

    private double y;

    private double z;



    public Point3D()

    {

    }



    /// <summary>
    /// Copies the values, so later changes to source do not reach this point.
    /// </summary>
    public Point3D( Point3D  source )

    {

      this.SetX( source.GetX() );

      this.SetY( source.GetY() );

      this.SetZ( source.GetZ() );

    }



    public double GetX()

    {

      return this.x;

    }



    public void SetX(double value)

    {

      this.x = value;

    }



    public double GetY()

    {

      return this.y;

    }



    public void SetY(double value)

    {

      this.y = value;

    }



    public double GetZ()

    {

      return this.z;

    }



    public void SetZ(double value)

    {

      this.z = value;

    }

  }

}
