/*
 * Holds a selection as a settable list of untyped objects.
 */
using System.Collections.Generic;

namespace REX.API.Interfaces
{
    public interface ISelection
    {
        List<object> Objects { get; set; }
    }
}
