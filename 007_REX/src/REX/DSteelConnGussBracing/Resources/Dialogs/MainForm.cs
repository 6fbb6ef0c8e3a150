using Autodesk.REX.Common;
using REX.Common;

namespace REX.DSteelConnGussBracing.Resources.Dialogs
{
    /// <summary>
    /// The main form (REXModuleMainForm) of the gusset bracing joint module: the engine puts the pages into MainPanel; the
    /// buttons below send the engine's commands (OK, close, help, about). The extension sets the
    /// title (module name and code name) and, in the analysis program, the position.
    /// </summary>
    public class MainForm : REXModuleMainForm
    {
        public MainForm() { }

        public MainForm(REXExtension Ext)
            : base(Ext)
        {
        }

        /// <summary>
        /// In the analysis program the dialog position is kept in the data and stored with the
        /// model, for the next run.
        /// </summary>
        protected override void OnDialogMoved()
        {
            if (ThisApplication.Context2.Product.Type != REXInterfaceType.RobotAutomTool)
            {
                return;
            }
            SteelConnBracing.BracingExtension ext = (SteelConnBracing.BracingExtension)ThisExtension;
            if (ext.GetRobotSession() == null)
            {
                return;
            }
            ext.GetConnectionData().globalParams.Location.X = Location.X;
            ext.GetConnectionData().globalParams.Location.Y = Location.Y;
            REX.Common.Robot.Layout.RobotLayout.DialogLocation(ext.GetRobotSession().ActiveApplication, ref ext.GetConnectionData().globalParams.Location, true);
        }
    }
}
