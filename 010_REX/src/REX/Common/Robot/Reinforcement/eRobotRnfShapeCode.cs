namespace REX.Common.Robot.Reinforcement
{
    public enum eRobotRnfShapeCode
    {
        /// <summary>
        /// The international norm.
        /// </summary>
        ISO = 1,
        /// <summary>
        /// American norm, 2009 edition.
        /// </summary>
        ACI_2009 = 2,
        /// <summary>
        /// French norm.
        /// </summary>
        NF = 3,
        /// <summary>
        /// British norm.
        /// </summary>
        BS = 4,
        /// <summary>
        /// The numbering is continuous from ISO to SABS, so a new norm belongs at the end to keep
        /// the existing stored values unchanged.
        /// </summary>
        NS = 5,
        /// <summary>
        /// South-African norm.
        /// </summary>
        SABS = 6
    }
}
