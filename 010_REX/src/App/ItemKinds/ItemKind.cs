using System;

namespace App.ItemKinds
{
    /// <summary>
    /// Unset is zero, so an uninitialised field reads as Unset.
    /// </summary>
    enum ItemKind
    {
        Unset = 0,
        Single = 1,
        Pair = 2,
        Group = 3
    }
}
