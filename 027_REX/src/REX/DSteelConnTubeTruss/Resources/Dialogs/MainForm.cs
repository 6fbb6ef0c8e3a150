using Autodesk.REX.Common;
using REX.Common;

namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    /// <summary>
    /// The main form (REXModuleMainForm) of the tube truss joint module: the engine puts the pages into MainPanel; the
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
            if (ThisApplication.Context2.Product.Type != REXInterfaceType.TS)
            {
                return;
            }
            SteelConnExtension.TubeTrussExtension ext = (SteelConnExtension.TubeTrussExtension)ThisExtension;
            if (ext.GetRobotConnector() == null)
            {
                return;
            }
            ext.GetTubeData().global.Location.X = Location.X;
            ext.GetTubeData().global.Location.Y = Location.Y;
            REX.Common.Robot.Layout.RobotLayout.DialogLocation(ext.GetRobotConnector().Application, ref ext.GetTubeData().global.Location, true);
        }
    }
}
