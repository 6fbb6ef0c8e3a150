namespace REX.Bridges.Common.Bridge.Civil
{
    using REX.Bridges.Common.Bridge.Context;

    /// <summary>
    /// The Civil 3D side of a bridge element (BElementCivil3D&lt;T&gt;).
    /// </summary>
    public interface IBElementCivil3D : IBElementContext
    {
    }
}
