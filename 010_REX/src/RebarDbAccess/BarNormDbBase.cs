/*
 * Gives derived classes lazy access to one bar norm database control. The first GetBarNormDbCtrl
 * call creates it through the RCADSystem service, reloads it and caches it in a field; later calls
 * return the cached control without reloading. ReleaseBarNormDbCtrl releases the COM reference if
 * one was created.
 */
using Rcad.Common;
using RBCTCOMSERVERLib;
using REX.Common.Geometry;

namespace RebarDbAccess
{
    internal class BarNormDbBase
    {
        protected RCADSystem RcadSystem;
        protected IRbcrBarNormDbCtrl BarNormDbCtrl;

        protected BarNormDbBase(RCADSystem _sys)
        {
            RcadSystem = _sys;
        }

        protected IRbcrBarNormDbCtrl GetBarNormDbCtrl()
        {
            // Fixed to true, so both debug messages around Reload are always sent.
            bool showDebug = true;
            if (BarNormDbCtrl == null)
            {
                BarNormDbCtrl = RcadSystem.RBCRService.CreateBarNormDbCtrl();
                if (showDebug)
                    RcadSystem.ShowDebugMessage("RCADDB::Constructor", "DB reload");
                BarNormDbCtrl.Reload();
                if (showDebug)
                    RcadSystem.ShowDebugMessage("RCADDB::Constructor", "End of DB reload");
            }
            return BarNormDbCtrl;
        }

        protected void ReleaseBarNormDbCtrl()
        {
            if (BarNormDbCtrl != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject((object)BarNormDbCtrl);
        }
    }
}
