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
        Group = 3,
        // The names below are those the callers use; each has a value of its own.
        Absorb = 4,
        Down = 5,
        First = 6,
        Fourth = 7,
        Inner = 8,
        Left = 9,
        None = 10,
        Outer = 11,
        Right = 12,
        Up = 13
    }
}
