using System;
using SOLRADEX.RbcrCommon.Main;
using Autodesk.SOLRADEX.Common;
using System.Reflection;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;
using Autodesk.SOLRADEX.Root;
using System.Collections.Generic;
using SOLRADEX.RbcrCommon.Structures;
using System.Collections;

namespace SOLRADEX.RbcrCommon.Structures
{
    ///<summary>
    /// Abstract entity class.
    ///</summary>
    public abstract class RbcrEntity : RbcrBaseEntity
    {
        #region protected members
        /// <summary>
        /// Object area
        /// </summary>
        protected string ObjArea;
        /// <summary>
        /// Object color
        /// </summary>
        protected eRBCT_ACADCOLOR ObjColor = eRBCT_ACADCOLOR.BYLAYER;
        /// <summary>
        /// Flag is drawn
        /// </summary>
        protected bool ObjIsDrawn;
        /// <summary>
        /// Boundary.
        /// </summary>
        protected RbcrBoundary ObjBoundary;
        /// <summary>
        /// Object layer index
        /// </summary>
        protected eRBCT_RCADLAYER ObjLayer;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public RbcrEntity()
        {
            // Construction fails through RbcrException carrying the code set during
            // initialisation.
            if (!InitializeEntity())
                throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrError.Code.ToString(), RbcrError.Code);
        }

