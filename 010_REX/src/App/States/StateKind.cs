namespace App.States
{
    /// <summary>
    /// Idle is zero, so new state fields start out idle.
    /// </summary>
    enum StateKind
    {
        Idle = 0,
        Active = 1,
        Done = 2
    }
}
