namespace REX.Bridges.Common.Geometry
{
    /// <summary>
    /// Marker of a unit kind: BParameter&lt;T&gt; and BUnitType name their unit by one of these interfaces.
    /// </summary>
    public interface IBUnit
    {
    }

    public interface IBLength : IBUnit
    {
    }

    public interface IBAngle : IBUnit
    {
    }

    public interface IBStation : IBUnit
    {
    }

    public interface IBPercent : IBUnit
    {
    }

    public interface IBText : IBUnit
    {
    }

    public interface IBNumber : IBUnit
    {
    }

    public interface IBSlope : IBUnit
    {
    }
}
