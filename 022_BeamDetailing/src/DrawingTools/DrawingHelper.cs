/*
 * Helpers for the drawing step. PrepareView activates the RCAD tool, runs the view under a wait
 * cursor, zooms to everything and can move all objects. The CreateDrawingData methods fill a new
 * RCADDrawingData from their flags, and the WithPrefs variants take the pulled-bars flag from
 * rcad.Pref.RBCR.BarPull. CheckCanClose stops the extension from closing while an axis name it
 * wants to write already exists.
 */
using System.Windows.Forms;





using Autodesk.RO.BarNormDb;

using Autodesk.RO.BarShapeDb;



using Rcad.Common;


namespace DrawingTools

{
  static class DrawingHelper

  {

    public static bool PrepareView(DrawingViews.DrawingView view, RCADSystem rcad, bool moveAllObjects)

    {

      // If the view or the RCAD system is null, the host is left untouched and false is returned.
      if (view == null || rcad == null)

      {

        return false;

      }



      // MouseWait before Execute and the arrow cursor after it bracket the drawing run; ZoomAll
      // comes after Execute so it fits what the view produced.
      rcad.Tool.Activate();

      rcad.Tool.MouseWait();

      view.Execute();

      rcad.Tool.ZoomAll();

      rcad.Tool.MouseArrrow();



      if (moveAllObjects)

      {

        rcad.Tool.MoveAllObj();

      }





      return true;

    }



    internal static REX.Drawing.RCADDrawingData CreateDrawingData( RCADSystem rcad, string elementName, int elementQuantity, bool addElem, bool drawReinforcement, bool drawPulledBars, string axisHorizontal, string axisVertical)

    {

      // Passes noUserPositioning as false, so the data ends up with UserPositioning true.
      return CreateDrawingDataDetailed(rcad, elementName, elementQuantity, addElem, drawReinforcement, drawPulledBars, axisHorizontal, axisVertical, false);

    }



    internal static REX.Drawing.RCADDrawingData CreateDrawingDataDetailed(RCADSystem rcad, string elementName, int elementQuantity, bool addElem, bool drawReinforcement, bool drawPulledBars, string axisHorizontal, string axisVertical, bool noUserPositioning)

    {

      if (rcad == null)

      {

        return null;

      }



      REX.Drawing.RCADDrawingData rcadDrawingData = new REX.Drawing.RCADDrawingData();



      rcadDrawingData.AddElem = addElem;

      rcadDrawingData.AxisHorizontal = axisHorizontal;

      rcadDrawingData.AxisVertical = axisVertical;

      rcadDrawingData.DrawReinforcement = drawReinforcement;

      rcadDrawingData.DrawPulledBars = drawPulledBars;

      rcadDrawingData.ElementName = elementName;

      rcadDrawingData.ElementQuantity = elementQuantity;

      // Stored inverted: passing noUserPositioning true turns user positioning off.
      rcadDrawingData.UserPositioning = !noUserPositioning;



      return rcadDrawingData;

    }



    internal static REX.Drawing.RCADDrawingData CreateDrawingDataWithPrefs( RCADSystem rcad, string elementName, int elementQuantity, bool addElem, bool drawReinforcement, string axisHorizontal, string axisVertical)

    {

      return CreateDrawingDataWithPrefsFlag(rcad, elementName, elementQuantity, addElem, drawReinforcement, axisHorizontal, axisVertical, false);

    }



    internal static REX.Drawing.RCADDrawingData CreateDrawingDataWithPrefsFlag( RCADSystem rcad, string elementName, int elementQuantity, bool addElem, bool drawReinforcement, string axisHorizontal, string axisVertical, bool noUserPositioning)

    {

      if (rcad == null)

      {

        return null;

      }



      // The pulled-bars flag is read from the RCAD preferences instead of being passed in, which
      // is why rcad is checked for null first.
      return CreateDrawingDataDetailed(rcad, elementName, elementQuantity, addElem, drawReinforcement, rcad.Pref.RBCR.BarPull, axisHorizontal, axisVertical, noUserPositioning);

    }



    /// <summary>
    /// Returns false and forbids closing only when doMyAxisToCAD is set and axisName already exists
    /// in the steel drawing; otherwise closing is allowed. rcad is read only in the first case.
    /// </summary>
    internal static bool CheckCanClose( REX.Common.REXExtension Ext, RCADSystem rcad, bool doMyAxisToCAD, string axisName, string message, string caption)

    {

      // Prüfe ob vorhandene Achsen zulässig sind

      if (doMyAxisToCAD && rcad.Tool.steelDraw.ElementNameExists(axisName))

      {

        MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);

        Ext.SetCanClose(false);

        return false;

      }

      Ext.SetCanClose(true);

      return true;

    }

  }

}
