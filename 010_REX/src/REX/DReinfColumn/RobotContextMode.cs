namespace REX.DReinfColumn
{
    /// <summary>
    /// The default value is the geometry definition state.
    /// </summary>
    public enum RobotContextMode
    {
        /// <summary>
        /// Program is in the definition geometric state
        /// </summary>
        eGEOM_DEFINITION = 0,

        /// <summary>
        /// Program is launched in reinforcement parameterization state
        /// </summary>
        eREINFORCEMENT_PARAM = 1
    }
}
