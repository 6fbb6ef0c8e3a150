/*
 * Defines a rectangular stirrup built as a closed five-point outline from a corner point, a width
 * and a height; a null point sets ParameterNull and makes the constructor throw.
 */
using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfStirrupRectangular : RbcrRnfStirrup
    {
        #region Create
        public RbcrRnfStirrupRectangular(String steel, String diam, RbcrPoint pt, Double width, Double height)
            : base(steel, diam, new RbcrPointArray())
        {
            if (!InitializeProperties(pt, width, height)) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        static RbcrRnfStirrupRectangular() { }
        private Boolean InitializeProperties(RbcrPoint pt, Double width, Double height)
        {
            try
            {
                
                if (null == pt) 
                {
                    RbcrError.Code = ERbcrErrorCode.ParameterNull;
                    return false;
                }
                ObjStirrupType = ERbcrStirrup.Rectangular;
                ObjPoints = new RbcrPointArray();
                ObjPoints.Add(pt);
                // The order is pt, up, across, down and back to pt. For example, pt (0,0) with
                // width 200 and height 400 gives (0,0), (0,400), (200,400), (200,0), (0,0).
                // Because the first and last points match, the list counts as closed in
                // ShiftEndStirrup.
                ObjPoints.Add(pt + new RbcrVector(0.0, height, 0.0));
                ObjPoints.Add(pt + new RbcrVector(width, height, 0.0));
                ObjPoints.Add(pt + new RbcrVector(width, 0.0, 0.0));
                ObjPoints.Add(pt);
                return true;
            }
            catch
            { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
        }
        #endregion
    }
}
