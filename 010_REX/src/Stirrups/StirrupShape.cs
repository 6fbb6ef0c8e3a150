/*
 * Extends the rebar shape base with a mark, lettered dimensions, a position, a direction, a
 * placement transform, a quantity and a variant, while the curve data stays in the base's geometry
 * state, reached through GetGeometryState and SetGeometryState. Transform moves the geometry and
 * these extra fields together. The == operator and EqualsShape test the extra fields first and
 * then compare geometry states; the other checks look only at segment lengths, one coordinate or
 * one product. Save and Load write and read one binary record field by field in a fixed order, and
 * Load fills in defaults for the fields that version 1 records lack.
 */
using System;
using System.Collections.Generic;
using System.IO;

using REX.Common;

using REX.Common.Geometry;

using REX.ContentGenerator.Families;

using GeometryModel;

using RebarModel;


namespace Stirrups
{

  internal class StirrupShape : RebarShapeBase
  {

    #region Static data

    /// <summary>
    /// Version of data structure describing stirrup
    /// </summary>
    public const int FormatVersion = 3;

    /// <summary>
    /// Absolute limit for segment length differences in SameSegmentLengths and for a single
    /// coordinate in IsCoordinateClose; the == operator uses a much tighter 1e-5.
    /// </summary>
    private const double CoordinateTolerance = 0.002;

    #endregion

    #region Member variables

    /// <summary>
    /// Mark name.
    /// Makes possible to sort out which group of bars this instance belongs to.
    /// </summary>
    public String Mark;

    /// <summary>
    /// Shape dimensions
    /// </summary>
    public REXRebarShapeDimensions Dimensions;

    /// <summary>
    /// Treated as a point by Transform and compared within 1e-5 by ==; Load replaces it with an
    /// array of whatever length was stored.
    /// </summary>
    public double[] Position;

    /// <summary>
    /// Needed to store the translation transformation
    /// </summary>
    public TransformDbl Placement;

    /// <summary>
    /// Transform maps this with the vector helper, not the point helper used for Position.
    /// </summary>
    public double[] Direction;

    /// <summary>
    /// Stored only from format version 2 on; Load sets it to 0 for version 1 records.
    /// </summary>
    public int Quantity;

    /// <summary>
    /// Follows the same version rule as Quantity: a version 1 record loads it as 0.
    /// </summary>
    public int Variant;

    #endregion

    #region Constructors

    /// <summary>
    /// Default constructor.
    /// </summary>
    public StirrupShape()
      : base()
    {
      // Every field starts non-null, with an empty mark, zeroed three-element arrays and zero
      // counts.
      this.Mark = "";
      this.Dimensions = new REXRebarShapeDimensions();
      this.Position = new double[3];
      this.Direction = new double[3];
      this.Placement = new TransformDbl();
      this.Quantity = 0;
      this.Variant = 0;
    }

    /// <summary>
    /// Position and Direction are copied into new three-element arrays, so later edits to one
    /// shape's arrays do not reach the other. CopyTo throws if a source array is null or longer
    /// than three entries.
    /// </summary>
    public StirrupShape(StirrupShape Stir)
      : base((RebarShapeBase)Stir)
    {
      this.Mark = Stir.Mark;
      this.Dimensions = new REXRebarShapeDimensions(Stir.Dimensions);
      this.Position = new double[3];
      Stir.Position.CopyTo(this.Position, 0);
      this.Direction = new double[3];
      Stir.Direction.CopyTo(this.Direction, 0);

      this.Placement = new TransformDbl(Stir.Placement);
      this.Quantity = Stir.Quantity;
      this.Variant = Stir.Variant;
    }

