using REX.Common;
using SteelConnExtension;
using REX.Common.Geometry;

namespace REX.DSteelConnTubeTruss.Main
{
    /// <summary>
    /// This class contains all methods related to a truss node structure.
    /// </summary>
    public class Structure : REXExtensionObject
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Ext">The main instance of the extension.</param>
        public Structure(REXExtension Ext)
            : base(Ext)
        {
        }
    }
}
