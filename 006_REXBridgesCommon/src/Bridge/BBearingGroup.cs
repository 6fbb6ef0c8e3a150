/*
 * Abstract base for bearing elements placed on a support at an offset from the support station,
 * supplying the Revit side that derived bearing types share. Its Revit proxy defaults both core
 * family paths to the bearing path and skips refreshing from the family while the element is still
 * initializing.
 */
using System.Linq;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.ElementCategory;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Base class for all type of bearings.
    /// </summary>
    public abstract class BBearingGroup : BOnSupportElement
    {

        /// <summary>
        /// Creates on support bearings. 
        /// </summary>
        /// <param name="b">Bridge.</param>
        /// <param name="support">Support.</param>
        /// <param name="offsetFromSupportStation">Offset from support station when bearings are placed. </param>
        public BBearingGroup(BBridge b, BSupport support, double offsetFromSupportStation) : base(b, support, offsetFromSupportStation)
		{
  
		}


        public BBearingGroup(SerializationInfo info, StreamingContext context)
		: base(info, context)
		{
 
		}
        /// <summary>
        /// Reported as true for every derived bearing group.
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get { return true; }
        }

        #region Revit Class
        protected override Revit.IBElementRevit NewRevit()
        {
            Revit.IBElementRevit revit = new BBearingGroupRevit(this);

            return revit;
        }

        #region Revit Class
        protected class BBearingGroupRevit : BElementRevit<BBearingGroup>
        {
            private BDefaultPathRevit defFamPath = BDefaultPathsRevit.Bearing;

            public BBearingGroupRevit(BBearingGroup bearings) : base(bearings)
            {

            }

            protected override void UpdateDefaultFamilyPaths()
            {
                this.DefaultBothCore = this.defFamPath;
            }

            /// <summary>
            /// Returns early while the element is initializing, so the family refresh runs only
            /// once setup has finished; after that, the base refresh runs unchanged.
            /// </summary>
            public override void RefreshFromFamily()
            {
                if (this.Element.Initializing)
                    return;

                base.RefreshFromFamily();
            }
        }
        #endregion
        #endregion
    }

}