    /// <summary>
    /// Only the base part is taken from Stir. Even when Stir is a StirrupShape at run time, its
    /// mark, dimensions, position, direction, placement, quantity and variant are not copied; they
    /// are reset as in the default constructor.
    /// </summary>
    public StirrupShape(RebarShapeBase Stir)
      : base(Stir)
    {
      this.Mark = "";
      this.Dimensions = new REXRebarShapeDimensions();
      this.Position = new double[3];
      this.Direction = new double[3];
      this.Placement = new TransformDbl();
      this.Quantity = 0;
      this.Variant = 0;
    }

    /// <summary>
    /// The base is built from the given geometry state, and the stirrup's own fields get the same
    /// defaults as the default constructor.
    /// </summary>
    public StirrupShape(GeometryState Stir)
      : base(Stir)
    {
      this.Mark = "";
      this.Dimensions = new REXRebarShapeDimensions();
      this.Position = new double[3];
      this.Direction = new double[3];
      this.Placement = new TransformDbl();
      this.Quantity = 0;
      this.Variant = 0;
    }

    #endregion

    #region Overrides

    public override void Transform(TransformDbl T)
    {
      // The object cast makes this a plain reference test that bypasses any overloaded == on
      // TransformDbl; a null T leaves the shape unchanged.
      if ((object)T != null)
      {
        // The base geometry is transformed first; the extra fields below follow with the same T.
        base.Transform(T);

        // An array with fewer than three entries is skipped and keeps its old values.
        if (this.Position != null && this.Position.GetLength(0) > 2)
          this.Position = REXGeomUtilityBase.TransformSinglePt2Local(this.Position, T);

        if ((object)this.Placement != null)
        {
          // The origin goes through the point helper and the three basis vectors through the
          // vector helper, the same split used for Position and Direction.
          this.Placement.Origin = REXGeomUtilityBase.TransformSinglePt2Local(this.Placement.Origin, T);
          this.Placement.BasisX = REXGeomUtilityBase.TransformVector2Local(this.Placement.BasisX, T);
          this.Placement.BasisY = REXGeomUtilityBase.TransformVector2Local(this.Placement.BasisY, T);
          this.Placement.BasisZ = REXGeomUtilityBase.TransformVector2Local(this.Placement.BasisZ, T);
        }

        if (this.Direction != null && this.Direction.GetLength(0) > 2)
          this.Direction = REXGeomUtilityBase.TransformVector2Local(this.Direction, T);
      }
    }

    /// <summary>
    /// Brings the length of the geometry up to date: the length of the primary curve's polyline.
    /// </summary>
    public void UpdateGeometry()
    {
      GeometryState geometry = GetGeometryState();
      double[] curve = geometry.PrimaryCurve;
      // A null curve, or one with fewer than three values, returns without touching Length; a
      // curve holding a single point sets Length to 0.
      if (curve == null || curve.Length < 3)
        return;
      double length = 0;
      // PrimaryCurve is read as flat X, Y, Z triples. Each step adds the distance from one point
      // to the previous one, and the i + 2 < Length test drops a trailing incomplete triple.
      // Example: 0,0,0, 3,4,0, 3,4,12 gives 5 + 12 = 17.
      for (int i = 3; i + 2 < curve.Length; i += 3)
      {
        double dx = curve[i] - curve[i - 3], dy = curve[i + 1] - curve[i - 2], dz = curve[i + 2] - curve[i - 1];
        length += Math.Sqrt(dx * dx + dy * dy + dz * dz);
      }
      geometry.Length = length;
      SetGeometryState(geometry);
    }

    #endregion

    #region Operators

