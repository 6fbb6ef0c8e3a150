/*
 * Builds a linear distribution of spring bars along one side of another shape, whose Id is
 * ObjShapeId. Initialization moves the line that the base built into ObjDistributionBorder and
 * keeps only that border's first two points as the distribution line. Draw creates a new object
 * and reads the steel, diameter and cover from the linked shape. It then writes the bar
 * attributes, spring type, distribution vector, border covers, view zones (which fill ObjPoints)
 * and a soft pointer to the shape. After the editor is closed, Finalize runs, and then the linked
 * shape is opened as a spring-top object to receive a soft pointer back to this object's Id.
 */
using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfSpringSide : RbcrRnfDistributionLinear
    {
        /// <summary>
        /// Bar type written by Draw; InitializeProperties sets it to Spring.
        /// </summary>
        private ERbcrBar _eBar;

        public RbcrRnfSpringSide(Int32 topid, RbcrPointArray border, RbcrDistributionZone[] zones)
            : base(topid, border, zones)
        {
            if (!InitializeProperties()) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }

        private Boolean InitializeProperties()
        {
            try
            {
                ObjRnfType = eRBCR_OBJ.eRBCR_OBJ_RBCR_SHAPE_SPRING_SIDE;
                _eBar = ERbcrBar.Spring;
                // The border becomes a copy of the line the base built, and the line is rebuilt
                // from the border's first two points.
                ObjDistributionBorder = new RbcrPointArray(ObjDistributionLine);
                ObjDistributionLine = new RbcrPointArray();
                ObjDistributionLine.Add(ObjDistributionBorder[0]);
                ObjDistributionLine.Add(ObjDistributionBorder[1]);
                // With no cover set, DrawSetCovers fills in 0.0 for every border point at draw
                // time.
                ObjCover = null;
                return true;
            }
            catch
            { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
        }

        static RbcrRnfSpringSide()
        {
        }
        #region Draw
        /// <summary>
        /// Opens sideid as a spring-top object and writes a soft pointer to topid into it; a zero
        /// for either id sets ParameterZero. Draw passes this object's Id as topid and ObjShapeId
        /// as sideid.
        /// </summary>
        private Boolean DrawSetTopShape(Int32 topid, Int32 sideid)
        {
            if (0 == topid || 0 == sideid)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            IRbcrDotDbEditor ed = null;
            try
            {
                if (!OpenInRbcrEd(out ed, eRBCR_OBJ.eRBCR_OBJ_RBCR_SHAPE_SPRING_TOP, sideid, true)) { return false; }
                IRbcrDotData data = ed.GetData();
                Boolean ret = ED_SetSoftPointer(data, topid);
                ed.Close();
                return ret;

            }
            catch { return false; }
        }
        #endregion
        #region Properties
        /// <summary>
        /// Sets the cover for the side
        /// </summary>
        /// <param name="cover">an array for value cover of each coordinate</param>
        /// <returns>
        /// true if successful. Otherwise, false
        /// </returns>
        public Boolean SetCover(Double[] cover)
        {
            // The values are copied, and true is returned only when there is one value per border
            // point. For example, a 3-value array against 4 border points is still stored, but the
            // method returns false.
            if (null == cover)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                ObjCover = new double[cover.Length];
                cover.CopyTo(ObjCover, 0);
                return ObjCover.Length == ObjDistributionBorder.Count;
            }
            catch { return false; }
        }
        /// <summary>
        /// Sets the same cover for all border points. 
        /// </summary>
        /// <param name="cover">a value for the cover</param>
        /// <returns>
        /// true if successful. Otherwise, false
        /// </returns>
        public Boolean SetCover(Double cover)
        {
            try
            {
                // One copy of the value is stored for each border point, so the array matches the
                // border's count at the time of the call.
                ObjCover = new double[ObjDistributionBorder.Count];
                for (int i = 0; i < ObjCover.Length; i++) { ObjCover[i] = cover; }
                return true;
            }
            catch { return false; }
        }
        /// <summary>
        /// Gets or sets the cover values of the border points
        /// </summary>
        public Double[] Cover
        {
            get { return ObjCover; }
            // The bool from SetCover is dropped, and a null value leaves the existing cover
            // unchanged.
            set { SetCover(value); }
        }
        #endregion
        #region Draw

        /// <summary>
        /// Creates the distribution stirrup in the RbcrEd
        /// </summary>
        /// <returns>
        /// true if successful. Otherwise, false
        /// </returns>
        public override Boolean Draw()
        {
            IRbcrDotDbEditor ed = null;
            try
            {
                // CreateNewInRbcrEd assigns ObjId for the new object.
                if (!CreateNewInRbcrEd(out ed, out ObjId))
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
                    return false;
                }
                IRbcrDotData data = ed.GetData();
                
                // Steel, diameter and cover are taken from the linked shape's bar data.
                RbcrRnfBarData stirrup = new RbcrRnfBarData(ObjShapeId);
                Boolean ret = (null == stirrup) ? false : true;
                ret &= ED_SetBarAttributes(data, _eBar, stirrup.Steel, stirrup.DiameterLabel, stirrup.Cover);
                ret &= ED_SetStirrupType(data, ERbcrStirrup.Spring);
                RbcrVector vect;
                // The distribution vector is written only when GetVector succeeds.
                if (GetVector(out vect)) { ret &= ED_SetDistributionVector(data, vect); }
                ret &= DrawSetCovers(data);
                ret &= ED_SetSpringViewZones(data, vect, ObjZone, ObjDistributionLine[0], out ObjPoints);
                ret &= ED_SetSoftPointer(data, ObjShapeId);
                // The editor is closed before Finalize and DrawSetTopShape, which opens a
                // different object.
                ret &= ed.RefreshObject(); ed.Close();
                
                //  this is a multilevel secondary object
                ret &= Finalize();
                ret &= DrawSetTopShape(Id, ObjShapeId);
                return ret;
            }
            catch (Exception e) { if (null != ed) { ed.Close(); } throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), e, RbcrError.Code); }
        }
        /// <summary>
        /// Writes the border together with one cover per point; when Cover is null, an all-zero
        /// array sized to the border is set first.
        /// </summary>
        private Boolean DrawSetCovers(IRbcrDotData data)
        {
            if (null == data)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (null == Cover)
            {
                double[] tmp = new double[ObjDistributionBorder.Count];
                for (int i = 0; i < tmp.Length; i++) { tmp[i] = 0.0;}
                Cover = tmp;
            }
            return ED_SetDistributionBorder(data, ObjDistributionBorder, Cover);
        }
        #endregion
    }
}
