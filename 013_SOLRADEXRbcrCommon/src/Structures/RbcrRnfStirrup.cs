/*
 * Defines the common stirrup bar type: it sets the bar type to Stirrup and the stirrup type to
 * FreeShape, and the three-argument constructor passes null for the curve points.
 */
using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfStirrup : RbcrRnfBar
    {
        /// <summary>
        /// Stirrup kind read by derived drawing code; derived constructors replace FreeShape.
        /// </summary>
        protected ERbcrStirrup ObjStirrupType;

        #region Create
        public RbcrRnfStirrup(String steel, String diam, RbcrPointArray pts) : this(steel, diam, pts, null) { }
        public RbcrRnfStirrup(String steel, String diam, RbcrPointArray pts, SortedList<Int32, RbcrPoint> crv)
            : base(steel, diam, pts, crv)
        {
            ObjBarType = ERbcrBar.Stirrup;
            ObjStirrupType = ERbcrStirrup.FreeShape;
        }

        static RbcrRnfStirrup() { }
        #endregion
    }
}
