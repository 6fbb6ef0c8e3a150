namespace REX.Common.Reinforcement
{
    /// <summary>
    /// Specifies type of the segment
    /// </summary>
    public enum AREXRO3dSegment
    {
        /// <summary>
        /// Null is zero, so a default-initialised segment has no geometric type.
        /// </summary>
        Null = 0,
        Segment = 1,
        Arc = 2,
        Circle = 3,
    }
}
