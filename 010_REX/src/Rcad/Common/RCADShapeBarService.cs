/*
 * Wraps lazy access to the bar-shape database that RCADSystem's RBCRService creates, applying
 * shapes by ID and releasing the COM object when RCADSystem.ReleaseResources calls
 * ReleaseDbAccess.
 */
using System.Runtime.InteropServices;

namespace Rcad.Common
{
    public class RCADShapeBarService
    {
        private RCADSystem _sys;
        private RBCTCOMSERVERLib.IRbcrBarShapeDbAccess _barDb = null;
        internal RCADShapeBarService(RCADSystem _sys)
        {
            this._sys = _sys; 
        }

        private void InitializeDataBase()
        {
            _barDb = _sys.RBCRService.CreateBarShapeDbAccess();
        }

        internal void ApplyBarShape(long id)
        {
            // The access object is created on first use, so RBCRService must already be set by the
            // time ApplyBarShape runs.
            if (_barDb == null) InitializeDataBase();
            _barDb.SetBarShape((int)id,1);        
        }

        internal void ReleaseDbAccess()
        {        
            if (_barDb != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(_barDb);        
        }
    }
}