    public static bool operator ==(StirrupShape a, StirrupShape b)
    {
      // The object casts compare references directly; writing a != null here would call this
      // operator again and recurse without end.
      if ((object)a != null && (object)b != null)
      {
        double TOLERANCE = 1.0e-5;

        // Marks compare by string content, and case matters.
        if (a.Mark != b.Mark)
          return false;

        // Positions are compared component by component within 1e-5 only when both arrays exist;
        // if either is null the check is skipped rather than failed. Both arrays need at least
        // three entries.
        if (a.Position != null && b.Position != null)
        {
          if (System.Math.Abs(a.Position[0] - b.Position[0]) > TOLERANCE)
            return false;
          if (System.Math.Abs(a.Position[1] - b.Position[1]) > TOLERANCE)
            return false;
          if (System.Math.Abs(a.Position[2] - b.Position[2]) > TOLERANCE)
            return false;
        }
        if (a.Direction != null && b.Direction != null)
        {
          if (System.Math.Abs(a.Direction[0] - b.Direction[0]) > TOLERANCE)
            return false;
          if (System.Math.Abs(a.Direction[1] - b.Direction[1]) > TOLERANCE)
            return false;
          if (System.Math.Abs(a.Direction[2] - b.Direction[2]) > TOLERANCE)
            return false;
        }
        // Dimensions follow the same rule: a null on either side skips the check, and otherwise
        // CompareTo must return 0.
        if ((object)a.Dimensions != null && (object)b.Dimensions != null && a.Dimensions.CompareTo(b.Dimensions) != 0)
          return false;

        if (a.Quantity != b.Quantity)
          return false;
        if (a.Variant != b.Variant)
          return false;

        // The last word goes to the == operator of GeometryState on the two states.
        return a.GetGeometryState() == b.GetGeometryState();
      }
      else if ((object)a != null && (object)b == null)
        return false;
      else if ((object)b != null && (object)a == null)
        return false;

      // both NULL
      return true;
    }

    /// <summary>
    /// This is the exact negation of ==, so it uses the same tolerances and null rules.
    /// </summary>
    public static bool operator !=(StirrupShape a, StirrupShape b)
    {
      if (a == b)
        return false;

      return true;
    }

    #endregion

    #region Methods

    /// <summary>
    /// Returns true if the two shapes are equal otherwise false.
    /// The difference from the operator == is that it does not consider the position and the direction.
    /// </summary>
    /// <returns></returns>
    public bool EqualsShape(StirrupShape tmpBarShape)
    {
      // The cast picks the overloaded ==, which for a null right side is true only when
      // tmpBarShape is null as well.
      if (tmpBarShape == (StirrupShape)null)
        return false;

      if (this.Mark != tmpBarShape.Mark)
        return false;

      if ((object)this.Dimensions != null && (object)tmpBarShape.Dimensions != null && this.Dimensions.CompareTo(tmpBarShape.Dimensions) != 0)
        return false;

      if (this.Quantity != tmpBarShape.Quantity)
        return false;

      if (this.Variant != tmpBarShape.Variant)
        return false;

      return this.GetGeometryState() == tmpBarShape.GetGeometryState();
    }

    /// <summary>
    /// Compares the mark, the dimensions and the lengths of the segments of both shapes.
    /// </summary>
    public bool SameSegmentLengths(StirrupShape tmpBarShape)
    {
      // Position, Direction and the full geometry state are not compared here, so two shapes
      // placed differently match if their mark, dimensions, segment lengths, quantity and variant
      // agree.
      if (tmpBarShape == (StirrupShape)null)
        return false;

      if (this.Mark != tmpBarShape.Mark)
        return false;

      if ((object)this.Dimensions != null && (object)tmpBarShape.Dimensions != null && this.Dimensions.CompareTo(tmpBarShape.Dimensions) != 0)
        return false;

      GeometryState Shape_A = this.GetGeometryState();
      GeometryState Shape_B = tmpBarShape.GetGeometryState();
      // The loop indexes both curves with the same point count, so shapes with different orders
      // are rejected before any length is read.
      if (Shape_A.Order != Shape_B.Order)
        return false;

      double TOLERANCE = CoordinateTolerance;
      // The loop compares Order - 1 consecutive point pairs; with an Order of 5 it compares the
      // segments 0-1, 1-2, 2-3 and 3-4.
      for (int i = 0; i < Shape_A.Order - 1; i++)
      {
        double Length_A = REXGeomUtilityBase.GetLength(
          REXGeomUtilityBase.GetXYZ(Shape_A.PrimaryCurve, i),
          REXGeomUtilityBase.GetXYZ(Shape_A.PrimaryCurve, i + 1));
        double Length_B = REXGeomUtilityBase.GetLength(
          REXGeomUtilityBase.GetXYZ(Shape_B.PrimaryCurve, i),
          REXGeomUtilityBase.GetXYZ(Shape_B.PrimaryCurve, i + 1));
        // Example: lengths of 1.000 and 1.0015 differ by 0.0015 and pass, while 1.000 and 1.003
        // fail.
        if (System.Math.Abs(Length_B - Length_A) > TOLERANCE)
          return false;
      }

      // Quantity and Variant are checked after the geometry loop; moving these checks does not
      // change the result.
      if (this.Quantity != tmpBarShape.Quantity)
        return false;

      if (this.Variant != tmpBarShape.Variant)
        return false;

      return true;
    }

