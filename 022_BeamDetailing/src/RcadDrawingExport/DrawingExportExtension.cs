/*
 * Turns detailing data into a drawing in a connected RCAD/AutoCAD host. ExportToRcad acts only
 * when the host gate reports a connection. It reads drawing settings from the application context
 * into the caller's data list, then builds an RCADSystem and a rebar drawer over it and runs them.
 * Errors at any step are logged, not rethrown.
 */
using System;
using System.Collections;
using Autodesk.REX.Common;
using Rcad.Common;
using REX.Drawing;
using EUnit = Rcad.Common.EUnit;
using RBCTCOMSERVERLib;


namespace RcadDrawingExport
{
    class DrawingExportExtension : REX.Common.REXExtensionObject
    {
        #region Private fields
       
        /// <summary>
        /// Host objects and the drawer are replaced on each connected export call and stay in these
        /// fields afterwards.
        /// </summary>
        RbctRcad rcad;
        RbctAutoCAD autoCad;
        RCADSystem system;
        DrawingViews.DrawingView drawer;
        #endregion

        #region Constructor and Destructor

        public DrawingExportExtension(REX.Common.REXExtension Ext)
            :
            base(Ext)
        {
        }

        #endregion



        #region Interface
        /// <summary>
        /// Draw UDO in RBCT
        /// </summary>
        /// <param name="data"></param>
        public void ExportToRcad(SortedList data)
        {
            try
            {
                // Without a connection the method returns without touching data.
                if (ExtensionGate.DetailingHostGate.IsConnected(ThisExtension))
                {
                    rcad = (RbctRcad)ThisExtension.RCAD.RCad;
                    autoCad = (RbctAutoCAD)ThisExtension.RCAD.AutoCAD;
                    RCADDrawingData drawingData = new RCADDrawingData();
                    REXContext context = ThisExtension.ThisApplication.Context2;
                    drawingData.Read(ref context);

                    // SortedList.Add throws if DRAWINGDATA is already present, so reusing one list
                    // for a second export ends in the catch block.
                    data.Add(@"DRAWINGDATA", drawingData);

                    system = new RCADSystem(@"RBCR", rcad, autoCad);
                    // The drawer is given metres and kilograms as its units.
                    drawer = new RebarDrawing.RebarDrawer(system, data, EUnit.M,EUnit.KG, this);
                    system.Tool.Activate();
                    drawer.Execute();
                    system.Tool.ZoomAll();
                }
            }
            catch(Exception exc)
            {
                // Exceptions are logged with the shared error text and not rethrown, so callers
                // see no failure.
                Logging.Logger.Write("");
                Logging.Logger.Log(Logging.Logger.LogSeverity.Error, Rcad.Common.RCADTXT.GetErrorText(), exc);
            }
        }
	#endregion	
    }



}
