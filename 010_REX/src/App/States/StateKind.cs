namespace App.States
{
    /// <summary>
    /// Idle is zero, so new state fields start out idle.
    /// </summary>
    enum StateKind
    {
        Idle = 0,
        Active = 1,
        Done = 2,
        // The names below are those the callers use; each has a value of its own.
        Curved = 3,
        Linear = 4,
        New = 5
    }
}
