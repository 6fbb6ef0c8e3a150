#if REX_USE_REVIT_PROXY
using REX.CAD.Proxy.Revit;
#endif

using System;
using System.Collections.Generic;
using System.Linq;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Bridge.ElementCategory;
using System.Runtime.Serialization;
#if REX_USE_CIVIL3D
using REX.CAD.Proxy.Civil3D;
#endif
#if REX_USE_REVIT
using Autodesk.Revit.DB;
#endif


namespace REX.Bridges.Common.Bridge
{
    [Serializable]
    public class BDeckWithHaunches : BMassDeck
    {
        private BParameter<IBLength> haunchMinHeight;
        private BParameter<IBLength> haunchWidth;
        private BParameter<IBAngle> haunchAngle;
        private BParameter<IBLength> haunchHeightWithAngle;

        #region Construction

        public BDeckWithHaunches(BBridge bridge) : base(bridge) { }
        protected BDeckWithHaunches(SerializationInfo info, StreamingContext context) : base(info, context) { }
        static BDeckWithHaunches()
        { }

        #endregion

        #region Other overrides

        /// <summary>
        /// Presets this element's categories and visible types.
        /// </summary>
        protected override void OnCreating()
        {
            // Preset categories and visible types.
            Preset(new BElementCategory[] { BElementCategory.Slope.Super.TwoSlopes, 
                                            BElementCategory.Deck.Type.ConstantHeight,
                                            BElementCategory.Haunch.Type.Straight, 
                                            BElementCategory.BElement.Type.Deck });
            PresetVisibleTypes(new IBElementCategoryType[] { BElementCategory.Haunch.Type.Straight.ElementCategoryType });
        }

        #endregion

        #region Parameters

        #region Properties exclusive to BDeckWithHaunches

        protected virtual BParameter<IBLength> HaunchMinHeightParameterCore
        {
            get
            {
                if (haunchMinHeight == null)
                {
                    haunchMinHeight = new BParameter<IBLength>(this, BBridgeParameterEnumeration.DeckWithHaunches.HaunchMinHeight, REX.Bridges.Common.Resources.Strings.BParameterSymbol.HaunchMinHeight, "Haunch");
                    haunchMinHeight.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(haunchMinHeight));
                    haunchMinHeight.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchMinHeight;
                    haunchMinHeight.AddValidationFunction(BParameter<IBLength>.Validations.Positive(haunchMinHeight));
                }
                return haunchMinHeight;
            }
        }
        private BParameter<IBLength> HaunchMinHeightParameter
        {
            get
            {
                if (!Parameters.Contains(HaunchMinHeightParameterCore))
                { return BParameter<IBLength>.Empty; }
                return HaunchMinHeightParameterCore;
            }
        }
        public double HaunchMinHeight
        {
            get { return HaunchMinHeightParameter.Value; }
            set { HaunchMinHeightParameter.Value = value; }
        }

        protected virtual BParameter<IBLength> HaunchWidthParameterCore
        {
            get
            {
                if (haunchWidth == null)
                {
                    haunchWidth
                        = new BParameter<IBLength>(this, BBridgeParameterEnumeration.DeckWithHaunches.HaunchWidth, REX.Bridges.Common.Resources.Strings.BParameterSymbol.HaunchWidth, "Haunch");
                    haunchWidth.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchWidth;
                    haunchWidth.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(haunchWidth));
                    haunchWidth.AddValidationFunction(BParameter<IBLength>.Validations.Positive(haunchWidth));
                }
                
                return haunchWidth;
            }
        }
        private BParameter<IBLength> HaunchWidthParameter
        {
            get
            {
                if (!Parameters.Contains(HaunchWidthParameterCore))
                { return BParameter<IBLength>.Empty; }
                return HaunchWidthParameterCore;
            }
        }
        public double HaunchWidth
        {
            get { return HaunchWidthParameter.Value; }
            set { HaunchWidthParameter.Value = value; }
        }

        protected virtual BParameter<IBAngle> HaunchAngleParameterCore
        {
            get
            {
                if (haunchAngle == null)
                {
                    haunchAngle = new BParameter<IBAngle>(this, BBridgeParameterEnumeration.DeckWithHaunches.HaunchAngle, REX.Bridges.Common.Resources.Strings.BParameterSymbol.HaunchAngle, "Haunch");
                    haunchAngle.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchAngle;
                    haunchAngle.AddValidationFunction((b, e) =>
                    {
                        bool result = true;
                        if (e < BExMath.DegToRadians(15) || e > Math.PI / 2) { result = false; }
                        return result;
                    });
                }
                return haunchAngle;
            }
        }
        private BParameter<IBAngle> HaunchAngleParameter
        {
            get
            {
                if (!Parameters.Contains(HaunchAngleParameterCore))
                { return BParameter<IBAngle>.Empty; }
                return HaunchAngleParameterCore;
            }
        }
        public double HaunchAngle
        {
            get { return HaunchAngleParameter.Value; }
            set { HaunchAngleParameter.Value = value; }
        }

        protected virtual BParameter<IBLength> HaunchHeightWithAngleParameterCore
        {
            get
            {
                if (haunchHeightWithAngle == null)
                {
                    haunchHeightWithAngle = new BParameter<IBLength>(this, BBridgeParameterEnumeration.DeckWithHaunches.HaunchHeightWithAngle, REX.Bridges.Common.Resources.Strings.BParameterSymbol.HaunchHeightWithAngle, "Haunch");
                    haunchHeightWithAngle.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchHeightWithAngle;
                    haunchHeightWithAngle.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(haunchHeightWithAngle));
                }
                return haunchHeightWithAngle;
            }
        }
        private BParameter<IBLength> HaunchHeightWithAngleParameter
        {
            get
            {
                if (!Parameters.Contains(HaunchHeightWithAngleParameterCore))
                { return BParameter<IBLength>.Empty; }
                return HaunchHeightWithAngleParameterCore;
            }
        }
        public double HaunchHeightWithAngle
        {
            get { return HaunchHeightWithAngleParameter.Value; }
            set { HaunchHeightWithAngleParameter.Value = value; }
        }
        #endregion

        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter p in base.GetParameters())
            { yield return p; }

            yield return HaunchWidthParameterCore;
            if (Categories.Contains(BElementCategory.Haunch.Type.AngleOnly))
            { yield return HaunchAngleParameterCore; }
            yield return HaunchMinHeightParameterCore;
            if (Categories.Contains(BElementCategory.Haunch.Type.AngleAndStraight))
            { yield return HaunchHeightWithAngleParameterCore; }
        }

        #endregion

    }
}
