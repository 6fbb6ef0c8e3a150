namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// The editing styles of <see cref="IBParameter"/>.
    /// </summary>
    public enum BParameterEditType
    {
        /// <summary>
        /// Text box.
        /// </summary>
        EditBox,
        /// <summary>
        /// Edit control on a datagridview cell.
        /// </summary>
        DataGridView
    }
}
