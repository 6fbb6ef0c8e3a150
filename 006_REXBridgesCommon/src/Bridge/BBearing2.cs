/*
 * Models a bearing placed at a given index on a bridge support, with width, height and depth held
 * as lazily created length parameters. The Width, Height and Depth properties go through accessors
 * that use the real parameter only when the element's Parameters collection contains it.
 * OnGetParameters supplies those three parameters after the base ones. Nested classes build the
 * Civil 3D solid from the same named values, location and azimuth, and set the Revit default
 * family path. For the analytical model it adds a vertical line of bearing height ending at its
 * location, plus a bottom point, but only for its own cross-section.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.ElementCategory;

namespace REX.Bridges.Common.Bridge
{
    [System.Serializable]
    public class BBearing2 : BOnSupportElement, REX.Bridges.Common.Bridge.IBCreatableElement
    {
        #region Constructor(s).

        /// <summary>
        /// Creates on support bearings. 
        /// </summary>
        /// <param name="b">Bridge.</param>
        /// <param name="s">Support.</param>
        /// <param name="index">Index ( 0 based ) in the support where the mechanism is. </param>
        public BBearing2(BBridge b, BSupport s, int index) :base(b, s)
		{
            // Kept here because Index is overridden to return this field, and Name shows it.
            this.index = index;

            // Defaults are assigned through the properties, so each value reaches its parameter
            // only if Parameters already contains it; otherwise it is written to the Empty
            // parameter instead.
            this.Height = BDefaultValue.Bridge.BBearing.DefaultBearingHeight;
            this.Depth = BDefaultValue.Bridge.BBearing.DefaultBearingDepth;
            this.Width = BDefaultValue.Bridge.BBearing.DefautlBearingWidth;

        }

        public BBearing2(SerializationInfo info, StreamingContext context)
		: base(info, context)
		{
            // base.Index calls the inherited implementation rather than the override below, so the
            // restored index comes from the base class's own Index.
            this.index = base.Index;
		}
  #endregion

        #region Overided function(s).
        protected override Civil.IBElementCivil3D NewCivil3D()
        {
            Civil.IBElementCivil3D civil3d = new BBearingCivil3D(this);

            return civil3d;            
        }

		protected override void OnInitialized()
		{
 			base.OnInitialized();

			// The Bearing category update runs after base initialization has completed.
			Update(BElementCategory.BElement.Type.Bearing);
		}

        #region Creator Class
        protected class BBearingCivil3D : BElementCivil3D<BBearing2>
        {
            public BBearingCivil3D(BBearing2 bearing2)
                : base(bearing2)
            {

            }

            /// <summary>
            /// Builds a basic bearing solid placed at Location and turned by Azimuth. Width, height
            /// and depth are looked up under the same names the parameters are registered with. The
            /// solid is coloured and added to the bridge entity collection only when the factory
            /// returns one, and the method reports true either way.
            /// </summary>
            public override bool Create()
            {
                var factory = this.Extension.ExtensionCivil.Factory;
                var entitySolid = factory.CreateBearingBasic
                    ( 
                        Element.GetCreateInterfaceValue("Bearings_BearingWidth")
                      , Element.GetCreateInterfaceValue("Bearings_BearingHeight")
                      , Element.GetCreateInterfaceValue("Bearings_BearingDepth")
                      , ExtensionCivil.AsVector3d(Element.Location)
                      , Element.Azimuth
                    );

                if (entitySolid != null)
                {
                    entitySolid.Color = BExCivil3D.AsCivil(BDefaultValue.Extension.Civil3D.Colors.Bearing);

                    factory.CivilBridgeEntity.Add(entitySolid);
                }

                return true;
            }

            public override bool Update()
            {
                return base.Update();
            }
        }
        #endregion


        protected override Revit.IBElementRevit NewRevit()
        {
            Revit.IBElementRevit revit = new BBearingRevit(this);

            return revit;
        }

        #region Revit Class
        protected class BBearingRevit : BElementRevit<BBearing2>
        {
            /// <summary>
            /// Both core family paths default to the bearing path, the same one BBearingGroupRevit
            /// uses.
            /// </summary>
            private BDefaultPathRevit defFamPath = BDefaultPathsRevit.Bearing;

            public BBearingRevit(BBearing2 bearing) : base(bearing)
            {
                
            }

            protected override void UpdateDefaultFamilyPaths()
            {
                this.DefaultBothCore = this.defFamPath;
            }
        }
        #endregion
        #endregion

        #region Analytical model contributuion.

        /// <summary>
        /// Returns one vertical line only when the requested cross-section matches this bearing's
        /// station and skew within BComparer tolerances; any other section gets null rather than an
        /// empty list.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetAnalyticalCurves(BCrossSection crossSection)
        {
            if (BComparer.EqualsLength(crossSection.Station, this.CrossSection.Station) && BComparer.EqualsAngle(crossSection.SkewAngle, this.CrossSection.SkewAngle))
            {
                BXyz p0 = this.Location;
                // The line runs upward from the point Height below Location to Location itself;
                // for example, Location z = 12.0 with Height 0.4 gives a line from z = 11.6 to z =
                // 12.0.
                BXyz p1 = this.Location.Subtract(new BXyz(0, 0, this.Height));

                BCurve c = new BLine(p1, p0);
                BAnalyticalCurve ac = new BAnalyticalCurve(this, c, null);

                return new BAnalyticalCurve[] { ac };
            }

            return null;
        }

        /// <summary>
        /// Uses the same cross-section test as the curves: the single point sits at Location and is
        /// marked as the element's bottom side, and other sections get null.
        /// </summary>
        protected override IList<BAnalyticalPoint> GetAnalyticalPoints(BCrossSection crossSection)
        {
            if (BComparer.EqualsLength(crossSection.Station, this.CrossSection.Station) && BComparer.EqualsAngle(crossSection.SkewAngle, this.CrossSection.SkewAngle))
            {
                BXyz p0 = this.Location;

                BAnalyticalPoint ap = new BAnalyticalPoint(this, p0, BElementSide.Bottom, null);

                return new BAnalyticalPoint[] { ap };
            }

            return null;
        }

        #endregion

        /// <summary>
        /// Set only by the constructors and read back through Index.
        /// </summary>
        private int index;
        public override int Index { get { return this.index; } }

        #region Propeties

        private BParameter<REX.Bridges.Common.Geometry.IBLength> parBearingWidth;
        /// <summary>
        /// Creates the width parameter on the first call and returns that same instance afterwards;
        /// it is flagged for Revit XML and validated against the maximum length value.
        /// </summary>
        private BParameter<REX.Bridges.Common.Geometry.IBLength> ParBearingWidthCore()
        {
            if (parBearingWidth == null)
            {
                parBearingWidth = new BParameter<REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_BearingWidth", Resources.Strings.BParameterSymbol.BearingWidth, "Dimensions");
                parBearingWidth.RevitXml = true;
                parBearingWidth.AddValidationFunction(BParameter<REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(parBearingWidth));
            }
            return parBearingWidth;
        }
        /// <summary>
        /// Returns the real parameter only while Parameters holds it; otherwise it returns the
        /// Empty parameter, so Width reads and writes go there instead.
        /// </summary>
        private BParameter<REX.Bridges.Common.Geometry.IBLength> ParBearingWidth() { return this.Parameters.Contains(ParBearingWidthCore()) ? ParBearingWidthCore() : BParameter<REX.Bridges.Common.Geometry.IBLength>.Empty; }
        private BParameter<REX.Bridges.Common.Geometry.IBLength> parBearingHeight;
        /// <summary>
        /// Height follows the same lazy creation and Contains check as width.
        /// </summary>
        private BParameter<REX.Bridges.Common.Geometry.IBLength> ParBearingHeightCore()
        {
            if (parBearingHeight == null)
            {
                parBearingHeight = new BParameter<REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_BearingHeight", Resources.Strings.BParameterSymbol.BearingHeight, "Dimensions");
                parBearingHeight.RevitXml = true;
                parBearingHeight.AddValidationFunction(BParameter<REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(parBearingHeight));
            }
            return parBearingHeight;
        }
        private BParameter<REX.Bridges.Common.Geometry.IBLength> ParBearingHeight() { return this.Parameters.Contains(ParBearingHeightCore()) ? ParBearingHeightCore() : BParameter<REX.Bridges.Common.Geometry.IBLength>.Empty; }
        private BParameter<REX.Bridges.Common.Geometry.IBLength> parBearingDepth;
        /// <summary>
        /// Depth follows the same pattern, but also subscribes OnBearingDepthChanged to its
        /// ValueChanged event when first created.
        /// </summary>
        private BParameter<REX.Bridges.Common.Geometry.IBLength> ParBearingDepthCore()
        {
            if (parBearingDepth == null)
            {
                parBearingDepth = new BParameter<REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_BearingDepth", Resources.Strings.BParameterSymbol.BearingDepth, "Dimensions");
                parBearingDepth.RevitXml = true;
                parBearingDepth.ValueChanged += new EventHandler(this.OnBearingDepthChanged);
                parBearingDepth.AddValidationFunction(BParameter<REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(parBearingDepth));
            }
            return parBearingDepth;
        }
        private void OnBearingDepthChanged(Object sender, EventArgs e)
        {
        }
        private BParameter<REX.Bridges.Common.Geometry.IBLength> ParBearingDepth() { return this.Parameters.Contains(ParBearingDepthCore()) ? ParBearingDepthCore() : BParameter<REX.Bridges.Common.Geometry.IBLength>.Empty; }
        #region Propeties
        /// <summary>
        /// Joins the bearing element name, the index, a connecting word and the support name with
        /// single spaces, and uses [NO SUPPORT] when no support is set; index 2 gives the bearing
        /// name, then 2, the connector and the support name.
        /// </summary>
        public override string Name
        {
            get
            {
                string support = this.Support != null ? this.Support.Name : ("[NO SUPPORT]");

                string section = REX.Bridges.Common.Resources.Strings.Bridge.BelementTypeName_In;

                return REX.Bridges.Common.Resources.Strings.Bridge.ElementName_BBearing + " " + this.Index + " " + section + " " + support;
            }
        }
        public double Width { get { return this.ParBearingWidth().Value; } set { this.ParBearingWidth().Value = value; } }
        /// <summary>
        /// Height also sets the length of the analytical line returned by GetAnalyticalCurves.
        /// </summary>
        public double Height { get { return this.ParBearingHeight().Value; } set { this.ParBearingHeight().Value = value; } }
        public double Depth { get { return this.ParBearingDepth().Value; } set { this.ParBearingDepth().Value = value; } }
        #endregion

        /// <summary>
        /// Yields the base parameters first, then height, width and depth through the Core methods,
        /// which bypass the Contains filter, so all three are produced on every call.
        /// </summary>
        protected override IEnumerable<IBParameter> OnGetParameters()
        {
            foreach (var item in base.OnGetParameters())
                yield return item;

            yield return ParBearingHeightCore();
            yield return ParBearingWidthCore();
            yield return ParBearingDepthCore();
        }



        #endregion
    }
}
