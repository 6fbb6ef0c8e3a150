#region Namespaces

using System;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Utilities;

#endregion

namespace REX.Bridges.Common.Geometry
{
  /// <summary>
  /// Plane defined by an origin and a normal, plus rotations used to map local coordinates into
  /// space. When the normal is not horizontal, it also holds a companion vertical plane.
  /// </summary>
  public class BPlane
  {
    private readonly BPlane mVertical;
    private readonly BXyz mNormal;
    private readonly BXyz mOrigin;
    private readonly BXyz mRotations;
    private readonly BElementSide mSide;

    /// <summary>
    /// Finds the normal of the plane, or plane from origin, point and other.
    /// Generally from point, origin other.
    /// </summary>
    /// <param name="origin"> </param>
    /// <param name="point"> </param>
    /// <param name="other"> </param>
    /// <returns> </returns>
    public static BXyz FindNormal(BXyz origin, BXyz point, BXyz other)
    {
      // Cross product of (point - origin) and (other - origin); it is not normalized. Collinear
      // points give a zero vector.
      double x = (point.Y - origin.Y) * (other.Z - origin.Z) - (point.Z - origin.Z) * (other.Y - origin.Y);
      double y = (point.Z - origin.Z) * (other.X - origin.X) - (point.X - origin.X) * (other.Z - origin.Z);
      double z = (point.X - origin.X) * (other.Y - origin.Y) - (point.Y - origin.Y) * (other.X - origin.X);
      var xyz = new BXyz(x, y, z);
      return xyz;
    }
    /// <summary>
    /// 
    /// </summary>
    /// <param name="xyz"></param>
    /// <param name="rotations"></param>
    /// <returns></returns>
    public static BXyz Rotate(BXyz xyz, BXyz rotations)
    {
      var asXyz = new RoadDataModel.Common.SpaceXYZ(xyz.X, xyz.Y, xyz.Z);
      var asRot = new RoadDataModel.Common.SpaceXYZ(rotations.X, rotations.Y, rotations.Z);
      var rotated = RoadDataModel.Road.CrossSectionHelper.Rotate(asXyz, asRot);
      return new BXyz(rotated.X, rotated.Y, rotated.Z ?? 0);
    }
    /// <summary>
    /// 
    /// </summary>
    /// <returns></returns>
    public virtual double GetConstant()
    {
      // Negated dot product of the normal and the origin, giving D in Ax + By + Cz + D = 0.
      double constant = Normal.X * Origin.X +
                        Normal.Y * Origin.Y +
                        Normal.Z * Origin.Z;

      return -constant;
    }

    /// <summary>
    /// 
    /// </summary>
    /// <param name="line"></param>
    /// <returns></returns>
    public virtual BXyz GetIntersection(BLine line)
    {
      // The direction runs from end to start. A line parallel to the plane makes the divisor zero,
      // so the result is infinite or NaN.
      var xyz = line.Start.Subtract(line.End);
      double factor = Normal.X * line.Start.X +
                      Normal.Y * line.Start.Y +
                      Normal.Z * line.Start.Z + GetConstant();
      factor /= -(Normal.X * xyz.X +
                  Normal.Y * xyz.Y +
                  Normal.Z * xyz.Z);
      BXyz intersection = new BXyz(line.Start.X + xyz.X * factor,
                                      line.Start.Y + xyz.Y * factor,
                                      line.Start.Z + xyz.Z * factor);

      return intersection;
    }

    /// <summary>
    /// Returns a rotated point.
    /// </summary>
    /// <param name="xyz"> </param>
    /// <returns> A rotated point </returns>
    public virtual BXyz Rotate(BXyz xyz)
    {
      var asXyz = new RoadDataModel.Common.SpaceXYZ(xyz.X, xyz.Y, xyz.Z);
      var asRot = new RoadDataModel.Common.SpaceXYZ(Rotations.X, Rotations.Y, Rotations.Z);
      var rotated = RoadDataModel.Road.CrossSectionHelper.Rotate(asXyz, asRot);
      return new BXyz(rotated.X, rotated.Y, rotated.Z ?? 0);
    }

    public virtual BXyz Rotate(double x, double y, double z)
    {
      BXyz xyz = Rotate(new BXyz(x, y, z));
      return xyz;
    }

