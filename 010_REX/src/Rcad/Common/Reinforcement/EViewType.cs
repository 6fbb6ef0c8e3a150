namespace Rcad.Common.Reinforcement
{
    /// <summary>
    /// Směr pohledu na rovinné nebo 3D zobrazení prutu
    /// </summary>
    public enum EViewType
    {
        /// <summary>
        /// 3D 
        /// </summary>
        I_VIEW_X = 0,

        /// <summary>
        /// 3D
        /// </summary>
        I_VIEW_Y = 1,

        /// <summary>
        /// 3D
        /// </summary>
        I_VIEW_FREE = 3
    }
}
