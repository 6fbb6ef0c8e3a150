using RobotOM;
using REX.Common;
using SteelConnExtension;
using Autodesk.REX.Common.ObjModel;
using System.Windows.Forms;
using Autodesk.REX.Common;

using IconSet = Autodesk.REX.Common.IconSet;
using MenuItem = Autodesk.REX.Common.MenuItem;
using Menu = Autodesk.REX.Common.Menu;
using ToolBarButton = Autodesk.REX.Common.ToolBarButton;
using ToolBar = Autodesk.REX.Common.ToolBar;
using PopupMenu = Autodesk.REX.Common.PopupMenu;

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
