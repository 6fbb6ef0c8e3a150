using Autodesk.REX.Common;
using REX.Common;

namespace REX.DSteelConnB2G.Resources.Dialogs
{
    /// <summary>
    /// The main form (REXModuleMainForm) of the beam-to-girder connection module: the engine puts the pages into MainPanel; the
    /// buttons below send the engine's commands (OK, close, help, about). The extension sets the
    /// title (module name and code name) and, in the analysis program, the position.
    /// </summary>
    internal class MainForm : REXModuleMainForm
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
            if (ThisApplication.Context2.Product.Type != REXInterfaceType.REXRobot_SteelConnections)
            {
                return;
            }
            App.SteelConnection.SteelConnectionExtension ext = (App.SteelConnection.SteelConnectionExtension)ThisExtension;
            if (ext.GetModel() == null)
            {
                return;
            }
            ext.GetJointData().Global.Location.X = Location.X;
            ext.GetJointData().Global.Location.Y = Location.Y;
            REX.Common.Robot.Layout.RobotLayout.DialogLocation(ext.GetModel().Application, ref ext.GetJointData().Global.Location, true);
        }
    }
}
