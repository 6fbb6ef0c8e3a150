namespace REX.Bridges.Common.Geometry
{
    using System.Collections.Generic;

    /// <summary>
    /// A comparer that also rounds: BParameter compares and rounds its values with one.
    /// </summary>
    public interface IBComparer<T> : IEqualityComparer<T>, IComparer<T>, BComparer.IRounderer<T>
    {
    }
}