    /// <summary>
    /// Compares one coordinate of both shapes; proj selects Y or Z, otherwise X is used.
    /// </summary>
    public bool IsCoordinateClose(StirrupShape tmpBarShape, String proj)
    {
      // Any other value of proj, including null or an empty string, selects X.
      int index = 0;
      if (proj == "Y" || proj == "y")
        index = 1;
      else if (proj == "Z" || proj == "z")
        index = 2;

      // Only the first point of each primary curve is compared. Example: X values of 1.000 and
      // 1.0019 count as close.
      return System.Math.Abs(this.GetGeometryState().PrimaryCurve[index] - tmpBarShape.GetGeometryState().PrimaryCurve[index]) < CoordinateTolerance;
    }

    /// <summary>
    /// Checks whether the offset between both shapes is perpendicular to the start point vector of this shape.
    /// </summary>
    public bool IsPerpendicularTo(StirrupShape tmpBarShape)
    {
      GeometryState own = this.GetGeometryState();
      GeometryState other = tmpBarShape.GetGeometryState();

      double[] direction = new double[3];
      // StartPoint must hold at least three entries.
      direction[0] = own.StartPoint[0];
      direction[1] = own.StartPoint[1];
      direction[2] = own.StartPoint[2];

      double[] offset = new double[3];
      // The offset runs from this shape's first curve point to the other shape's first curve
      // point.
      offset[0] = other.PrimaryCurve[0] - own.PrimaryCurve[0];
      offset[1] = other.PrimaryCurve[1] - own.PrimaryCurve[1];
      offset[2] = other.PrimaryCurve[2] - own.PrimaryCurve[2];

      double dot = REXGeomUtilityBase.MultiplyScalar(direction, offset);
      // Neither vector is normalized, so the 0.001 limit applies to the raw value from
      // MultiplyScalar, not to an angle.
      return System.Math.Abs(dot) < 0.001;
    }