        #region protected methods
        /// <summary>
        /// Init entity properties (called from the constructor).
        /// </summary>
        /// <returns></returns>
        private bool InitializeEntity()
        {
            try
            {
                // Every entity starts in the default area from RbcrBin.
                Area = RbcrBin.DefaultArea;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Calculate boundaries of one entity.
        /// </summary>
        /// <returns></returns>
        protected virtual bool SetBoundary()
        {
            try
            {
                // The cached box is cleared first, so a failure leaves Boundary null and the next
                // read recalculates it.
                ObjBoundary = null;
                if (false == IsDrawn)
                {
                    RbcrError.Code = ERbcrErrorCode.ObjNotDrawn;
                    return false;
                }
                // The boundary comes from the drawn object in RCAD, so it requires IsDrawn and a
                // valid Id.
                bool bres = RbcrSys.Boundary.GetBoundary(Id, out ObjBoundary);
                return bres;
            }
            catch (Exception)
            {
                RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
                return false;
            }
        }
        /// <summary>
        /// Calculate boundary for more entities.
        /// </summary>
        /// <param name="entList"></param>
        /// <returns></returns>
        protected virtual bool SetBoundary(IList<RbcrEntity> entList)
        {
            try
            {
                ObjBoundary = null;
                if (false == IsDrawn)
                {
                    RbcrError.Code = ERbcrErrorCode.ObjNotDrawn;
                    return false;
                }
                if (entList == null)
                {
                    RbcrError.Code = ERbcrErrorCode.ParameterNull;
                    return false;
                }
                // An empty list is a failure that sets no error code.
                if (entList.Count == 0)
                {
                    return false;
                }
                // The box grows from the corners of every member. Members with no boundary are
                // skipped, so a list where every member lacks a boundary still yields a non-null
                // box.
                ObjBoundary = new RbcrBoundary();
                for (int i = 0; i < entList.Count; i++)
                {
                    RbcrBoundary bnd = entList[i].Boundary;
                    if (bnd != null)
                    {
                        ObjBoundary.Update(bnd.Min);
                        ObjBoundary.Update(bnd.Max);
                    }
                }
                // This is always true at this point; real failures are returned earlier or through
                // the catch.
                return (null != ObjBoundary);
            }
            catch
            {
                return false;
            }
        }
        #endregion

        #region public methods
        /// <summary>
        /// Draw entity.
        /// </summary>
        public abstract bool Draw();
        #endregion

        #region public properties
        /// <summary>
        /// Entity area
        /// </summary>
        public string Area
        {
            get { return ObjArea; }
            set { ObjArea = value; }
        }
        /// <summary>
        /// Is drawn flag
        /// </summary>
        public bool IsDrawn
        {
            get { return ObjIsDrawn; }
            set { ObjIsDrawn = value; }
        }
        /// <summary>
        /// Bounding box
        /// </summary>
        public RbcrBoundary Boundary
        {
            get
            {
                // The boundary is calculated lazily on first read and then cached. Only the
                // single-entity overload is used here, so a boundary from a list must be set by
                // calling the list overload explicitly.
                if (ObjBoundary == null)
                    if (false == SetBoundary())
                        return null;
                return ObjBoundary;
            }
        }
        /// <summary>
        /// Layer index
        /// </summary>
        public eRBCT_RCADLAYER Layer
        {
            get { return ObjLayer; }
            set { ObjLayer = value; }
        }
        /// <summary>
        /// Entity color
        /// </summary>
        public eRBCT_ACADCOLOR Color
        {
            get { return ObjColor; }
            set { ObjColor = value; }
        }
        /// <summary>
        /// Entity Dim size information.
        /// </summary>
        public Rbcr3DItem Dim
        {
            get
            {
                if (Boundary == null)
                    return null;
                return Boundary.Dim;
            }
        }
        #endregion
    }
    /// <summary>
    /// RCAD Bar
    /// </summary>
    public class RbcrRnfBar : RbcrRnfBarEntity
    {
        /// <summary>
        /// Create bar from id.
        /// </summary>
        /// <param name="shapeid"></param>
        public RbcrRnfBar(int shapeid): base(shapeid) { }
        /// <summary>
        /// Constructor bar with name and points.
        /// </summary>
        /// <param name="steel"></param>
        /// <param name="diam"></param>
        /// <param name="pts"></param>
        public RbcrRnfBar(string steel, string diam, RbcrPointArray pts)
            : base(ERbcrBar.Bar, steel, diam, pts) { }
        /// <summary>
        /// Constructor bar with name, points and bearing points.
        /// </summary>
        /// <param name="steel"></param>
        /// <param name="diam"></param>
        /// <param name="pts"></param>
        /// <param name="crv"></param>
        public RbcrRnfBar(string steel, string diam, RbcrPointArray pts, SortedList<int, RbcrPoint> crv)
            : base(ERbcrBar.Bar, steel, diam, pts, crv) { }

        #region public methods
        /// <summary>
        /// Draw the bar.
        /// </summary>
        /// <returns></returns>
        public override bool Draw()
        {
            IRbcrDotDbEditor ed = null;
            try
            {
                // Creating the RCAD object also assigns ObjId, which the later steps depend on.
                if (false == CreateNewInRbcrEd(out ed, out ObjId))
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotDraw;
                    return false;
                }

                IRbcrDotData data = ed.GetData();
                // The steps continue after a failure so the editor always reaches Close. The
                // result is false if any step failed.
                bool bFlagRes = (0 != Id);
                bFlagRes &= DrawBarInitialize(ed, data);
                bFlagRes &= ED_SetBarAttributes(data, BarType, Steel, DiameterLabel, Cover);
                bFlagRes &= DrawSetSegmentsAndCovers(ed, data);
                // The hook lengths must be computed before they are written by ED_SetBarHooks.
                SetHooksLength();
                bFlagRes &= ED_SetBarHooks(data, HookStartRad, HookEndRad, HookStartLength, HookEndLength);
                bFlagRes &= DrawBarFinalize(ed, data);
                // The editor is closed before Finalize.
                ed.Close();

                bFlagRes &= Finalize();
                return bFlagRes;
            }
            catch (Exception ex)
            {
                // The editor is closed, then the error is rethrown wrapped together with the
                // current error code.
                if (ed != null)
                    ed.Close();
                throw new RbcrException(MethodBase.GetCurrentMethod(), ex, RbcrError.Code);
            }
        }

        #region virtual methods
        /// <summary>
        /// Set cover segment for individual points of the bar and overall cover. 
        /// </summary>
        /// <param name="ed"></param>
        /// <param name="data"></param>
        /// <returns></returns>
        protected virtual bool DrawSetSegmentsAndCovers(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (ed == null || data == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            bool bFlagRes = ED_SetBarSegmentsAndCovers(data, Points, PointsArc, CoverSegment, HaveCoverSegment);
            bFlagRes &= ED_SetBarNodeCover(data, 0, CoverBeg, HaveCoverBeg);
            // The end cover goes on the last node. Points must hold at least one point, or the
            // index becomes -1.
            bFlagRes &= ED_SetBarNodeCover(data, Points.Count - 1, CoverEnd, HaveCoverEnd);
            return bFlagRes;
        }
        /// <summary>
        /// Pre-call the method before the bar is drawn.
        /// </summary>
        /// <param name="ed"></param>
        /// <param name="data"></param>
        /// <returns></returns>
        protected virtual bool DrawBarInitialize(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (ed == null || data == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // The position multiplier is written before any geometry.
            return ED_SetPositionMultiplier(data, PositionMultiplier);
        }
        /// <summary>
        /// Post-call after drawing the bar.
        /// </summary>
        /// <param name="ed"></param>
        /// <param name="data"></param>
        /// <returns></returns>
        protected virtual bool DrawBarFinalize(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (ed == null || data == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            return true;
        }
        #endregion
        #endregion 
    }
}
