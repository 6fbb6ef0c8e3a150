namespace FormworkApi
{
    /// <summary>
    /// The detailing-host handler in API context: the same work as
    /// ColumnReinforcement.Detailing.ReinforcementExtension, which draws the column without the dialog.
    /// </summary>
    internal class ApiFormworkContextHandler : ColumnReinforcement.Detailing.ReinforcementExtension
    {
        public ApiFormworkContextHandler(REX.Common.REXExtension Extension)
            : base(Extension)
        {
        }
    }
}