    public bool Save(ref BinaryWriter BinStream)
    {
      GeometryState geometry = this.GetGeometryState();
      // An empty curve writes only a version of 0, which Load reads as no record, and returns
      // false.
      BinStream.Write(geometry.PrimaryCurve.Length > 0 ? FormatVersion : 0);
      if (geometry.PrimaryCurve.Length > 0)
      {
        // This sequence is the record format. Load reads the same fields in the same order, so
        // inserting, removing or reordering a write here needs a matching change there and a new
        // FormatVersion.
        BinStream.Write(geometry.Order);
        WriteArray(BinStream, geometry.PrimaryCurve);
        BinStream.Write(geometry.Degree);
        WriteArray(BinStream, geometry.SecondaryCurve);
        WriteArray(BinStream, geometry.StartTangents);
        WriteArray(BinStream, geometry.EndTangents);
        WriteArray(BinStream, geometry.StartPoint);
        WriteArray(BinStream, geometry.ControlPolygon);
        BinStream.Write(geometry.MinParameter);
        BinStream.Write(geometry.MaxParameter);
        BinStream.Write(geometry.StartIndex);
        BinStream.Write(geometry.EndIndex);
        BinStream.Write(geometry.OriginX);
        // Label sits between OriginX and OriginY, and Load reads it at that same place.
        BinStream.Write(geometry.Label);
        BinStream.Write(geometry.OriginY);
        BinStream.Write(geometry.OriginZ);
        BinStream.Write(geometry.Scale);
        BinStream.Write(geometry.Kind);
        BinStream.Write(geometry.IsValid);
        BinStream.Write(geometry.Length);

        BinStream.Write(this.Mark);

        // Load reads this back with REXSerialization.Deserialize at the same position.
        if ((object)this.Dimensions != null)
          REXSerialization.Serialize(BinStream, this.Dimensions);

        // A null array is written as a count of 0, so Load gives back an empty array, not null.
        WriteArray(BinStream, this.Position);
        WriteArray(BinStream, this.Direction);

        if ((object)this.Placement != null)
        {
          // Each placement vector is written inline as a count followed by its values, the same
          // layout WriteArray uses.
          BinStream.Write(this.Placement.BasisX.Length);
          foreach (double BasisX in this.Placement.BasisX)
          {
            BinStream.Write(BasisX);
          }

          BinStream.Write(this.Placement.BasisY.Length);
          foreach (double BasisY in this.Placement.BasisY)
          {
            BinStream.Write(BasisY);
          }

          BinStream.Write(this.Placement.BasisZ.Length);
          foreach (double BasisZ in this.Placement.BasisZ)
          {
            BinStream.Write(BasisZ);
          }

          BinStream.Write(this.Placement.Origin.Length);
          foreach (double Origin in this.Placement.Origin)
          {
            BinStream.Write(Origin);
          }
        }

        // These come last because Load reads them only for version 2 and above.
        BinStream.Write(this.Quantity);
        BinStream.Write(this.Variant);

        return true;
      }

      return false;
    }

    public bool Load(ref BinaryReader BinStream)
    {
      int VersionNo = BinStream.ReadInt32();
      // A version of 0 or below is the empty-curve marker from Save; nothing more is read and the
      // shape is unchanged.
      if (VersionNo > 0)
      {
        int NoInArray;

        // The current state is filled and then set back, so for version 1 records ControlPolygon
        // keeps whatever the shape held before.
        GeometryState geometry = this.GetGeometryState();
        geometry.Order = BinStream.ReadInt32();
        geometry.PrimaryCurve = ReadArray(BinStream);
        geometry.Degree = BinStream.ReadInt32();
        geometry.SecondaryCurve = ReadArray(BinStream);
        geometry.StartTangents = ReadArray(BinStream);
        geometry.EndTangents = ReadArray(BinStream);
        geometry.StartPoint = ReadArray(BinStream);
        if (VersionNo > 1)
          geometry.ControlPolygon = ReadArray(BinStream);
        geometry.MinParameter = BinStream.ReadDouble();
        geometry.MaxParameter = BinStream.ReadDouble();
        geometry.StartIndex = BinStream.ReadInt32();
        geometry.EndIndex = BinStream.ReadInt32();
        geometry.OriginX = BinStream.ReadDouble();
        geometry.Label = BinStream.ReadString();
        geometry.OriginY = BinStream.ReadDouble();
        geometry.OriginZ = BinStream.ReadDouble();
        geometry.Scale = BinStream.ReadDouble();
        geometry.Kind = BinStream.ReadInt32();
        geometry.IsValid = BinStream.ReadBoolean();
        geometry.Length = BinStream.ReadDouble();
        this.SetGeometryState(geometry);

        this.Mark = BinStream.ReadString();
        this.Dimensions = (REXRebarShapeDimensions)REXSerialization.Deserialize(BinStream);

        this.Position = ReadArray(BinStream);
        this.Direction = ReadArray(BinStream);

        // A fresh transform receives the stored counts as they are. Each loop writes into the
        // arrays that the new TransformDbl holds, so a count past their length throws.
        this.Placement = new TransformDbl();

        NoInArray = BinStream.ReadInt32();
        for (int i = 0; i < NoInArray; i++)
          this.Placement.BasisX[i] = BinStream.ReadDouble();

        NoInArray = BinStream.ReadInt32();
        for (int i = 0; i < NoInArray; i++)
          this.Placement.BasisY[i] = BinStream.ReadDouble();

        NoInArray = BinStream.ReadInt32();
        for (int i = 0; i < NoInArray; i++)
          this.Placement.BasisZ[i] = BinStream.ReadDouble();

        NoInArray = BinStream.ReadInt32();
        for (int i = 0; i < NoInArray; i++)
          this.Placement.Origin[i] = BinStream.ReadDouble();

        // Versions 2 and 3 are read the same way; only version 1 lacks these two fields.
        if (VersionNo > 1)
        {
          this.Quantity = BinStream.ReadInt32();
          this.Variant = BinStream.ReadInt32();
        }
        else
        {
          this.Quantity = 0;
          this.Variant = 0;
        }

        return true;
      }
      else
      {
        return false;
      }
    }

