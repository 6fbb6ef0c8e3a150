namespace REX.Common.Robot.Reinforcement
{
    /// <summary>
    /// The numbering starts at one, so zero is not a named code.
    /// </summary>
    public enum eRobotRnfCode
    {
        PN = 1,

        BA = 2,

        /// <summary>
        /// British norm sign
        /// </summary>
        BS = 3
    }
}
