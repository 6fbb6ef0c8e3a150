/*
 * Launches the rebar-layout run for an RCAD extension, but only when ProductGuard allows the
 * extension. Run wires the extension's RCAD and AutoCAD COM objects into an RCADSystem and stores
 * the drawing data read from the application context in the caller's parameter list. It then
 * builds a RebarLayoutPlacer from both, activates the tool, and has the placer refresh before
 * zooming to all. Debug mode adds message boxes between these steps.
 */
namespace RcadExport
{
	internal class ParameterDialogLauncher : REX.Common.REXExtensionObject
	{
		private bool debugMode;

		private RBCTCOMSERVERLib.RbctRcad rcad;

		private RBCTCOMSERVERLib.RbctAutoCAD autoCad;

		private Rcad.Common.RCADSystem rcadSystem;

		private ProgressReporting.ProgressReporter reporter;

		/// <summary>
		/// Defaults to non-debug mode, so no progress message boxes are shown.
		/// </summary>
		public ParameterDialogLauncher(REX.Common.REXExtension Ext)
			: this(Ext, false)
		{
		}

		public ParameterDialogLauncher(REX.Common.REXExtension Ext, bool DebugMode)
			: base(Ext)
		{
			debugMode = DebugMode;
		}

		public void Run(System.Collections.SortedList a)
		{
			bool flag = true;
			try
			{
				if (debugMode && flag)
				{
					System.Windows.Forms.MessageBox.Show("Export.Run");
				}
				if (ProductGuard.IsAllowed(base.ThisExtension))
				{
					rcad = (RBCTCOMSERVERLib.RbctRcad)base.ThisExtension.RCAD.RCad;
					autoCad = (RBCTCOMSERVERLib.RbctAutoCAD)base.ThisExtension.RCAD.AutoCAD;
					rcadSystem = new Rcad.Common.RCADSystem("RBCR", rcad, autoCad, debugMode);
					REX.Drawing.RCADDrawingData rCADDrawingData = new REX.Drawing.RCADDrawingData();
					Autodesk.REX.Common.REXContext context = base.ThisExtension.ThisApplication.Context2;
					rCADDrawingData.Read(ref context);
					// SortedList.Add throws if "DRAWINGDATA" is already present, so running twice
					// with the same list ends in the catch block below. The placer built next
					// receives this list.
					a.Add("DRAWINGDATA", rCADDrawingData);
					ProgressReporting.ProgressReporter value = new RebarPlacement.RebarLayoutPlacer(rcadSystem, a, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, this, debugMode);
					reporter = value;
					rcadSystem.Tool.Activate();
					if (debugMode && flag)
					{
						System.Windows.Forms.MessageBox.Show("RnfStructure.Draw");
					}
					reporter.OnRefresh();
					if (debugMode && flag)
					{
						System.Windows.Forms.MessageBox.Show("End of RnfStructure.Draw");
					}
					rcadSystem.Tool.ZoomAll();
				}
			}
			catch (System.Exception e)
			{
				// Any failure in the run is logged as an error with the generic RCAD error text
				// rather than propagated to the host.
				Logging.Logger.Write("");
				Logging.Logger.Log(Logging.Logger.LogSeverity.Error, Rcad.Common.RCADTXT.GetErrorText(), e);
			}
		}
	}
}
