using REX.Common;
using SteelConnExtension;


namespace REX.DSteelConnTubeTruss.Main
{
    /// <summary>
    /// This class manages data regarding selected bars.
    /// </summary>
    public class DataBar : REXExtensionObject
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Ext">The main instance of the extension.</param>
        public DataBar(REXExtension Ext)
            : base(Ext)
        {
        }
    }
}
