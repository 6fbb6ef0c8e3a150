using REX.Common;

namespace ResultsStorage
{
    /// <summary>
    /// The results of the end-plate joint extension. The joint's checks are made by the host
    /// program, so the store keeps no values of its own; it gives the engine the results object
    /// it saves and loads with the extension.
    /// </summary>
    internal class ResultsStore : REXResults
    {
        public ResultsStore(REXExtension Ext) : base(Ext)
        {
        }
    }
}
