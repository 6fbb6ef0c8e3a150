namespace SourceAdapters
{
    /// <summary>
    /// The side of the bar type lookup that decides whether a run may go ahead and where the bar
    /// database and the rebar plug-in lie; the handlers cast the lookup to it.
    /// </summary>
    internal interface IOperationGuard
    {
    }
}
