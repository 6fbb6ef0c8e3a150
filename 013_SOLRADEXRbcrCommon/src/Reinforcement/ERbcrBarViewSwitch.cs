namespace SOLRADEX.RbcrCommon.Reinforcement
{
    /// <summary>
    /// Przełączniki widoków prętów
    /// </summary>
    enum ERbcrBarViewSwitch : int
    {
        /// <summary>
        /// Numbering starts at 1, so 0 is not a valid switch.
        /// </summary>
        First = 1,
        Second = 2
    }
}
