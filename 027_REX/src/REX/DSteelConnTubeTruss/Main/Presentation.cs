using RobotOM;
using REX.Common;
using SteelConnExtension;
using System.Windows.Forms;
using Autodesk.REX.Common;


namespace REX.DSteelConnTubeTruss.Main
{
    /// <summary>
    /// This class manages all methods related to the connection's representation. The work planes are generated and deleted in this class.
    /// </summary>
    public class Presentation : REXExtensionObject
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Ext">The main instance of the extension.</param>
        public Presentation(REXExtension Ext)
            : base(Ext)
        {
        }
    }
}