    /// <summary>
    /// </summary>
    /// <param name="xyz"> </param>
    /// <returns> A transformed point. </returns>
    public virtual BXyz Transform(BXyz xyz)
    {
      // Rotate first, then translate. TransformBack undoes this in the reverse order.
      BXyz result = Rotate(xyz);
      result = result.Add(Origin);
      return result;
    }

    public virtual BXyz Transform(double x, double y, double z)
    {
      BXyz xyz = Transform(new BXyz(x, y, z));
      return xyz;
    }

    /// <summary>
    /// </summary>
    /// <param name="xyz"> </param>
    /// <returns> </returns>
    public virtual BXyz RotateBack(BXyz xyz)
    {
      // RotateBack receives the Rotations property, not this negated local copy.
      BXyz rotations = Rotations;
      rotations.Negate();
      var rotated = RoadDataModel.Road.CrossSectionHelper.RotateBack((RoadDataModel.Common.SpaceXYZ)xyz, (RoadDataModel.Common.SpaceXYZ)Rotations);
      return new BXyz(rotated.X, rotated.Y, rotated.Z ?? 0);
    }

    public virtual BXyz RotateBack(double x, double y, double z) {
      BXyz xyz = RotateBack(new BXyz(x, y, z));
      return xyz;
    }

    /// <summary>
    /// </summary>
    /// <param name="xyz"> </param>
    /// <returns> </returns>
    public virtual BXyz TransformBack(BXyz xyz)
    {
      // Subtract the origin before rotating back, the inverse of Transform.
      BXyz result = xyz.Subtract(Origin);
      result = RotateBack(result);
      return result;
    }

    public virtual BXyz TransformBack(double x, double y, double z) {
      BXyz xyz = TransformBack(new BXyz(x, y, z));
      return xyz;
    }

    /// <summary>
    ///   This assumes an XYZ according to the rotations we have.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BXyz RotatedX(double value)
    {
      BXyz result = Rotate(new BXyz(value, 0, 0));
      return result;
    }

    /// <summary>
    ///   This assumes an XYZ according to the rotations we have.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BXyz RotatedY(double value)
    {
      BXyz result = Rotate(new BXyz(0, value, 0));
      return result;
    }

    /// <summary>
    /// This assumes an XYZ according to the rotations we have.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BXyz RotatedZ(double value)
    {
      BXyz result = Rotate(new BXyz(0, 0, value));
      return result;
    }

    public virtual BXyz RotatedXY(double x, double y)
    {
      BXyz result = Rotate(new BXyz(x, y, 0));
      return result;
    }
    
    public virtual BXyz RotatedXZ(double x, double z)
    {
      BXyz result = Rotate(new BXyz(x, 0, z));
      return result;
    }

    public virtual BXyz RotatedYZ(double y, double z)
    {
      BXyz result = Rotate(new BXyz(0, y, z));
      return result;
    }

    /// <summary>
    ///   This assumes an XYZ according to the rotations we have.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BXyz TransformedX(double value)
    {
      BXyz result = Transform(new BXyz(value, 0, 0));
      return result;
    }

    /// <summary>
    /// This assumes an XYZ according to the rotations we have.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BXyz TransformedY(double value)
    {
      BXyz result = Transform(new BXyz(0, value, 0));
      return result;
    }

    /// <summary>
    /// This assumes an XYZ according to the rotations we have.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BXyz TransformedZ(double value)
    {
      BXyz result = Transform(new BXyz(0, 0, value));
      return result;
    }

    public virtual BXyz TransformedXY(double x, double y)
    {
      BXyz result = Transform(new BXyz(x, y, 0));
      return result;
    }

    public virtual BXyz TransformedXZ(double x, double z)
    {
      BXyz result = Transform(new BXyz(x, 0, z));
      return result;
    }

    public virtual BXyz TransformedYZ(double y, double z)
    {
      BXyz result = Transform(new BXyz(0, y, z));
      return result;
    }

    /// <summary>
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BPlane Move(double value)
    {
      BPlane result = Move(value, Side);
      return result;
    }

    public virtual BPlane Move(double value, BElementSide side)
    {
      // Shifts along the unit normal by value, keeping the angle about the normal. The rotations
      // are recomputed from the new origin.
      BPlane result = new BPlane(Origin.Add(Normal.Normalized.Multiply(value)), Normal, side, mRotations.Z);
      return result;
    }

    /// <summary>
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual BPlane Rotate(double value)
    {
      BPlane result = Rotate(value, Side);
      return result;
    }

