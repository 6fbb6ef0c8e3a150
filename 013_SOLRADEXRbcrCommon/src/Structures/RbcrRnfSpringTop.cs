/*
 * Defines a round stirrup that is typed as a spring-top object with the Spring bar and stirrup
 * types. Its geometry and drawing come from RbcrRnfStirrupRound. A null point or other
 * initialization failure makes the constructor throw RbcrException.
 */
using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfSpringTop : RbcrRnfStirrupRound
    {
        /// <summary>
        /// steel, diam, pt and rad go unchanged to the round-stirrup constructor.
        /// </summary>
        public RbcrRnfSpringTop(String steel, String diam, RbcrPoint pt, Double rad)
            : base(steel, diam, pt, rad)
        {
            if (!InitializeProperties()) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }

        private Boolean InitializeProperties()
        {
            try
            {
                ObjRnfType = eRBCR_OBJ.eRBCR_OBJ_RBCR_SHAPE_SPRING_TOP;
                ObjBarType = ERbcrBar.Spring;
                ObjStirrupType = ERbcrStirrup.Spring;
                return true;
            }
            catch
            { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
        }
        static RbcrRnfSpringTop() { }

        #region Draw
        public override Boolean Draw()
        {
            return base.Draw();
        }
        #endregion
    }
}
