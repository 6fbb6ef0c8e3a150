/*
 * Defines a round stirrup stored as one centre point plus a radius. Its DrawSetSegmentsAndCovers
 * override writes the Round type (or whatever ObjStirrupType a derived class set), the centre,
 * radius and cover with the first cover flag, and then the lap.
 */
using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfStirrupRound : RbcrRnfStirrup
    {
        private Double _rad;

        #region Create
        public RbcrRnfStirrupRound(String steel, String diam, RbcrPoint pt, Double rad)
            : base(steel, diam, new RbcrPointArray())
        {
            if (!InitializeProperties(pt, rad)) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        static RbcrRnfStirrupRound() { }
        private Boolean InitializeProperties(RbcrPoint pt, Double rad)
        {
            if (null == pt) 
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                ObjStirrupType = ERbcrStirrup.Round;
                ObjIsRound = true;
                ObjPoints = new RbcrPointArray();
                ObjPoints.Add(pt);
                _rad = rad;
                // Both cover arrays are sized to the single point, so index 0, which is used when
                // drawing, exists.
                ObjCoverSegment = new Double[Points.Count];
                ObjHaveCoverSegment = new Boolean[Points.Count];
                return true;
            }
            catch
            { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
        }
        #endregion
        #region Properties
        /// <summary>
        /// Overlap written by ED_SetStirrupRoundLap when the stirrup is drawn.
        /// </summary>
        public Double Lap
        {
            get { return ObjLap; }
            set { ObjLap = value; }
        }

        #endregion
        #region Draw
        protected override Boolean DrawSetSegmentsAndCovers(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (null == data)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            Boolean ret = ED_SetStirrupType(data, ObjStirrupType);
            ret &= ED_SetStirrupRoundPoints(data, Points[0], _rad, ObjCover, ObjHaveCoverSegment[0]);
            ret &= ED_SetStirrupRoundLap(data, ObjLap);
            return ret;
        }
        #endregion
    }
}
