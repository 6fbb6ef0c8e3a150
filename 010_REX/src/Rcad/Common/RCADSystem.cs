/*
 * Serves as the root service object through which every other RCAD helper reaches the RBCT COM
 * server and the active drawing. The constructor validates the two COM objects, requires the
 * current database mode, then builds the helpers in a fixed order, passing each a reference to
 * this system. Helpers then reach each other and the COM services through the accessors. Debug
 * steps appear as message boxes only when debug mode is on. ReleaseResources closes the bar
 * database and the shape-bar access and is expected to run when the host is done with the system.
 */
using System;
using System.Windows.Forms;
using Rcad.Common.Acad;
using Rcad.Common.Reinforcement;

namespace Rcad.Common
{
    public class RCADSystem
    {
        #region VARIABLES
        RCADPreferences _pref;

        RBCTCOMSERVERLib.RbctRcad _Rcad;
        RBCTCOMSERVERLib.RbctAutoCAD _Acad;
        RBCTCOMSERVERLib.IRbcrDbEditService _db;
        RBCTCOMSERVERLib.IRbctDbEditService _steeldb;

        RCADTrash _trash;
        RCADTool _tool;
        RCADAcadDraw _acaddraw;
        RCADStructure _rstruct;
        RCADDatabaseService _database;  //librarybar database
        RCADShapeBarService _shapebarService; // shape bar database
        bool _debugMode;
        #endregion

        #region CONSTRUCTORS
        public RCADSystem(string _AppID, RBCTCOMSERVERLib.RbctRcad _Rcad, RBCTCOMSERVERLib.RbctAutoCAD _Acad)
            : this(_AppID, _Rcad, _Acad, false)
        {
        }
        
        /// <summary>
        /// Throws before storing anything else when either COM object is null, or when IsCurDbRbcr
        /// does not report 1. Both edit services are fetched before any helper is built, so helpers
        /// that read RBCRService or RBCTService find them set. Pref is still null while the
        /// database and shape-bar services are being constructed, and Rcad stays null until the
        /// last step.
        /// </summary>
        public RCADSystem(string _AppID, RBCTCOMSERVERLib.RbctRcad _Rcad, RBCTCOMSERVERLib.RbctAutoCAD _Acad,bool bDebug)
        {
            this._debugMode =bDebug;
            bool debug = true;
            if (_Rcad == null)
                throw new Exception(RCADTXT.NO_RCAD_OBJ);

            this._Rcad = _Rcad;

            if (_Acad == null)
                throw new Exception(RCADTXT.NO_ACAD_OBJ);

            this._Acad = _Acad;

            //check _mode
            if (_Rcad.IsCurDbRbcr() != 1)
                throw new Exception(RCADTXT.NO_RCAD_OBJ);
            
            this._steeldb  = _Rcad.GetDbEditService();
            this._db = _Rcad.GetReinforcementDbEditService();


            // The local flag only lets the call through; whether a message box actually appears is
            // decided by _debugMode inside ShowDebugMessage.
            if (debug) ShowDebugStep("Bar database service initialization");
            this._database = new RCADDatabaseService(this);


            if (debug) ShowDebugStep("Shape database service initialization");
            this._shapebarService = new RCADShapeBarService(this);

            if (debug) ShowDebugStep("SOLRADEX preferences initialization");
            // Preferences receive the raw COM objects and the debug flag rather than this system.
            this._pref = new RCADPreferences(this._Rcad, this._Acad,bDebug);

            if (debug) ShowDebugStep("Container initialization");
            this._trash = new RCADTrash(this);

            if (debug) ShowDebugStep("Draw methods initialization");
            this._acaddraw = new RCADAcadDraw(this);

            if (debug) ShowDebugStep("Tools initialization");
            this._tool = new RCADTool(this);

            if (debug) ShowDebugStep("Structures initialization");
            this._rstruct = new RCADStructure(this);
        }
        #endregion

        #region ACCESSORS
        public RCADPreferences Pref
        {
            get { return _pref; }
        }

        public RBCTCOMSERVERLib.RbctRcad ObjRcad
        {
            get { return _Rcad; }
        }

        public RBCTCOMSERVERLib.RbctAutoCAD ObjAcad
        {
            get { return _Acad; }
        }

        public RBCTCOMSERVERLib.IRbctAcadDocument ThisDrawing
        {
            // Read on every access, so it follows whichever document is currently active in the
            // AutoCAD object.
            get { return _Acad.ActiveDocument; }
        }

        public RBCTCOMSERVERLib.IRbcrDbEditService RBCRService
        {
            get { return _db; }
        }

        public RBCTCOMSERVERLib.IRbctDbEditService RBCTService
        {
            get { return _steeldb; }
        }

        public RCADTrash Trash
        {
            get { return _trash; }
        }

        public RCADTool Tool
        {
            get { return _tool; }
        }

        public RCADAcadDraw Acad
        {
            get { return _acaddraw; }
        }

        public RCADDatabaseService Database
        {
            get { return _database; }
        }

        public RCADShapeBarService ShapeBar
        {
            get { return _shapebarService; }
        }
        #endregion
        #region METHODS
        internal bool IsDebugMode()
        {
            return _debugMode;
        }
        internal void SetDebugMode(bool value)
        {
            _debugMode = value;
        }
        internal void ShowDebugStep(string s)
        {
            ShowDebugMessage("RCADSystem", s);
        }
        /// <summary>
        /// Shows a modal message box captioned with o, which blocks the caller until it is
        /// dismissed, and does nothing when debug mode is off.
        /// </summary>
        internal void ShowDebugMessage(string o, string s)
        {
            if (IsDebugMode())
            {
                MessageBox.Show(s, o);
            }
        }
        #endregion
        #region IDISPOSABLE
        /// <summary>
        /// The null checks cover a system whose constructor stopped early; the bar database is
        /// closed before the shape-bar COM object is released.
        /// </summary>
        internal void ReleaseResources()
        {
            if(Database!=null)Database.CloseDataBase();
            
            if(ShapeBar!=null)ShapeBar.ReleaseDbAccess();
        }
        #endregion

        #region Structures
        public RCADStructure Rcad
        {
            get { return _rstruct; }
        }
        #endregion
    }
}
