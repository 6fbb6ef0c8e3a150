using REX.Common;
using SteelConnExtension;

namespace REX.DSteelConnTubeTruss.Main
{
    /// <summary>
    /// This class manages data regarding lists columns in user interface.
    /// </summary>
	public class DataColumn : REXExtensionObject
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Ext">The main instance of the extension.</param>
        public DataColumn(REXExtension Ext)
            : base(Ext)
        {
        }
    }
}
