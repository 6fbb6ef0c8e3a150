namespace SOLRADEX.RbcrCommon.Types
{
    public enum ERbcrSide
    {
        /// <summary>
        /// ? SVirtual
        /// </summary>
        Null = 0,

        /// <summary>
        /// N = 90?
        /// </summary>
        Top = 1,

        /// <summary>
        /// NE = 45?
        /// </summary>
        TopRight = 2,

        /// <summary>
        /// E = 0?
        /// </summary>
        Right = 3,

        /// <summary>
        /// SE = 315?
        /// </summary>
        BottomRight = 4,

        /// <summary>
        /// S = 270?
        /// </summary>
        Bottom = 5,

        /// <summary>
        /// SW = 225?
        /// </summary>
        BottomLeft = 6,

        /// <summary>
        /// W = 180?
        /// </summary>
        Left = 7,

        /// <summary>
        /// NW = 135?
        /// </summary>
        TopLeft = 8
    }
}
