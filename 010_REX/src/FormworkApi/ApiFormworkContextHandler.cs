namespace FormworkApi
{
    /// <summary>
    /// The detailing-host handler in API context: the same work as
    /// ColumnReinforcement3.ReinforcementExtension, which draws the column without the dialog.
    /// </summary>
    internal class ApiFormworkContextHandler : ColumnReinforcement3.ReinforcementExtension
    {
        public ApiFormworkContextHandler(REX.Common.REXExtension Extension)
            : base(Extension)
        {
        }
    }
}