    /// <summary>
    /// Collects the non zero shape dimensions by their letters.
    /// </summary>
    public void GetDimensions(out SortedList<string, double> dimensions)
    {
      // Values at or below 0.0001, including zero and negatives, are left out. Example: A = 250, B
      // = 0 and C = 0.00005 yield only A. Dimensions must not be null.
      double Ctrl = 0.0001;
      dimensions = new SortedList<string, double>();

      if (this.Dimensions.A > Ctrl)
        dimensions.Add("A", this.Dimensions.A);
      if (this.Dimensions.B > Ctrl)
        dimensions.Add("B", this.Dimensions.B);
      if (this.Dimensions.C > Ctrl)
        dimensions.Add("C", this.Dimensions.C);
      if (this.Dimensions.D > Ctrl)
        dimensions.Add("D", this.Dimensions.D);
      if (this.Dimensions.E > Ctrl)
        dimensions.Add("E", this.Dimensions.E);
      if (this.Dimensions.F > Ctrl)
        dimensions.Add("F", this.Dimensions.F);
      if (this.Dimensions.G > Ctrl)
        dimensions.Add("G", this.Dimensions.G);
      if (this.Dimensions.H > Ctrl)
        dimensions.Add("H", this.Dimensions.H);
      if (this.Dimensions.J > Ctrl)
        dimensions.Add("J", this.Dimensions.J);
      if (this.Dimensions.K > Ctrl)
        dimensions.Add("K", this.Dimensions.K);
      if (this.Dimensions.L > Ctrl)
        dimensions.Add("L", this.Dimensions.L);
      if (this.Dimensions.O > Ctrl)
        dimensions.Add("O", this.Dimensions.O);
      if (this.Dimensions.R > Ctrl)
        dimensions.Add("R", this.Dimensions.R);
      if (this.Dimensions.Z > Ctrl)
        dimensions.Add("Z", this.Dimensions.Z);
    }

    /// <summary>
    /// Writes the length first and then each value; a null array becomes a lone count of 0.
    /// </summary>
    private static void WriteArray(BinaryWriter BinStream, double[] values)
    {
      if (null != values)
      {
        BinStream.Write(values.Length);
        foreach (double item in values)
        {
          BinStream.Write(item);
        }
      }
      else
        BinStream.Write(0);
    }

    /// <summary>
    /// Mirrors WriteArray: a count of 0 returns an empty array, and a negative count makes the
    /// array allocation throw OverflowException.
    /// </summary>
    private static double[] ReadArray(BinaryReader BinStream)
    {
      int NoInArray = BinStream.ReadInt32();
      double[] values = new double[NoInArray];

      for (int i = 0; i < NoInArray; i++)
        values[i] = BinStream.ReadDouble();

      return values;
    }

    #endregion
  }
}
