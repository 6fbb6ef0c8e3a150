using REX.Common;

namespace BeamReinforcement
{
    /// <summary>
    /// The results object the extension hands to the framework (GetResults). The beam results
    /// themselves (bars, schedules) are kept in the design data, so this adds nothing to
    /// REXResults.
    /// </summary>
    internal class BeamResults : REXResults
    {
        public BeamResults(REXExtension Ext)
            : base(Ext)
        {
        }
    }
}
