using Autodesk.REX.Common;
using REX.Common;

namespace REX.DSteelConnB2C.Resources.Dialogs
{
    /// <summary>
    /// The main form (REXModuleMainForm) of the beam-to-column shear connection module: the engine puts the pages into MainPanel; the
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
            if (ThisApplication.Context2.Product.Type != REXInterfaceType.GT1)
            {
                return;
            }
            App.Extensions.SteelConnectionExtension ext = (App.Extensions.SteelConnectionExtension)ThisExtension;
            if (ext.GetConnection() == null)
            {
                return;
            }
            ext.GetBeamData().Global.Location.X = Location.X;
            ext.GetBeamData().Global.Location.Y = Location.Y;
            REX.Common.Robot.Layout.RobotLayout.DialogLocation(ext.GetConnection().RobotApp, ref ext.GetBeamData().Global.Location, true);
        }
    }
}
