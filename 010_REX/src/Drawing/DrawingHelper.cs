using System;
using System.Windows.Forms;


namespace Drawing
{
    /// <summary>
    /// Helper methods for RCAD drawing data
    /// </summary>
    static class DrawingHelper
    {
        #region Function Methods
        /// <summary>
        /// Framework to display Rcad ActiveX on the current form.
        /// </summary>
        /// <param name="reporter">Progress reporter to refresh</param>
        /// <param name="rcad">Rcad API</param>
        /// <param name="moveAll">Is arrange reinforcement? True:Draw/False:NoDraw</param>
        public static bool PrepareView(ProgressReporting.ProgressReporter reporter, Rcad.Common.RCADSystem rcad, bool moveAll)
        {
            // False only when an argument is null; otherwise the view steps always run and true is
            // returned.
            bool ret = false;
            if (reporter == null || rcad == null)
            {
                return ret;
            }
            // The order is activate, wait cursor, refresh the progress reporter, zoom to fit, then
            // restore the arrow cursor.
            rcad.Tool.Activate();
            rcad.Tool.MouseWait();
            reporter.OnRefresh();
            rcad.Tool.ZoomAll();

            rcad.Tool.MouseArrrow();
            // Runs after the zoom, so the objects are moved within a view already fitted to them.
            if (moveAll)
            {
                rcad.Tool.MoveAllObj();
            }
            ret = true;
            return ret;
        }

        /// <summary>
        /// Create REX RCADDrawingData object
        /// </summary>
        /// <param name="rcad">RCADSystem object</param>
        /// <param name="elementName">Element Name</param>
        /// <param name="elementQuantity">Element Quantity</param>
        /// <param name="addElem">AddElem</param>
        /// <param name="drawReinforcement">DrawReinforcement</param>
        /// <param name="drawPulledBars">DrawPulledBars</param>
        /// <param name="axisHorizontal">AxisHorizontal</param>
        /// <param name="axisVertical">AxisVertical</param>
        /// <returns>RCADDrawingData object</returns>
        internal static REX.Drawing.RCADDrawingData CreateDrawingData
                    (Rcad.Common.RCADSystem rcad, string elementName, int elementQuantity,
                     bool addElem, bool drawReinforcement, bool drawPulledBars,
                     string axisHorizontal, string axisVertical )
        {
            // The default builder: user positioning stays on, because noUserPositioning is false.
            return BuildDrawingData(rcad, elementName, elementQuantity,
                     addElem, drawReinforcement, drawPulledBars,
                     axisHorizontal, axisVertical, false);
        }

        /// <summary>
        /// Create REX RCADDrawingData object
        /// </summary>
        /// <param name="rcad">RCADSystem object</param>
        /// <param name="elementName">Element Name</param>
        /// <param name="elementQuantity">Element Quantity</param>
        /// <param name="addElem">AddElem</param>
        /// <param name="drawReinforcement">DrawReinforcement</param>
        /// <param name="drawPulledBars">DrawPulledBars</param>
        /// <param name="axisHorizontal">AxisHorizontal</param>
        /// <param name="axisVertical">AxisVertical</param>
        /// <param name="noUserPositioning">Inverse of UserPositioning</param>
        /// <returns>RCADDrawingData object</returns>
        internal static REX.Drawing.RCADDrawingData BuildDrawingData
                    (Rcad.Common.RCADSystem rcad, string elementName, int elementQuantity,
                     bool addElem, bool drawReinforcement, bool drawPulledBars,
                     string axisHorizontal, string axisVertical, bool noUserPositioning)
        {
            // Returns null rather than throwing on a missing system, even though rcad is not read
            // beyond this check.
            if (rcad == null) { return null; }
            // Data setting
            REX.Drawing.RCADDrawingData rcadData = 
                        new REX.Drawing.RCADDrawingData();
            rcadData.AddElem = addElem;
            rcadData.AxisHorizontal = axisHorizontal;
            rcadData.AxisVertical = axisVertical;
            rcadData.DrawReinforcement = drawReinforcement;
            rcadData.DrawPulledBars = drawPulledBars;
            rcadData.ElementName = elementName;
            rcadData.ElementQuantity = elementQuantity;
            // The flag is stored inverted: true in noUserPositioning turns UserPositioning off.
            rcadData.UserPositioning = !noUserPositioning;
            return rcadData;
        }

        /// <summary>
        /// <see cref="CreateDrawingDataFromPrefs(Rcad.Common.RCADSystem, 
        /// string, int, bool, bool, string, string, bool)"/>.
        /// </summary>
        internal static REX.Drawing.RCADDrawingData CreateDefaultDrawingData
                    (Rcad.Common.RCADSystem rcad, string elementName, int elementQuantity,
                       bool addElem, bool drawReinforcement,
                       string axisHorizontal, string axisVertical)
        {
            // Same as CreateDrawingDataFromPrefs with user positioning left on.
            return CreateDrawingDataFromPrefs(rcad, elementName, elementQuantity,
                              addElem, drawReinforcement,
                              axisHorizontal, axisVertical, false);
        }

        /// <summary>
        /// Same as BuildDrawingData, but the pulled-bars setting comes from rcad preferences
        /// instead of a parameter.
        /// </summary>
        internal static REX.Drawing.RCADDrawingData CreateDrawingDataFromPrefs
                    (Rcad.Common.RCADSystem rcad, string elementName, int elementQuantity,
                     bool addElem, bool drawReinforcement,
                     string axisHorizontal, string axisVertical, bool noUserPositioning)
        {
            // Checked here because rcad.Pref is read before BuildDrawingData can run its own null
            // check.
            if (rcad == null) { return null; }
            // Data setting
            return BuildDrawingData(rcad, elementName, elementQuantity,
                     addElem, drawReinforcement, rcad.Pref.RBCR.BarPull,
                     axisHorizontal, axisVertical, noUserPositioning);
        }

        #endregion

        #region Developer mode
        /// <summary>
        /// Framework to check the drawing in developer mode and set whether the extension may close.
        /// </summary>
        /// <param name="extension">REX extension</param>
        /// <param name="rcad">RCADSystem object</param>
        /// <param name="isDeveloperMode">Is developer mode?</param>
        /// <param name="drawingName">Drawing to check</param>
        /// <param name="message">Warning message</param>
        /// <param name="caption">Warning caption</param>
        internal static bool ConfirmClose(REX.Common.REXExtension extension, Rcad.Common.RCADSystem rcad, 
            bool isDeveloperMode, string drawingName, string message, string caption)
        {
            // Developer mode saving...
            if (isDeveloperMode && rcad.Tool.steelDraw.ElementNameExists(drawingName))
            {
                // Closing is blocked only when developer mode is on and the check on drawingName
                // succeeds; in every other case the extension may close.
                MessageBox.Show(message, caption, MessageBoxButtons.OK,
                                              MessageBoxIcon.Warning);
                extension.SetCanClose(false);
                return false;
            }
            else
            {
                extension.SetCanClose(true);
                return true;
            }
        }
        #endregion
    }
}
