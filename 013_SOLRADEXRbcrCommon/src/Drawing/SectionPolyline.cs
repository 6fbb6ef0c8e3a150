/*
 * Builds a section line from at least two points and a label, and writes it to the editor
 * database. The constructor validates and stores the points and label. Draw creates the new
 * object, sets the label text, writes the points and sets arrow type 1 on the polyline graphics.
 * It then closes the editor and calls Finalize, returning false if any of these steps reports
 * failure. An exception closes the editor and is rethrown as an RbcrException with CanNotDraw.
 */
using System;
using System.Linq;

using SOLRADEX.RbcrCommon.Types;
using SOLRADEX.RbcrCommon.Structures;
using SOLRADEX.RbcrCommon.Main;
using Autodesk.SOLRADEX.Root;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Drawing
{
    /// <summary>
    /// Klasa Polilinii przekroju
    /// </summary>
    class SectionPolyline : RbcrAcadEntity
    {
        #region Constructors and destructor

        /// <summary>
        /// Throws with the code Initialize set, for example IndexOutOfRange for a single point.
        /// </summary>
        public SectionPolyline(RbcrPointArray pts, string lbl)
        {
            if (!this.Initialize(pts, lbl))
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code);
        }

        #endregion

        #region Static fields

        #endregion

        #region Static Properties

        #endregion

        #region Instance fields

        /// <summary>
        /// Holds at least two points, as enforced by Initialize.
        /// </summary>
        private RbcrPointArray pts;
        private string label;

        #endregion

        #region Instance properties

        #endregion

        #region Instance Methods

        /// <summary>
        /// Inicjalizuje pola klasy
        /// </summary>
        private bool Initialize(RbcrPointArray pts, string lbl)
        {
            //parametry != null
            if (null == pts)
            {
                // The label is not checked here. A null or empty label passes construction and
                // only fails later, in ED_SetLabel during Draw.
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // A line needs two points: one point gives IndexOutOfRange, while two or more are
            // accepted.
            if (pts.Count < 2)
            {
                RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
                return false;
            }

            //inicjalizacja
            try
            {
                this.pts = new RbcrPointArray(pts);
                this.label = lbl;

                this.ObjType = eRBCT_OBJ.eRBCT_OBJ_MARK_LINE;

                return true;
            }
            catch
            {
                // Failure building the point array is reported as CanNotCreateObject.
                RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
                return false;
            }
        }

        /// <summary>
        /// Draws section polyline
        /// </summary>
        public override bool Draw()
        {
            // Kept outside the try so the catch can close an editor that was already opened.
            IRbctDotDbEditor openedobj = null;
            try
            {
                //stworzenie w edytorze pracy i pobranie Id nowej polilinii
                if (!this.CreateNewInRbctEd(out openedobj, out this.ObjId))
                    return false;

                //rysowanie = ustawienie pól nowej polilinii...
                IRbctDotData dotdata = openedobj.GetData();

                // The &= chain keeps running the later setters after a failure, but Draw then
                // returns false.
                bool result = this.ED_SetLabel(dotdata, this.label);
                result &= this.ED_SetPoints(dotdata, "RBCT_ATT_SECTION_MARK", pts, 2);

                // Sets arrow type 1 on the polyline graphics attribute of the new object.
                IRbctDotAttribute visibility = dotdata.GetAttribute(eRBCT_ATT.eRBCT_ATT_GRAPH_POLYLINE, -1);
                result &= visibility.SetLongValue(
                    eRBCT_PAR.eRBCT_PAR_ARROW_TYPE,
                    1, -1);

                //zakoczenie tworzenia i zamknicie edytora pracy
                openedobj.Close();

                //... ustawienie pól określonych w klasie bazowej
                result &= this.Finalize();

                // Unlike the setters, the Finalize result is also folded into the return value.
                return result;
            }
            catch (System.Exception ex)
            {
                if (null != openedobj)
                    openedobj.Close();

                //nie wysza wycena, epa
                throw new RbcrException(MethodBase.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotDraw);
            }
        }

        /// <summary>
        /// Sets the frame visibility on the nested 3D text object, then stores the label on the
        /// section-mark attribute.
        /// </summary>
        private bool ED_SetLabel(IRbctDotData obj, string lbl)
        {
            // Null input gives ParameterNull; an empty label gives ParameterZero. Both make Draw
            // return false.
            if (null == obj || null == lbl)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (lbl.Length < 1)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }

            try
            {
                IRbctDotAttribute txt = obj.GetAttribute(eRBCT_ATT.eRBCT_ATT_GRAPH_TEXT, -1);
                IRbctDotData obj3d = txt.GetDataPointerValue(eRBCT_PAR.eRBCT_PAR_GRAPH_TEXT_T3D, -1);

                //nie wiem skd to, czemu i do czego, ale trzeba to ustawi, eby tekst si pojawi
                txt = obj3d.GetAttribute("RBCT_ATT_SECTION_MARK_TEXT", -1);
                // A label is treated as numeric if long.Parse accepts it. For example, "12" sets
                // frame visibility 0 and "A" sets 1. A value too large for a long, such as
                // "99999999999999999999", throws, so it also sets 1.
                bool validate = true;
                try { long.Parse(lbl); }
                catch { validate = false; }
                bool result = txt.SetLongValue(
                    eRBCT_PAR.eRBCT_PAR_FRAME_VISIBILITY,
                    validate ? 0 : 1, -1);

                //ustawienie labela
                txt = obj.GetAttribute(eRBCT_ATT.eRBCT_ATT_LINE_SECT_MARK, -1);
                // The label is stored as a string whether or not it parsed as a number.
                result &= txt.SetStringValue("RBCT_PAR_NUMBER", lbl, -1);

                return result;
            }
            catch { return false; }
        }
        #endregion
    }
}
