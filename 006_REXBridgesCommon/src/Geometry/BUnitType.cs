/*
 * Defines a fixed set of unit-kind values, each wrapping one interface type passed to the BType
 * base.
 */
namespace REX.Bridges.Common.Geometry
{
  using System;
  using REX.Bridges.Common;
  using REX.Bridges.Common.Geometry;
  using REX.Bridges.Common.Utilities;

  public class BUnitType : BType<IBUnit>
  {
    public static readonly BUnitType Length = new BUnitType(typeof (IBLength));
    public static readonly BUnitType Angle = new BUnitType(typeof (IBAngle));
    public static readonly BUnitType Station = new BUnitType(typeof (IBStation));
    public static readonly BUnitType Percent = new BUnitType(typeof (IBPercent));
    public static readonly BUnitType Text = new BUnitType(typeof (IBText));
    public static readonly BUnitType Number = new BUnitType(typeof (IBNumber));
    public static readonly BUnitType Slope = new BUnitType(typeof (IBSlope));

    /// <summary>
    /// Being protected, the constructor lets only this class and derived classes create instances,
    /// so the static fields above form the set offered here.
    /// </summary>
    protected BUnitType(Type type) : base(type)
    {
    }
  }
}
