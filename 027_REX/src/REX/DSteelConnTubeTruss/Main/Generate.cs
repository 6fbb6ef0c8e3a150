using REX.Common;
using SteelConnExtension;


namespace REX.DSteelConnTubeTruss.Main
{
    /// <summary>
    /// This class contains all methods related to the connection's calculation and generation, using Robot Mechanical's extension.
    /// </summary>
    public class Generate : REXExtensionObject
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Ext">The main instance of the extension.</param>
        public Generate(REXExtension Ext)
            : base(Ext)
        {

        }
    }
}