    public virtual BPlane Rotate(double value, BElementSide side)
    {
      BPlane result = new BPlane(Origin, Normal, side, value);
      return result;
    }

    /// <summary>
    /// </summary>
    /// <returns> </returns>
    public virtual BPlane Flip()
    {
      BPlane result = Flip(Side);
      return result;
    }

    /// <summary>
    /// </summary>
    /// <returns> </returns>
    public virtual BPlane Flip(BElementSide side)
    {
      // Reversing the normal also reverses the angle about it, so the in-plane axes keep their
      // orientation.
      BPlane result = new BPlane(Origin, Normal.Negate(), side, -Rotations.Z);
      return result;
    }

    #region Properties

    /// <summary>
    /// The plane is horizontal when its normal is vertical, and vertical when its normal is
    /// horizontal.
    /// </summary>
    public virtual  bool IsHorizontal
    {
      get { return Normal.IsVertical; }
    }

    public virtual bool IsVertical
    {
      get { return Normal.IsHorizontal; }
    }

    /// <summary>
    ///   Normal direction.
    /// </summary>
    public virtual BXyz Normal
    {
      get { return mNormal; }
    }

    /// <summary>
    ///   Plane's origin.
    /// </summary>
    public virtual BXyz Origin
    {
      get { return mOrigin; }
    }

    /// <summary>
    /// Plane's rotations
    /// </summary>
    public virtual BXyz Rotations
    {
      get { return mRotations; }
    }

    /// <summary>
    ///   To default side of our intersection.
    /// </summary>
    public virtual BElementSide Side
    {
      get { return mSide; }
    }

    /// <summary>
    ///   Vertical plane.
    /// </summary>
    public virtual BPlane Vertical
    {
      get { return mVertical; }
    }

    #endregion

    /// <summary>
    /// Gets the vertical length for the distance along normal.
    /// </summary>
    /// <param name="value"> </param>
    /// <returns> </returns>
    public virtual double AsVertical(double value)
    {
      // The angle of the normal above the XY plane. The value is divided by its cosine; for a
      // 60-degree normal, 1 becomes 2.
      double rotation = Math.Asin(Normal.Z / Normal.Length);
      double converse = 1 / Math.Cos(rotation);
      converse *= value;
      return converse; 
    }

    #region Constructors

    /// <summary>
    /// Construct as normal.
    /// </summary>
    /// <param name="origin"> </param>
    /// <param name="normal"> </param>
    public BPlane(BXyz origin, BXyz normal)
      : this(origin, normal, BElementSide.Center) {}

    /// <summary>
    /// Construct as origin. point, other and use the normal resulting.
    /// </summary>
    /// <param name="origin"> </param>
    /// <param name="point"> </param>
    /// <param name="other"> </param>
    public BPlane(BXyz origin, BXyz point, BXyz other)
      :
      this(origin, FindNormal(origin, point, other))
    {
    }

    /// <summary>
    /// </summary>
    /// <param name="origin"> </param>
    /// <param name="normal"> </param>
    /// <param name="side"> </param>
    public BPlane(BXyz origin, BXyz normal, BElementSide side)
      : this(origin, normal, side, 0) {}

    /// <summary>
    /// </summary>
    /// <param name="origin"> </param>
    /// <param name="normal"> </param>
    /// <param name="side"> </param>
    /// <param name="angle"> </param>
    public BPlane(BXyz origin, BXyz normal, BElementSide side, double angle)
    {
      mNormal = normal;
      mOrigin = origin;
      // The rotations come from the origin and normal; the XY parts orient horizontal use.
      var rotations = RoadDataModel.Road.CrossSectionHelper.GetRotation((RoadDataModel.Common.SpaceXYZ)origin, (RoadDataModel.Common.SpaceXYZ)normal);
      mRotations = new BXyz(rotations); // XY used for horizontal.
      // A nonzero angle replaces the Z rotation. A zero angle keeps the computed one.
      if (angle != 0) mRotations = new BXyz(mRotations.X, mRotations.Y, angle); // Angle about the normal.
      mSide = side;     
      // A plane with a horizontal normal is its own vertical plane.
      mVertical = this;
      if (!normal.IsHorizontal)
      {
        BEx.Compact(side, BElementSides.Vertical);
        // Any other normal gets a vertical companion built from the horizontal part of its normal.
        mVertical = new BPlane(origin, normal.Horizontal, side);
      }
    }

    #endregion
  }
}
