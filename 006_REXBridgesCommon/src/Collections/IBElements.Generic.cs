using System.Collections.Generic;

namespace REX.Bridges.Common.Collections
{
    /// <summary>
    /// Element list of one element type that can be bound to a grid.
    /// </summary>
    public interface IBElements<T> : IBElements, IList<T>
    {
    }
}
