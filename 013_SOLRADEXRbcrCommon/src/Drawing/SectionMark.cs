/*
 * Builds a section mark attached to an owner object and writes it into the editor database as a
 * two-way link. The constructor validates the owner id, point and label and stores them; it throws
 * if validation fails. Draw creates the new object and sets its pointer to the owner and its
 * description location. It then closes the editor and calls Finalize. Last, it opens the owner and
 * points it back at this mark's Id. Setter failures make Draw return false, while exceptions
 * become an RbcrException with CanNotDraw.
 */
using SOLRADEX.RbcrCommon;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Structures;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Root;
using System;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Drawing
{
    /// <summary>
    /// Klasa punktu przekroju
    /// </summary>
    class SectionMark : RbcrAcadEntity
    {
        #region Constructors and destructor

        /// <summary>
        /// Konstruktor
        /// </summary>
        public SectionMark(int markid, RbcrPoint pt, string lbl)
        {
            // The first argument is stored as ownerId. The thrown exception carries whatever code
            // Initialize left in RbcrError.Code.
            if (!this.Initialize(markid, pt, lbl))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code);
        }

        #endregion

        #region Static fields

        #endregion

        #region Static Properties

        #endregion

        #region Instance fields

        /// <summary>
        /// The position written to the section description when the mark is drawn.
        /// </summary>
        private RbcrPoint point;
        private string label;

        /// <summary>
        /// Id of the object this mark is attached to. Initialize rejects zero, so a drawn mark
        /// always has a nonzero owner.
        /// </summary>
        private int ownerId;

        #endregion

        #region Instance properties

        #endregion

        #region Instance Methods

        /// <summary>
        /// Inicjalizuje pola klasy
        /// </summary>
        private bool Initialize(int ownerid, RbcrPoint pt, string lbl)
        {
            //parametry != null
            if (null == pt || null == lbl)
            {
                // Null checks run before the zero checks, so a null label reports ParameterNull,
                // not ParameterZero.
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // An empty label counts as zero input, even though Draw never writes the label.
            if (ownerid == 0 || lbl.Length < 1)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }

            try
            {
                this.ownerId = ownerid;
                // Stores a new RbcrPoint built from pt rather than the caller's instance.
                this.point = new RbcrPoint(pt);
                this.label = lbl;

                this.ObjType = eRBCT_OBJ.eRBCT_OBJ_MARK;

                return true;
            }
            catch { return false; }
        }

        /// <summary>
        /// Draws section mark
        /// </summary>
        public override bool Draw()
        {
            // Declared outside the try so the catch can close the editor if an exception is thrown
            // after it was opened.
            IRbctDotDbEditor openedobj = null;
            try
            {
                //stworzenie w edytorze pracy i pobranie Id nowego przekroju
                if (!this.CreateNewInRbctEd(out openedobj, out this.ObjId))
                    return false;

                //rysowanie = ustawienie pól nowego przekroju...

                //znacznik pracy - lincznik, ktrego value == id obiektu, do którego go przyczpiono
                IRbctDotData dotdata = openedobj.GetData();
                // The &= chain runs every setter even after one fails; any failure makes Draw
                // return false.
                bool result = this.ED_SetPointer(dotdata, this.ownerId);
                result &= this.ED_SetPoint(dotdata, this.point);

                //zakoczenie tworzenia i zamknicie edytora pracy
                openedobj.Close();
                // The back-link below uses this.Id, read after Finalize has run and the editor is
                // closed.
                this.Finalize();

                //... ustawienie znacznika pracy w obiekcie, do którego zosta ten przekrój przyczepiony
                result &= this.SetPointerInRbctEd(this.Id, this.ownerId);

                return result;
            }
            catch (System.Exception ex)
            {
                // Closes the editor before rethrowing, so a failed draw does not leave the object
                // open.
                if (null != openedobj)
                    openedobj.Close();

                //nie wysza wycena, epa
                throw new RbcrException(MethodBase.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotDraw);
            }
        }

        /// <summary>
        /// Opens the object with id markid (Draw passes ownerId) as a mark-line object and sets its
        /// pointer to objid. Either id being zero returns false with ParameterZero.
        /// </summary>
        private bool SetPointerInRbctEd(int objid, int markid)
        {
            if (objid == 0 || markid == 0)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }

            IRbctDotDbEditor openedobj = null;
            try
            {
                if (!this.OpenInRbctEd(out openedobj, eRBCT_OBJ.eRBCT_OBJ_MARK_LINE, markid, true))
                    return false;

                IRbctDotData ownerdata = openedobj.GetData();
                bool result = this.ED_SetPointer(ownerdata, objid);

                openedobj.Close();

                return result;
            }
            catch { return false; }
        }

        /// <summary>
        /// Writes pt into the location parameter of the section description attribute. Any
        /// exception returns false without setting an error code.
        /// </summary>
        private bool ED_SetPoint(IRbctDotData obj, RbcrPoint pt)
        {
            //parametry != null
            if (null == obj || null == pt)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                //położenie opisu
                IRbctDotAttribute loc = obj.GetAttribute("RBCT_ATT_SECTION_DESC", -1);
                return loc.SetPoint3dValue(
                    eRBCT_PAR.eRBCT_PAR_LOCATION_P1,
                    pt.asDotPoint3d(), -1);
            }
            catch { return false; }
        }
        #endregion
    }
}
