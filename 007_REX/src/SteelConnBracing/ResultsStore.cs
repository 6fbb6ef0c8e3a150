using REX.Common;

namespace SteelConnBracing
{
    /// <summary>
    /// The results store of the gusset bracing extension. The module computes nothing itself (the
    /// analysis program designs the joint), so the store holds no values of its own: it carries the
    /// results version, and loads and saves through the engine's REXResults.
    /// </summary>
    internal class ResultsStore : REXResults
    {
        public ResultsStore(REXExtension Ext)
            : base(Ext)
        {
            VersionCurrent = 1L;
        }
    }
}
