namespace REX.API.Reinforcement.WallCorner
{
    /// <summary>
    /// Joint of two walls at a corner; LShape is zero and so is the default.
    /// </summary>
    public enum JointType
    {
        LShape = 0,
    }
}
