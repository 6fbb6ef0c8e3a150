/*
 * Models a bridge abutment as a parameterised support whose dimensions live in lazily created
 * BParameter objects, exposed both through properties and through GetParameters; the wing wall
 * parameters are listed only when the WithWings category is set. Change handlers keep derived
 * values in step: bent distance, back wall thickness and Depth itself recompute Depth, and deck
 * offset recomputes the deck station. Heights, back wall slopes and validation come from the
 * bridge's road alignment and cross sections, and a back-side abutment swaps left and right
 * through GetCreateValue and SetCreateValue. Plan outlines built in a local cross-section frame
 * drive the 2D drawing, and nested Civil 3D and Revit classes turn the same values into a solid or
 * a family path.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.Runtime;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Validation;
using BResourcesStringsBridge = REX.Bridges.Common.Resources.Strings.Bridge;
using BResourcesStringsValidation = REX.Bridges.Common.Resources.Strings.Validation;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    ///   Receiving element between a bridge and an embankment.
    /// </summary>
    [Serializable]
    public class BAbutment : BSupportWithBearings, IBCreatableElement
    {
        #region Inner Classes

        /// <summary>
        ///   Civil 3D interface of the abutment.
        /// </summary>
        protected class BAbutmentCivil3D : BElementCivil3D<BAbutment>
        {
            /// <summary>
            ///   Creates the Civil 3D interface for the given abutment.
            /// </summary>
            public BAbutmentCivil3D(BAbutment element) : base(element) { }

            /// <summary>
            ///   Creates the abutment solid.
            /// </summary>
            public override bool Create()
            {
                // Builds the solid in stages: cross-fall slopes from the slope category, wing wall
                // sizes only for WithWings, a left/right swap for the back side, a second swap
                // when the factory mirrors, and finally one call to factory.CreateAbutment with
                // everything in positional order.
                Autodesk.AutoCAD.DatabaseServices.Solid3d solid = null;
                BFactoryCivil3D factory = this.Extension.ExtensionCivil.Factory;

                double slopeLeft = 0;
                double slopeRight = 0;

                // OneSlope gives one cross fall as equal and opposite side slopes, e.g. Slope 0.02
                // becomes left 0.02 and right -0.02; TwoSlopes takes both sides as set; any other
                // slope category leaves both at 0.
                if (this.Element.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
                {
                    slopeLeft = this.Element.Slope;
                    slopeRight = -this.Element.Slope;
                }
                else if (this.Element.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
                {
                    slopeLeft = this.Element.LeftSlope;
                    slopeRight = this.Element.RightSlope;
                }

                double wingWallLength = 0;
                double wingWallHeight = 0;
                double wingWallOffsetBottom = 0;
                double wingWallThickness = 0;

                // Without the WithWings category all four wing wall sizes stay 0 and reach the
                // factory as zeros.
                if (this.Element.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
                {
                    wingWallLength = this.Element.GetCreateInterfaceValue("Abutment_WingWallLength");
                    wingWallHeight = this.Element.GetCreateInterfaceValue("Abutment_WingWallHeight");
                    wingWallOffsetBottom = this.Element.GetCreateInterfaceValue("Abutment_WingWallOffsetBottom");
                    wingWallThickness = this.Element.GetCreateInterfaceValue("Abutment_WingWallThickness");

                    // These property reads set the values that are passed on; WingWallOffsetBottom
                    // yields 0 from its getter and WingWallHeightBack holds what CalculateHeight
                    // last wrote.
                    wingWallLength = this.Element.WingWallLength;
                    wingWallHeight = this.Element.WingWallHeightBack;
                    wingWallOffsetBottom = this.Element.WingWallOffsetBottom;
                    wingWallThickness = this.Element.WingWallThickness;
                }

                double wingWallAngleLeft = 0;
                double wingWallAngleRight = 0;

                if (this.Element.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
                {
                    // Wing wall angles are absolute angles that start equal to the skew angle (see
                    // GetLeftWingWallAngleParameter); wingless abutments pass 0 for both.
                    wingWallAngleLeft = this.Element.GetCreateInterfaceValue("Abutment_WingWallLeft_Angle");
                    wingWallAngleRight = this.Element.GetCreateInterfaceValue("Abutment_WingWallRight_Angle");
                }

                double azimuth = this.Element.Azimuth;
                double backWallSlopeLeft = this.Element.BackWallLeftSlope;
                double backWallSlopeRight = this.Element.BackWallRightSlope;                
                bool decks = false;

                // A back-side abutment faces the other way, so the azimuth turns by π and left and
                // right values swap, e.g. cross falls 0.02 and -0.02 become -0.02 and 0.02.
                if (BEx.Contains(this.Element.Side, BElementSides.Back))
                {
                    azimuth += Math.PI;

                    double temp;

                    temp = slopeLeft; slopeLeft = slopeRight; slopeRight = temp;
                    temp = backWallSlopeLeft; backWallSlopeLeft = backWallSlopeRight; backWallSlopeRight = temp;
                }

                double widthLeft = this.Element.GetCreateInterfaceValue("LeftWidth");
                double widthRight = this.Element.GetCreateInterfaceValue("RightWidth");
                double skewAngle = this.Element.GetCreateValue("SkewAngle");

                // When the factory mirrors, widths, slopes and back wall slopes swap once more and
                // the skew changes sign; on a back-side abutment this undoes the swap above for
                // the slopes, while the π azimuth turn remains.
                if (factory.MirrorSide)
                {
                    double tempWidth = widthLeft;
                    widthLeft = widthRight;
                    widthRight = tempWidth;

                    double tempSlope = slopeLeft;
                    slopeLeft = slopeRight;
                    slopeRight = tempSlope;

                    double tempBackWallSlope = backWallSlopeLeft;
                    backWallSlopeLeft = backWallSlopeRight;
                    backWallSlopeRight = tempBackWallSlope;

                    skewAngle = -skewAngle;

                    // Wing angles swap only when both are non-zero, and in that case the skew is
                    // forced to 0, so a mirrored abutment with two angled wings gets a zero skew
                    // argument.
                    if (wingWallAngleLeft != 0 && wingWallAngleRight != 0)
                    {
                        double tempWingWallAngle = wingWallAngleLeft;
                        wingWallAngleLeft = wingWallAngleRight;
                        wingWallAngleRight = tempWingWallAngle;

                        skewAngle = 0;
                    }
                }

                // Arguments must stay in the factory's positional order; the location is converted
                // to a Civil 3D vector and the deck flag is passed as false.
                solid = factory.CreateAbutment(
                    widthLeft,
                    widthRight,
                    this.Element.GetCreateInterfaceValue("Abutment_BearingWallHeight"),
                    this.Element.GetCreateInterfaceValue("Abutment_BentDepth1"),
                    this.Element.GetCreateInterfaceValue("Abutment_BentDistance"),
                    slopeLeft,
                    slopeRight,
                    this.Element.GetCreateInterfaceValue("Abutment_BackWallHeight"),
                    this.Element.GetCreateInterfaceValue("Abutment_BackWallDepth"),
                    backWallSlopeLeft,
                    backWallSlopeRight,
                    skewAngle,
                    wingWallAngleLeft,
                    wingWallAngleRight,
                    wingWallLength,
                    wingWallHeight,
                    wingWallOffsetBottom,
                    wingWallThickness,
                    this.ExtensionCivil.AsVector3d(this.Element.Location), 
                    azimuth, 
                    decks);

                // A null solid is not coloured or added to the bridge entity, yet the method still
                // returns true.
                if (solid != null)
                {
                    solid.Color = BExCivil3D.AsCivil(BDefaultValue.Extension.Civil3D.Colors.Abutment);
                    factory.CivilBridgeEntity.Add(solid);
                }

                return true;
            }

            /// <summary>
            ///   Updates the civil 3D element.
            /// </summary>
            /// 
            /// <returns>
            ///   True if update successful; false if fails.
            /// </returns>
            public override bool Update()
            {
                return true;
            }
        }

        /// <summary>
        ///   Revit interface of the abutment.
        /// </summary>
        protected class BAbutmentRevit : BElementRevit<BAbutment>
        {
            /// <summary>
            /// Five family paths, one per slope and wing combination that UpdateDefaultFamilyPaths
            /// can pick into DefaultBothCore.
            /// </summary>
            readonly BDefaultPathRevit PPPathAbutmentWithWingWalls1 = BDefaultPathsRevit.Abutment.OneSlopeWithWingWalls;

            readonly BDefaultPathRevit PPPathAbutment = BDefaultPathsRevit.Abutment.NoSlope;

            readonly BDefaultPathRevit PPPathAsimetricbpt = BDefaultPathsRevit.Abutment.TwoSlopes;

            readonly BDefaultPathRevit PPPathAsimetricbptSetForWingWalls = BDefaultPathsRevit.Abutment.TwoSlopesWithWingWalls;

            readonly BDefaultPathRevit PPPathAbutmentWithWingWalls = BDefaultPathsRevit.Abutment.NoSlopeWithWingWalls;

            /// <summary>
            ///   Creates the Revit interface for the given abutment.
            /// </summary>		
            public BAbutmentRevit(BAbutment abutment) : base(abutment) { }

            /// <summary>
            ///   Selects the family path matching the abutment categories.
            /// </summary>		
            protected override void UpdateDefaultFamilyPaths()
            {
                // OneSlope takes its path whatever the wing category; NoSlope and TwoSlopes each
                // choose between a with-wings and a plain path. If none of these three slope
                // categories is present, DefaultBothCore keeps its previous value.
                if (this.Element.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
                {
                    DefaultBothCore = PPPathAbutmentWithWingWalls1;
                }
                else if (this.Element.Categories.Contains(BElementCategory.Slope.Sub.NoSlope))
                {
                    if (this.Element.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
                    {
                        DefaultBothCore = PPPathAbutmentWithWingWalls;
                    }
                    else
                    {
                        DefaultBothCore = PPPathAbutment;
                    }
                }
                else if (this.Element.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
                {
                    if (this.Element.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
                    {
                        DefaultBothCore = PPPathAsimetricbptSetForWingWalls;
                    }
                    else
                    {
                        DefaultBothCore = PPPathAsimetricbpt;
                    }
                }
            }
        }

        #endregion Inner Classes

        #region Private Constants

        /// <summary>
        /// Passed as both value and default when the wing wall length and thickness parameters are
        /// created.
        /// </summary>
        private const double DefaultWingWallLength = 3.0;
        private const double DefaultWingWallThickness = 0.4;

        #endregion Private Constants

        #region Private Variables

        /// <summary>
        /// Backing fields for the lazily created parameters; each stays null until its
        /// Get...Parameter method first runs, and the matching property reaches it through a
        /// GetUsed... method.
        /// </summary>
        private BParameter<IBLength> backWallThicknessParameter;
        private BParameter<IBLength> backWallHeightParameter;
        private BParameter<IBLength> bearingWallHeightParameter;
        private BParameter<IBLength> bentDistanceParameter;
        private BParameter<IBLength> bentDepth1Parameter;
        private BParameter<IBLength> deckOffsetParameter;
        private BParameter<IBLength> deckStationInLandXMLUnitsParameter;
        private BParameter<IBLength> depthParameter;
        private BParameter<IBSlope> backWallLeftSlopeParameter;
        private BParameter<IBSlope> backWallRightSlopeParameter;
        private BParameter<IBAngle> backWallLeftSlopeAngleParameter;
        private BParameter<IBAngle> backWallRightSlopeAngleParameter;
        private BParameter<IBAngle> leftWingWallAngleParameter;
        private BParameter<IBAngle> rightWingWallAngleParameter;
        private BParameter<IBLength> wingWallOffsetBottomParameter;
        private BParameter<IBLength> wingWallLengthParameter;
        private BParameter<IBLength> wingWallThicknessParameter;
        private BParameter<IBLength> wingWallHeightParameter;

        #endregion Private Variables

        #region Constructor

        /// <summary>
        ///   Creates new instance of Abutment with specific parameters.
        /// </summary>
        public BAbutment(BBridge bridge, double station, BElementSide abtType, bool createBearings)
            : base(bridge, createBearings)
        {
            // The order of the steps below matters because several setters fire change handlers
            // that read other values.
            Initializing = true;

            // Side goes first because setting DeckOffset fires CalculateDeckStationInLandXMLUnits,
            // which subtracts or adds the offset depending on Front or Back; only those two sides
            // are accepted.
            SetSideCore(abtType);
            BentDistance = BDefaultValue.Bridge.BAbutment.DefaultBentDistance;
            BentDepth1 = BDefaultValue.Bridge.BAbutment.DefaultBentDepth1;
            DeckOffset = BDefaultValue.Bridge.BAbutment.DefaultDeckOffset;

            // Location is the alignment point at the given station, so the abutment is placed on
            // the road axis.
            Station = station;
            Location = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(station);

            // SetTemplateConstants passes Station to GetDefaultTopOffset, so it must follow the
            // station assignment.
            SetTemplateConstants();
            GetBearings();

            Initializing = false;
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref="BAbutment"/> class.
        /// </summary>
        /// <param name="info">
        ///   The information.
        /// </param>
        /// <param name="context">
        ///   The context.
        /// </param>
        public BAbutment(SerializationInfo info, StreamingContext context) : base(info, context) { }

        #endregion Constructor

        #region Protected Method

        /// <summary>
        ///   Creates Abutment specific Revit interface.
        /// </summary>
        /// <returns>
        ///   The Revit interface.
        /// </returns>
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit revit = new BAbutmentRevit(this);
            return revit;
        }

        /// <summary>
        ///   Creates Abutment specific Civil 3D interface.
        /// </summary>
        /// <returns>
        ///   The Civil 3D interface.
        /// </returns>
        protected override IBElementCivil3D NewCivil3D()
        {
            IBElementCivil3D civil3D = new BAbutmentCivil3D(this);
            return civil3D;
        }

        #endregion Protected Methods

        /// <summary>
        /// Sets default offsets and raises GroundLevelOffset when needed so the computed height
        /// reaches the minimum for the wing category. Example: PGLToGroundDistance 2,
        /// GroundLevelOffset 1, top offset 0.5 and minimum 4 give 2 + 1 - 0.5 = 2.5, below 4; the
        /// needed offset 4 - 2 + 0.5 = 2.5 is raised 5% to 2.625, which replaces 1 and yields 2 +
        /// 2.625 - 0.5 = 4.125.
        /// </summary>
        private void SetTemplateConstants()
        {
            RightAlignmentOffset = BDefaultValue.Bridge.BSupport.DefaultAlignmentOffset;
            LeftAlignmentOffset = BDefaultValue.Bridge.BSupport.DefaultAlignmentOffset;

            GroundLevelOffset = BDefaultValue.Bridge.BAbutment.DefaultGroundLevelOffset;

            //Height with the default top offset and distance from pgl
            double valueCalculated = (PGLToGroundDistance + GroundLevelOffset) - this.Bridge.GetDefaultTopOffset(this, this.Station);

            //If there are no wings use default value
            double valueMin = BDefaultValue.Bridge.BSupport.MIN_HEIGHT_ABUTMENT_NO_WINGS;

            //If there are wings use the wing wall limit.
            if (this.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
            {
                valueMin = BDefaultValue.Bridge.BSupport.MIN_HEIGHT_ABUTMENT_WITH_WINGS;              
            }

            //Validate, with current values, if the minimum is achieved
            if (valueCalculated < valueMin)
            {
                // Solves (PGLToGroundDistance + offset) - topOffset = valueMin for the offset
                // before the 5% margin is added.
                double letMinimum = valueMin - PGLToGroundDistance + this.Bridge.GetDefaultTopOffset(this, this.Station);

                //5% is added
                letMinimum = letMinimum * (1 + 0.05);

                // The offset can only grow here; an existing larger value is kept.
                if (letMinimum > GroundLevelOffset)
                {
                    GroundLevelOffset = letMinimum;
                }
            }

            // Thickness is set before Depth so the sum below uses the default thickness.
            BackWallThickness = BDefaultValue.Bridge.BAbutment.DefaultBackWallDepth;

            // Depth is set directly because BentDepth1 has no change handler, so assigning it in
            // the constructor did not refresh Depth; e.g. 1.0 + 0.5 + 0.4 gives 1.9.
            this.Depth = this.BentDistance + this.BentDepth1 + this.BackWallThickness;
        }

        /// <summary>
        /// New abutments start as flat, wingless, no-slope abutments with non-extended bearing
        /// pedestals, and the slope and wing category types are passed to PresetVisibleTypes.
        /// </summary>
        protected override void OnCreating()
        {
            base.OnCreating();

            this.Preset(BElementCategory.BElement.Type.Abutment, 
                        BElementCategory.BearingPedestal.Width.NotExtended,
                        BElementCategory.Slope.Sub.NoSlope,
                        BElementCategory.Abutment.Type.NoWings, 
                        BElementCategory.Abutment.BearingWallCrossSectionSlope.Flat);

            this.PresetVisibleTypes(BElementCategory.Slope.Sub.NoSlope.ElementCategoryType);

            this.PresetVisibleTypes(BElementCategory.Abutment.Type.NoWings.ElementCategoryType);
        }

        /// <summary>
        /// Wing wall angles are absolute and follow the skew: once created, each is reset to the
        /// new skew (the right one through its used-parameter lookup), so drawing sees a zero
        /// relative wing angle until the wing angle is edited again.
        /// </summary>
        protected override void OnSkewAngleChanged()
        {
            base.OnSkewAngleChanged();

            if (this.leftWingWallAngleParameter != null)
            { this.GetLeftWingWallAngleParameter().Value = this.SkewAngle; }

            if (this.rightWingWallAngleParameter != null)
            { this.GetUsedRightWingWallAngleParameter().Value = this.SkewAngle; }
        }


        /// <summary>
        /// On the back side left and right are exchanged, so each left or right named value is
        /// answered from the opposite property and Azimuth is turned by π; e.g. LeftWidth 5 and
        /// RightWidth 6 make the create value for LeftWidth 6. Unlisted names and all front-side
        /// requests go to the base.
        /// </summary>
        public override double GetCreateValue(IBParameter parameter)
        {
            if (this.Side == BElementSide.Back)
            {
                if (parameter.BridgeName == "Azimuth")
                { return parameter.Value + Math.PI; }

                if (parameter.BridgeName == "LeftAlignmentOffset")
                { return this.RightAlignmentOffset; }

                if (parameter.BridgeName == "RightAlignmentOffset")
                { return this.LeftAlignmentOffset; }

                if (parameter.BridgeName == "LeftWidth")
                { return this.RightWidth; }

                if (parameter.BridgeName == "RightWidth")
                { return this.LeftWidth; }


                if (parameter.BridgeName == "LeftSlope")
                { return this.RightSlope; }

                if (parameter.BridgeName == "RightSlope")
                { return this.LeftSlope; }

                if (parameter.BridgeName == "LeftSlopeAngle")
                { return this.RightSlopeAngle; }

                if (parameter.BridgeName == "RightSlopeAngle")
                { return this.LeftSlopeAngle; }


                if (parameter.BridgeName == "Abutment_BackWallLeftSlope")
                { return this.BackWallRightSlope; }

                if (parameter.BridgeName == "Abutment_BackWallRightSlope")
                { return this.BackWallLeftSlope; }

                if (parameter.BridgeName == "Abutment_BackWallLeftSlopeAngle")
                { return this.BackWallRightSlopeAngle; }

                if (parameter.BridgeName == "Abutment_BackWallRightSlopeAngle")
                { return this.BackWallLeftSlopeAngle; }
            }

            return base.GetCreateValue(parameter);
        }

        /// <summary>
        /// Inverse of GetCreateValue on the back side: a value written under a left name lands in
        /// the right property and vice versa, then the method returns without calling the base.
        /// Azimuth has no mapping here and falls through to the base.
        /// </summary>
        public override void SetCreateValue(IBParameter parameter, double value)
        {
            if (this.Side == BElementSide.Back)
            {
                if (parameter.BridgeName == "LeftAlignmentOffset")
                {
                    this.RightAlignmentOffset = value;
                    return;
                }
                else if (parameter.BridgeName == "RightAlignmentOffset")
                {
                    this.LeftAlignmentOffset = value;
                    return;
                }

                else if (parameter.BridgeName == "LeftWidth")
                {
                    this.RightWidth = value;
                    return;
                }
                else if (parameter.BridgeName == "RightWidth")
                {
                    this.LeftWidth = value;
                    return;
                }

                else if (parameter.BridgeName == "LeftSlope")
                {
                    this.RightSlope = value;
                    return;
                }
                else if (parameter.BridgeName == "RightSlope")
                {
                    this.LeftSlope = value;
                    return;
                }

                else if (parameter.BridgeName == "LeftSlopeAngle")
                {
                    this.RightSlopeAngle = value;
                    return;
                }
                else if (parameter.BridgeName == "RightSlopeAngle")
                {
                    this.LeftSlopeAngle = value;
                    return;
                }


                else if (parameter.BridgeName == "Abutment_BackWallLeftSlope")
                {
                    this.BackWallRightSlope = value;
                    return;
                }

                else if (parameter.BridgeName == "Abutment_BackWallRightSlope")
                {
                    this.BackWallLeftSlope = value;
                    return;
                }

                else if (parameter.BridgeName == "Abutment_BackWallLeftSlopeAngle")
                {
                    this.BackWallRightSlopeAngle = value;
                    return;
                }

                else if (parameter.BridgeName == "Abutment_BackWallRightSlopeAngle")
                {
                    this.BackWallLeftSlopeAngle = value;
                    return;
                }
            }

            base.SetCreateValue(parameter, value);
        }

        /// <summary>
        ///   Gets the parameters of the abutment.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            // Yields the base parameters, then the twelve abutment dimensions; the six wing wall
            // parameters follow only for WithWings. The GetUsed... methods test membership in
            // Parameters, so a parameter missing from it is read and written through
            // BParameter.Empty instead.
            foreach (var parameter in base.GetParameters())
            {
                yield return parameter;
            }

            yield return this.GetBackWallThicknessParameter();
            yield return this.GetBackWallHeightParameter();
            yield return this.GetBearingWallHeightParameter();
            yield return this.GetBentDistanceParameter();
            yield return this.GetBentDepth1Parameter();
            yield return this.GetDeckOffsetParameter();
            yield return this.GetDeckStationInLandXMLUnitsParameter();
            yield return this.GetDepthParameter();
            yield return this.GetBackWallLeftSlopeParameter();
            yield return this.GetBackWallLeftSlopeAngleParameter();
            yield return this.GetBackWallRightSlopeParameter();
            yield return this.GetBackWallRightSlopeAngleParameter();

            // The iterator ends here for wingless abutments.
            if (!this.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
            {
                yield break;
            }

            yield return this.GetLeftWingWallAngleParameter();
            yield return this.GetRightWingWallAngleParameter();
            yield return this.GetWingWallLengthParameter();
            yield return this.GetWingWallHeightParameter();
            yield return this.GetWingWallThicknessParameter();
            yield return this.GetWingWallOffsetBottomParameter();
        }

        /// <summary>
        /// Created on first use; the thickness must be positive and within the maximum length, and
        /// every change recomputes Depth.
        /// </summary>
        private BParameter<IBLength> GetBackWallThicknessParameter()
        {
            if (this.backWallThicknessParameter == null)
            {
                this.backWallThicknessParameter = new BParameter<IBLength>(this, "Abutment_BackWallDepth", BParameterSymbol.BackWallThickness, "Dimensions");                
                this.backWallThicknessParameter.RevitXml = true;
                this.backWallThicknessParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.backWallThicknessParameter));
                this.backWallThicknessParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.backWallThicknessParameter));
                this.backWallThicknessParameter.ValueChanged += (b, e) =>
                {
                    this.CalculateDepths();
                };
            }
            return this.backWallThicknessParameter;
        }

        /// <summary>
        /// Pattern shared by every GetUsed... method: the parameter is created if needed, but when
        /// Parameters doesn't contain it, BParameter&lt;T&gt;.Empty is returned so the wrapping
        /// property doesn't act on a parameter outside the current set.
        /// </summary>
        private BParameter<IBLength> GetUsedBackWallThicknessParameter()
        {
            if (!this.Parameters.Contains(this.GetBackWallThicknessParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetBackWallThicknessParameter();
        }

        /// <summary>
        /// Hidden and not refreshed from context; CalculateHeight is what writes the back wall
        /// height.
        /// </summary>
        private BParameter<IBLength> GetBackWallHeightParameter()
        {
            if (this.backWallHeightParameter == null)
            {

                this.backWallHeightParameter = new BParameter<IBLength>(this, "Abutment_BackWallHeight", BParameterSymbol.BackWallHeight, "Dimensions");
                this.backWallHeightParameter.RevitXml = true;
                this.backWallHeightParameter.Visible = false;
                this.backWallHeightParameter.RefreshFromContext = false;
                this.backWallHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.backWallHeightParameter));
            }
            return this.backWallHeightParameter;
        }

        private BParameter<IBLength> GetUsedBackWallHeightParameter()
        {
            if (!this.Parameters.Contains(this.GetBackWallHeightParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetBackWallHeightParameter();
        }

        private BParameter<IBLength> GetBearingWallHeightParameter()
        {
            if (this.bearingWallHeightParameter == null)
            {
                this.bearingWallHeightParameter = new BParameter<IBLength>(this, "Abutment_BearingWallHeight", BParameterSymbol.BearingWallHeight, "Dimensions");
                this.bearingWallHeightParameter.RevitXml = true;
                this.bearingWallHeightParameter.Visible = false;
                this.bearingWallHeightParameter.RefreshFromContext = false;
                this.bearingWallHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.bearingWallHeightParameter));
                // Keeps the wing wall height equal to the bearing wall height while the wing
                // parameter is in use; CalculateHeight later overwrites the wing height with half
                // the total height, so that later value is the one that stays.
                this.bearingWallHeightParameter.ValueChanged += (b, e) =>
                {
                    if (this.Parameters.Contains(this.wingWallHeightParameter))
                    {
                        this.wingWallHeightParameter.Value = this.bearingWallHeightParameter.Value;
                    }
                };
            }
            return this.bearingWallHeightParameter;
        }

        private BParameter<IBLength> GetUsedBearingWallHeightParameter()
        {
            if (!this.Parameters.Contains(this.GetBearingWallHeightParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetBearingWallHeightParameter();
        }

        private BParameter<IBLength> GetBentDistanceParameter()
        {
            if (this.bentDistanceParameter == null)
            {
                this.bentDistanceParameter = new BParameter<IBLength>(this, "Abutment_BentDistance", BParameterSymbol.BentDistance, "Dimensions");
                this.bentDistanceParameter.RevitXml = true;
                // Any change to the bent distance recomputes Depth; the value must be positive and
                // within the maximum length.
                this.bentDistanceParameter.ValueChanged += (b, e) =>
                {
                    this.CalculateDepths();
                };
                this.bentDistanceParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.bentDistanceParameter));
                this.bentDistanceParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.bentDistanceParameter));
                this.bentDistanceParameter.RefreshFromContext = false;
            }

            return this.bentDistanceParameter;
        }

        private BParameter<IBLength> GetUsedBentDistanceParameter()
        {
            if (!this.Parameters.Contains(this.GetBentDistanceParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetBentDistanceParameter();
        }

        private BParameter<IBLength> GetBentDepth1Parameter()
        {
            if (this.bentDepth1Parameter == null)
            {
                // Unlike bent distance and back wall thickness, this parameter has no change
                // handler, so Depth is not recomputed when BentDepth1 alone changes.
                this.bentDepth1Parameter = new BParameter<IBLength>(this, "Abutment_BentDepth1", BParameterSymbol.BentDepth1, "Dimensions");
                this.bentDepth1Parameter.RevitXml = true;
                this.bentDepth1Parameter.RefreshFromContext = false;
                this.bentDepth1Parameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.bentDepth1Parameter));
                this.bentDepth1Parameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.bentDepth1Parameter));
            }
            return this.bentDepth1Parameter;
        }

        private BParameter<IBLength> GetUsedBentDepth1Parameter()
        {
            if (!this.Parameters.Contains(this.GetBentDepth1Parameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetBentDepth1Parameter();
        }

        private BParameter<IBLength> GetDeckOffsetParameter()
        {
            if (this.deckOffsetParameter == null)
            {
                // Deck offset may be zero but not negative; each change refreshes
                // DeckStationInLandXMLUnits.
                this.deckOffsetParameter = new BParameter<IBLength>(this, "Abutment_DeckOffset", BParameterSymbol.DeckOffset, "Dimensions");
                this.deckOffsetParameter.ValueChanged += (b, e) =>
                {
                    this.CalculateDeckStationInLandXMLUnits();
                };

                this.deckOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.deckOffsetParameter));
                this.deckOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.NonNegative(this.deckOffsetParameter));
            }

            return this.deckOffsetParameter;
        }

        private BParameter<IBLength> GetUsedDeckOffsetParameter()
        {
            if (!this.Parameters.Contains(this.GetDeckOffsetParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetDeckOffsetParameter();
        }

        private BParameter<IBLength> GetDeckStationInLandXMLUnitsParameter()
        {
            if (this.deckStationInLandXMLUnitsParameter == null)
            {
                // Hidden holder for the value written by CalculateDeckStationInLandXMLUnits.
                this.deckStationInLandXMLUnitsParameter = new BParameter<IBLength>(this, "TEST");
                this.deckStationInLandXMLUnitsParameter.Visible = false;
                this.deckStationInLandXMLUnitsParameter.ValueChanged += (b, e) =>
                {

                };
            }

            return this.deckStationInLandXMLUnitsParameter;
        }

        private BParameter<IBLength> GetUsedDeckStationInLandXMLUnitsParameter()
        {
            if (!this.Parameters.Contains(this.GetDeckStationInLandXMLUnitsParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetDeckStationInLandXMLUnitsParameter();
        }

        private BParameter<IBLength> GetDepthParameter()
        {
            if (this.depthParameter == null)
            {
                // Hidden and excluded from the Revit XML; its change handler resets Depth to
                // BentDepth1 + BentDistance + BackWallThickness, so a directly written Depth is
                // replaced by that sum.
                this.depthParameter = new BParameter<IBLength>(this, "Abutment_Depth", BParameterSymbol.Depth, "Dimensions");
                this.depthParameter.RevitXml = false;
                this.depthParameter.Visible = false;
                this.depthParameter.ValueChanged += (b, e) =>
                {
                    this.CalculateDepths();
                };
                this.depthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.depthParameter));
            }

            return this.depthParameter;
        }

        private BParameter<IBLength> GetUsedDepthParameter()
        {
            if (!this.Parameters.Contains(this.GetDepthParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetDepthParameter();
        }

        private BParameter<IBSlope> GetBackWallLeftSlopeParameter()
        {
            if (this.backWallLeftSlopeParameter == null)
            {
                // The slope is stored here, and each change derives the matching slope angle as
                // its arctangent.
                this.backWallLeftSlopeParameter = new BParameter<IBSlope>(this, "Abutment_BackWallLeftSlope", BParameterSymbol.BackWallLeftSlope);
                this.backWallLeftSlopeParameter.RevitXml = false;
                this.backWallLeftSlopeParameter.Visible = false;
                this.backWallLeftSlopeParameter.RefreshFromContext = false;
                this.backWallLeftSlopeParameter.ValueChanged += (b, e) =>
                {
                    this.CalculateLeftBackWallSlopeAngle();
                };
            }

            return this.backWallLeftSlopeParameter;
        }

        private BParameter<IBSlope> GetUsedBackWallLeftSlopeParameter()
        {
            if (!this.Parameters.Contains(this.GetBackWallLeftSlopeParameter()))
            { return BParameter<IBSlope>.Empty; }
            return this.GetBackWallLeftSlopeParameter();
        }

        private BParameter<IBSlope> GetBackWallRightSlopeParameter()
        {
            if (this.backWallRightSlopeParameter == null)
            {
                this.backWallRightSlopeParameter = new BParameter<IBSlope>(this, "Abutment_BackWallRightSlope", BParameterSymbol.BackWallRightSlope);
                this.backWallRightSlopeParameter.RevitXml = false;
                this.backWallRightSlopeParameter.Visible = false;
                this.backWallRightSlopeParameter.RefreshFromContext = false;
                this.backWallRightSlopeParameter.ValueChanged += (b, e) =>
                {
                    this.CalculateRightBackWallSlopeAngle();
                };
            }

            return this.backWallRightSlopeParameter;
        }

        private BParameter<IBSlope> GetUsedBackWallRightSlopeParameter()
        {
            if (!this.Parameters.Contains(this.GetBackWallRightSlopeParameter()))
            { return BParameter<IBSlope>.Empty; }
            return this.GetBackWallRightSlopeParameter();
        }

        private BParameter<IBAngle> GetBackWallLeftSlopeAngleParameter()
        {
            if (this.backWallLeftSlopeAngleParameter == null)
            {
                // Angle counterpart of the left back wall slope, written by
                // CalculateLeftBackWallSlopeAngle and exported to the Revit XML, unlike the slope
                // itself.
                this.backWallLeftSlopeAngleParameter = new BParameter<IBAngle>(this, "Abutment_BackWallLeftSlopeAngle", BParameterSymbol.BackWallLeftSlopeAngle);
                this.backWallLeftSlopeAngleParameter.RevitXml = true;
                this.backWallLeftSlopeAngleParameter.Visible = false;
                this.backWallLeftSlopeAngleParameter.RefreshFromContext = false;
            }

            return this.backWallLeftSlopeAngleParameter;
        }

        private BParameter<IBAngle> GetUsedBackWallLeftSlopeAngleParameter()
        {
            if (!this.Parameters.Contains(this.GetBackWallLeftSlopeAngleParameter()))
            { return BParameter<IBAngle>.Empty; }
            return this.GetBackWallLeftSlopeAngleParameter();
        }

        private BParameter<IBAngle> GetBackWallRightSlopeAngleParameter()
        {
            if (this.backWallRightSlopeAngleParameter == null)
            {
                this.backWallRightSlopeAngleParameter = new BParameter<IBAngle>(this, "Abutment_BackWallRightSlopeAngle", BParameterSymbol.BackWallRightSlopeAngle);
                this.backWallRightSlopeAngleParameter.RevitXml = true;
                this.backWallRightSlopeAngleParameter.Visible = false;
                this.backWallRightSlopeAngleParameter.RefreshFromContext = false;
            }

            return this.backWallRightSlopeAngleParameter;
        }

        private BParameter<IBAngle> GetUsedBackWallRightSlopeAngleParameter()
        {
            if (!this.Parameters.Contains(this.GetBackWallRightSlopeAngleParameter()))
            { return BParameter<IBAngle>.Empty; }
            return this.GetBackWallRightSlopeAngleParameter();
        }

        private BParameter<IBAngle> GetLeftWingWallAngleParameter()
        {
            if (this.leftWingWallAngleParameter == null)
            {
                // Starts at the current skew angle, so a new wing wall is drawn straight; the
                // value is absolute, not relative to the skew.
                this.leftWingWallAngleParameter = new BParameter<IBAngle>(this, "Abutment_WingWallLeft_Angle", BParameterSymbol.WingWallLeftAngle, "WingWalls");
                this.leftWingWallAngleParameter.Value = this.SkewAngle;
                this.leftWingWallAngleParameter.RefreshFromContext = false;
                this.leftWingWallAngleParameter.RevitXml = true;
            }
            return this.leftWingWallAngleParameter;
        }

        private BParameter<IBAngle> GetUsedLeftWingWallAngleParameter()
        {
            if (!this.Parameters.Contains(this.GetLeftWingWallAngleParameter()))
            { return BParameter<IBAngle>.Empty; }
            return this.GetLeftWingWallAngleParameter();
        }

        private BParameter<IBAngle> GetRightWingWallAngleParameter()
        {
            if (this.rightWingWallAngleParameter == null)
            {
                this.rightWingWallAngleParameter = new BParameter<IBAngle>(this, "Abutment_WingWallRight_Angle", BParameterSymbol.WingWallRightAngle, "WingWalls");
                this.rightWingWallAngleParameter.Value = this.SkewAngle;
                this.rightWingWallAngleParameter.RefreshFromContext = false;
                this.rightWingWallAngleParameter.RevitXml = true;
            }
            return this.rightWingWallAngleParameter;
        }

        private BParameter<IBAngle> GetUsedRightWingWallAngleParameter()
        {
            if (!this.Parameters.Contains(this.GetRightWingWallAngleParameter()))
            { return BParameter<IBAngle>.Empty; }
            return this.GetRightWingWallAngleParameter();
        }

        private BParameter<IBLength> GetWingWallOffsetBottomParameter()
        {
            if (this.wingWallOffsetBottomParameter == null)
            {
                // Hidden Civil 3D value with no symbol, grouped under Civil3D.
                this.wingWallOffsetBottomParameter = new BParameter<IBLength>(this, "Abutment_WingWallOffsetBottom", null, "Civil3D");
                this.wingWallOffsetBottomParameter.Visible = false;
            }
            return this.wingWallOffsetBottomParameter;
        }

        private BParameter<IBLength> GetUsedWingWallOffsetBottomParameter()
        {
            if (!this.Parameters.Contains(this.wingWallOffsetBottomParameter))
            { return BParameter<IBLength>.Empty; }
            return this.wingWallOffsetBottomParameter;
        }

        private BParameter<IBLength> GetWingWallLengthParameter()
        {
            if (this.wingWallLengthParameter == null)
            {
                // Created with DefaultWingWallLength as value and default, hidden and grouped
                // under Civil3D.
                this.wingWallLengthParameter = new BParameter<IBLength>(this, "Abutment_WingWallLength", null, DefaultWingWallLength, DefaultWingWallLength);
                this.wingWallLengthParameter.Visible = false;
                this.wingWallLengthParameter.GroupName = "Civil3D";
            }
            return this.wingWallLengthParameter;
        }

        private BParameter<IBLength> GetUsedWingWallLengthParameter()
        {
            if (!this.Parameters.Contains(this.wingWallLengthParameter))
            { return BParameter<IBLength>.Empty; }
            return this.wingWallLengthParameter;
        }

        private BParameter<IBLength> GetWingWallThicknessParameter()
        {
            if (this.wingWallThicknessParameter == null)
            {
                this.wingWallThicknessParameter = new BParameter<IBLength>(this, "Abutment_WingWallThickness", null, DefaultWingWallThickness, DefaultWingWallThickness);
                this.wingWallThicknessParameter.Visible = false;
                this.wingWallThicknessParameter.GroupName = "Civil3D";

            }
            return this.wingWallThicknessParameter;
        }

        private BParameter<IBLength> GetUsedWingWallThicknessParameter()
        {
            if (!this.Parameters.Contains(this.GetWingWallThicknessParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetWingWallThicknessParameter();
        }

        private BParameter<IBLength> GetWingWallHeightParameter()
        {
            if (this.wingWallHeightParameter == null)
            {
                this.wingWallHeightParameter = new BParameter<IBLength>(this, "Abutment_WingWallHeight", null, "Civil3D");
                this.wingWallHeightParameter.Visible = false;
            }
            return this.wingWallHeightParameter;
        }

        private BParameter<IBLength> GetUsedWingWallHeightParameter()
        {
            if (!this.Parameters.Contains(this.GetWingWallHeightParameter()))
            { return BParameter<IBLength>.Empty; }
            return this.GetWingWallHeightParameter();
        }

        /// <summary>
        /// Fixed at 0; CalculateHeight subtracts it, so the wing wall height there is exactly half
        /// the total height.
        /// </summary>
        public double WingWallOffsetBottom
        {
            get
            {
                return 0;
            }
        }

        public double WingWallLength
        {
            get
            {
                return this.GetUsedWingWallLengthParameter().Value;
            }
        }

        public double WingWallThickness
        {
            get
            {
                return this.GetUsedWingWallThicknessParameter().Value;
            }
        }

        /// <summary>
        /// Private setter; only CalculateHeight writes it, through the used wing wall height
        /// parameter.
        /// </summary>
        public double WingWallHeightBack
        {
            get
            {
                return this.GetUsedWingWallHeightParameter().Value;
            }
            private set
            {
                this.GetUsedWingWallHeightParameter().Value = value;
            }
        }

        /// <summary>
        /// Read and written through the used parameters, so on wingless abutments these act on
        /// BParameter.Empty.
        /// </summary>
        public double RightWingWallAngle { get { return this.GetUsedRightWingWallAngleParameter().Value; } set { this.GetUsedRightWingWallAngleParameter().Value = value; } }

        public double LeftWingWallAngle { get { return this.GetUsedLeftWingWallAngleParameter().Value; } set { this.GetUsedLeftWingWallAngleParameter().Value = value; } }

        /// <summary>
        /// Protected setters: the slopes are written by CalculateBackWallLeftSlope and
        /// CalculateBackWallRightSlope, the angles by the slope parameters' change handlers.
        /// </summary>
        public double BackWallLeftSlope { get { return this.GetUsedBackWallLeftSlopeParameter().Value; } protected set { this.GetUsedBackWallLeftSlopeParameter().Value = value; } }

        public double BackWallRightSlope { get { return this.GetUsedBackWallRightSlopeParameter().Value; } protected set { this.GetUsedBackWallRightSlopeParameter().Value = value; } }

        public double BackWallLeftSlopeAngle { get { return this.GetUsedBackWallLeftSlopeAngleParameter().Value; } protected set { this.GetUsedBackWallLeftSlopeAngleParameter().Value = value; } }

        public double BackWallRightSlopeAngle { get { return this.GetUsedBackWallRightSlopeAngleParameter().Value; } protected set { this.GetUsedBackWallRightSlopeAngleParameter().Value = value; } }

        #region Public Wrapper Properties

        /// <summary>
        /// Gets the name.
        /// </summary>
        public override string Name { get { return BResourcesStringsBridge.ElementName_Abutment + " " + BParameter<IBStation>.DisplayFormatValue(this.Extension, this.Station); } }

        #region Physical Parameters Region


        /// <summary>
        /// Dimension wrappers that go through GetUsed... lookups; setting BackWallThickness or
        /// BentDistance recomputes Depth, and setting DeckOffset refreshes the deck station.
        /// </summary>
        public double BackWallThickness { get { return this.GetUsedBackWallThicknessParameter().Value; } set { this.GetUsedBackWallThicknessParameter().Value = value; } }

        public double BentDistance { get { return this.GetUsedBentDistanceParameter().Value; } set { this.GetUsedBentDistanceParameter().Value = value; } }

        public double Depth { get { return this.GetUsedDepthParameter().Value; } set { this.GetUsedDepthParameter().Value = value; } }

        public double DeckOffset { get { return this.GetUsedDeckOffsetParameter().Value; } set { this.GetUsedDeckOffsetParameter().Value = value; } }

        public double DeckStationInLandXMLUnits { get { return this.GetUsedDeckStationInLandXMLUnitsParameter().Value; } set { this.GetUsedDeckStationInLandXMLUnitsParameter().Value = value; } }

        public double BentDepth1 { get { return this.GetUsedBentDepth1Parameter().Value; } set { this.GetUsedBentDepth1Parameter().Value = value; } }

        /// <summary>
        /// Protected setters; CalculateHeight writes these two heights, whose sum becomes Height.
        /// </summary>
        public double BackWallHeight { get { return this.GetUsedBackWallHeightParameter().Value; } protected set { this.GetUsedBackWallHeightParameter().Value = value; } }

        public double BearingWallHeight { get { return this.GetUsedBearingWallHeightParameter().Value; } protected set { this.GetUsedBearingWallHeightParameter().Value = value; } }

        #endregion Physical Parameters Region

        public override int Index
        {
            get
            {
                // Position of this abutment in the bridge's abutment list, found with IndexOf
                // after casting the bridge to IBridgeWithAbutments.
                int res = (this.Bridge as IBridgeWithAbutments).Abutments.IndexOf(this);
                return res;
            }
        }

        #endregion Public Wrapper Properties

        #region IBCreatableElement Members

        /// <summary>
        ///   Gets the deck station of the abutment in LandXML units.
        /// </summary>
        /// <param name="stationInLandXMLUnits">
        ///   The station of the abutment in LandXML units.
        /// </param>
        /// <returns>
        ///   The deck station.
        /// </returns>
        protected virtual double GetDeckStationInLandXMLUnits(double stationInLandXMLUnits)
        {
            double stationDeck2D;

            // The front subtracts and the back adds BentDistance - DeckOffset; e.g. station 100,
            // BentDistance 1.2 and DeckOffset 0.2 give 99.0 at the front and 101.0 at the back. A
            // deck offset equal to the bent distance leaves the station unchanged.
            if (this.Side == BElementSide.Front)
            {
                stationDeck2D = stationInLandXMLUnits - (BentDistance - DeckOffset);
            }
            else
            {
                stationDeck2D = stationInLandXMLUnits + (BentDistance - DeckOffset);
            }

            return stationDeck2D;
        }

        /// <summary>
        ///   Sets the abutment orientation side; only front and back are supported.
        /// </summary>
        /// <param name="value">
        ///   The value.
        /// </param>
        protected override void SetSideCore(BElementSide value)
        {
            // Only Front and Back are accepted; any other side is passed to
            // BException.ThrowArgumentExceptionValueNotSupported.
            switch (value)
            {
                case BElementSide.Front:
                case BElementSide.Back:
                    break;

                default:
                    BException.ThrowArgumentExceptionValueNotSupported(value, typeof(BElementSide));
                    break;
            }

            base.SetSideCore(value);
        }

        #endregion IBCreatableElement Members

        #region Public Methods

        /// <summary>
        ///   Adjust back wall slopes .
        /// </summary>		
        public void AdjustBackWallSlopes()
        {
            // Recomputes both back wall slopes from the current cross section; each assignment
            // then refreshes the matching slope angle through the parameter's change handler.
            this.CalculateBackWallLeftSlope();
            this.CalculateBackWallRightSlope();
        }

        /// <summary>
        ///   Adjust abutment heights .
        /// </summary>
        public void AdjustHeights()
        {
            this.CalculateHeight();
        }

        protected override void CalculateHeight()
        {
            // Splits the total height into a back wall above the top level and a bearing wall down
            // to the ground level; a missing roadway at the station counts as zero roadway height.
            BMassRoadway roadway = this.Bridge.GetElementOrDefault<BMassRoadway>(Station, null);

            double roadwayHeight = 0;

            if (roadway != null)
            {
                roadwayHeight = roadway.GetHeightMax(Station);
            }

            BCrossSection section = this.Bridge.RoadWrapper.GetCrossSection(Station, CrossSectionAngleRad);

            double deltaDeck = 0;
            // deltaDeck is the alignment elevation change between the abutment station and the
            // station shifted by BentDistance - DeckOffset, the same shift
            // GetDeckStationInLandXMLUnits uses; e.g. elevations 50.1 and 50.0 give 0.1.
            double stationDeck = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(Station).Z;
            double stationMain = 0;

            //Calculates the Start Station for the Ground elevation, using the Offset Abutment.
            if (this.Side == BElementSide.Front)
            {
                stationMain = Station - (BentDistance - DeckOffset);
            }
            else
            { //BElementSide.Back
                stationMain = Station + (BentDistance - DeckOffset);
            }

            double stationDeck2D = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(stationMain).Z;
            deltaDeck = stationDeck2D - stationDeck; //Difference between abutment start station and bridge start station for the top level.            

            // Example: alignment Z 50, TopLevel 48, roadway height 0.3 and deltaDeck 0.1 give a
            // back wall height of 50 - 48 - 0.3 + 0.1 = 1.8.
            BackWallHeight = section.AlignmentPoint.Z - TopLevel - roadwayHeight + deltaDeck;
            // Assigning BearingWallHeight fires its handler, which may copy it into the wing wall
            // height; the wing branch below then overwrites that copy.
            BearingWallHeight = GetHeightForGroundLevel(GroundLevel, GroundLevelOffset);
            Height = BearingWallHeight + BackWallHeight;

            if (this.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
            {
                // With WingWallOffsetBottom at 0, a total height of 6 gives a wing wall height of
                // 3.
                this.WingWallHeightBack = (this.Height - this.WingWallOffsetBottom) / 2;
            }
        }

        protected override void OnCalculateLeftSlope()
        {
            // Slope recalculations requested by the support feed straight into the back wall slope
            // recalculation.
            CalculateBackWallLeftSlope();
        }

        protected override void OnCalculateRightSlope()
        {
            CalculateBackWallRightSlope();
        }

        protected void CalculateBackWallLeftSlope()
        {
            BCrossSection section = this.Bridge.RoadWrapper.GetCrossSection(Station, CrossSectionAngleRad);
            BMassDeck deck = this.Bridge.GetElementOrDefault<BMassDeck>(Station, null);

            // Decks of ConstantHeight or VariableHeight type use the cross section's left angle;
            // any other deck, or no deck at the station, uses the bottom angle. The value stored
            // is its arctangent, e.g. 0.02 gives about 0.019997.
            if (deck != null)
            {
                if (deck.Categories.Contains(BElementCategory.Deck.Type.ConstantHeight) || deck.Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                {
                    this.BackWallLeftSlope = Math.Atan(section.AngleLeft);
                }
                else
                {
                    this.BackWallLeftSlope = Math.Atan(section.AngleBottom);
                }
            }
            else
            {
                this.BackWallLeftSlope = Math.Atan(section.AngleBottom);
            }
        }

        protected void CalculateBackWallRightSlope()
        {
            BCrossSection section = this.Bridge.RoadWrapper.GetCrossSection(Station, CrossSectionAngleRad);
            BMassDeck deck = this.Bridge.GetElementOrDefault<BMassDeck>(Station, null);

            // Mirrors the left case, except that the bottom-angle fallback is negated, so without
            // such a deck the two back wall slopes are equal and opposite.
            if (deck != null)
            {
                if (deck.Categories.Contains(BElementCategory.Deck.Type.ConstantHeight) || deck.Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                {
                    this.BackWallRightSlope = Math.Atan(section.AngleRight);
                }
                else
                {
                    this.BackWallRightSlope = -Math.Atan(section.AngleBottom);
                }
            }
            else
            {
                this.BackWallRightSlope = -Math.Atan(section.AngleBottom);
            }
        }

        /// <summary>
        ///   Calculates right back wall slope angle.
        /// </summary>
        protected virtual void CalculateRightBackWallSlopeAngle()
        {
            // Runs from the slope parameter's change handler; e.g. a slope of 0.02 gives an angle
            // of about 0.019997 radians.
            this.BackWallRightSlopeAngle = Math.Atan(this.BackWallRightSlope);
        }

        /// <summary>
        ///   Calculates left back wall slope angle .
        /// </summary>
        protected virtual void CalculateLeftBackWallSlopeAngle()
        {
            this.BackWallLeftSlopeAngle = Math.Atan(this.BackWallLeftSlope);
        }

        /// <summary>
        ///   Calculates depths.
        /// </summary>
        protected virtual void CalculateDepths()
        {
            // Example: BentDepth1 0.5, BentDistance 1.0 and BackWallThickness 0.4 give Depth 1.9,
            // the distance between the outer faces in GetWallCurvesHorizontal.
            this.Depth = this.BentDepth1 + this.BentDistance + this.BackWallThickness;
        }

        /// <summary>
        ///   Calculates deck station in landXML units .
        /// </summary>
        protected virtual void CalculateDeckStationInLandXMLUnits()
        {
            // StationInLandXMLUnits comes from the base; the side-dependent offset rule is in
            // GetDeckStationInLandXMLUnits.
            this.DeckStationInLandXMLUnits = GetDeckStationInLandXMLUnits(this.StationInLandXMLUnits);
        }

        /// <summary>
        ///   Validates the abutment depths against the bearing pedestals.
        /// </summary>
        /// <param name="errorMessages">
        ///   The error Messages.
        /// </param>
        /// <returns>
        ///   The number of validation errors.
        /// </returns>
        protected override int OnValidatingBSupport(BElementMessages errorMessages)
        {
            // Adds to the base count; when bearings are created, BentDepth1 is compared as at
            // least the pedestal's first depth and BentDistance as at least its second, each
            // result added to the total with the pedestal parameter's text for the message.
            int validation = base.OnValidatingBSupport(errorMessages);

            if (this.CreateBearings)
            {
                string parameterText = GetBearings().GetParameterByBridgeName("Bearings_BearingPedestalDepth1").Text;
                validation += BElementValidator2.Compare(this, this.GetUsedBentDepth1Parameter(), GetBearings().BearingPedestalDepth1, 
                                                        BParameterComparisonType.GreaterThanOrEqual, default(string), parameterText, default(string), errorMessages);

                parameterText = GetBearings().GetParameterByBridgeName("Bearings_BearingPedestalDepth2").Text;
                validation += BElementValidator2.Compare(this, this.GetUsedBentDistanceParameter(), GetBearings().BearingPedestalDepth2, 
                                                         BParameterComparisonType.GreaterThanOrEqual, default(string), parameterText, default(string), errorMessages);
            }

            return validation;
        }

        protected override int ValidateMinHeight(BElementMessages validationMessages, BElement element)
        {
            // Height from the top level down to GroundLevel less GroundLevelOffset; e.g. TopLevel
            // 10, GroundLevel 7 and offset 1 give 4, checked against the wing-dependent minimum
            // also used in SetTemplateConstants.
            double height = this.TopLevel - (this.GroundLevel - GroundLevelOffset);
            double heightMinimum = BDefaultValue.Bridge.BSupport.MIN_HEIGHT_ABUTMENT_NO_WINGS;

            if (this.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
            {
                heightMinimum = BDefaultValue.Bridge.BSupport.MIN_HEIGHT_ABUTMENT_WITH_WINGS;
            }

            // A height below the minimum adds one message and counts as one error; otherwise the
            // check contributes zero.
            if (BComparer.CompareLength(height, heightMinimum) < 0)
            {
                validationMessages.Add
                    (
                        this, string.Format(BResourcesStringsValidation.MinHeight_ValidationError,
                         BParameter<IBLength>.DisplayFormatValue(this.Extension, height),
                         BParameter<IBLength>.DisplayFormatValue(this.Extension, heightMinimum))
                    );

                return 1;
            }
            else
            { return 0; }
        }

        #endregion Public Methods

        #region Drawing Region

        /// <summary>
        ///   Gets the horizontal curves of the bearing wall and of the back wall.
        /// </summary>
        public override IList<System.Collections.Generic.IList<BCurve>> GetCurvesHorizontal()
        {
            // Returns up to two closed outlines, bearing wall then back wall; null or empty
            // outlines are left out, so the list may be shorter. Wing walls are drawn separately
            // in DrawAbutmentCore.
            List<System.Collections.Generic.IList<BCurve>> curves = new List<System.Collections.Generic.IList<BCurve>>();

            System.Collections.Generic.IList<BCurve> abutmentCurves = this.BearingWallCurvesHorizontal();
            if (abutmentCurves != null && abutmentCurves.Count > 0)
            {
                curves.Add(abutmentCurves);
            }

            System.Collections.Generic.IList<BCurve> backWallCurves = this.GetBackWallCurvesHorizontal();
            if (backWallCurves != null && backWallCurves.Count > 0)
            {
                curves.Add(backWallCurves);
            }

            return curves.AsReadOnly();
        }

        private double GetBentDepthOffset()
        {
            // Front face of the bearing wall: +BentDepth1 on the front side and -BentDepth1 on the
            // back, on the opposite side from GetBackWallOffset.
            double offset = this.BentDepth1;

            if (BEx.Contains(this.Side, BElementSides.Back))
            { offset = -offset; }

            return offset;
        }

        private double GetBackWallOffset()
        {
            // Outer face of the back wall, BentDistance + BackWallThickness from the origin; e.g.
            // 1.0 + 0.4 gives -1.4 on the front side and 1.4 on the back.
            double offset;

            if (BEx.Contains(this.Side, BElementSides.Back))
            { offset = this.BentDistance + this.BackWallThickness; }
            else
            { offset = -this.BentDistance - this.BackWallThickness; }

            return offset;
        }

        private double[] RotatePoint(double x, double y, double angle, double centerX, double centerY)
        {
            // Rotates (x, y) about (centerX, centerY) by angle radians in the usual
            // counter-clockwise 2D sense; e.g. (1, 0) about the origin by π/2 gives about (0, 1).
            double dx = x - centerX;
            double dy = y - centerY;

            double rotatedX = dx * Math.Cos(angle) - dy * Math.Sin(angle);
            double rotatedY = dx * Math.Sin(angle) + dy * Math.Cos(angle);

            return new double[] { centerX + rotatedX, centerY + rotatedY };
        }

        /// <summary>
        /// Gets the abutment curves horizontal.
        /// </summary>
        /// <returns>System.Collections.Generic.IList&lt;BCurve&gt;.</returns>
        protected virtual System.Collections.Generic.IList<BCurve> GetAbutmentCurvesHorizontal()
        {
            // Builds two wing wall outlines in the local frame, left at +LeftWidth and right at
            // -RightWidth, each starting at the back wall face and running WingWallThickness
            // inward before CrossSection.Transform maps the points.
            double[] rotated = new double[2];

            double wingWallLength = this.WingWallLength;

            // Negating the length on the back side makes the wings extend beyond the back wall on
            // both sides: with length 3 the front runs from -1.4 to -4.4 and the back from 1.4 to
            // 4.4.
            if (BEx.Contains(this.Side, BElementSides.Back))
            { wingWallLength = -wingWallLength; }

            // Relative wing angles; when a wing angle equals the skew the wing runs along the
            // first local axis, otherwise its far end is rotated about its root on the back wall
            // face.
            double wAngleWingLeft = this.GetUsedLeftWingWallAngleParameter().Value - this.SkewAngle;
            double wAngleWingRight = this.GetUsedRightWingWallAngleParameter().Value - this.SkewAngle;

            BXyz p1 = CrossSection.Transform(new BXyz(this.GetBackWallOffset(), this.LeftWidth, 0));
            BXyz p2 = CrossSection.Transform(new BXyz(this.GetBackWallOffset(), this.LeftWidth - this.WingWallThickness, 0));
            BXyz p5 = CrossSection.Transform(new BXyz(this.GetBackWallOffset(), -this.RightWidth, 0));
            BXyz p6 = CrossSection.Transform(new BXyz(this.GetBackWallOffset(), -this.RightWidth + this.WingWallThickness, 0));

            BXyz p3 = null, p4 = null, p7 = null, p8 = null;

            if (wAngleWingLeft == 0)
            {
                p3 = CrossSection.Transform(new BXyz(this.GetBackWallOffset() - wingWallLength, this.LeftWidth, 0));
                p4 = CrossSection.Transform(new BXyz(this.GetBackWallOffset() - wingWallLength, this.LeftWidth - this.WingWallThickness, 0));
            }
            else
            {
                // Each edge rotates about its own root point, so the inner and outer edges stay
                // parallel and WingWallThickness apart.
                rotated = this.RotatePoint(this.GetBackWallOffset() - wingWallLength, this.LeftWidth, wAngleWingLeft, this.GetBackWallOffset(), this.LeftWidth);
                p3 = CrossSection.Transform(new BXyz(rotated[0], rotated[1], 0));

                rotated = this.RotatePoint(this.GetBackWallOffset() - wingWallLength, (this.LeftWidth - this.WingWallThickness), wAngleWingLeft, this.GetBackWallOffset(), (this.LeftWidth - this.WingWallThickness));
                p4 = CrossSection.Transform(new BXyz(rotated[0], rotated[1], 0));
            }

            if (wAngleWingRight == 0)
            {
                p7 = CrossSection.Transform(new BXyz(this.GetBackWallOffset() - wingWallLength, -this.RightWidth, 0));
                p8 = CrossSection.Transform(new BXyz(this.GetBackWallOffset() - wingWallLength, -this.RightWidth + this.WingWallThickness, 0));
            }
            else
            {
                rotated = this.RotatePoint(this.GetBackWallOffset() - wingWallLength, -this.RightWidth, wAngleWingRight, this.GetBackWallOffset(), -this.RightWidth);
                p7 = CrossSection.Transform(new BXyz(rotated[0], rotated[1], 0));

                rotated = this.RotatePoint(this.GetBackWallOffset() - wingWallLength, (-this.RightWidth + this.WingWallThickness), wAngleWingRight, this.GetBackWallOffset(), (-this.RightWidth + this.WingWallThickness));
                p8 = CrossSection.Transform(new BXyz(rotated[0], rotated[1], 0));
            }
            
            // The eight lines form two closed loops, p1-p2-p4-p3 on the left and p5-p6-p8-p7 on
            // the right, returned together as one read-only list.
            return (new List<BCurve>() { new BLine(p1, p2), new BLine(p2, p4), new BLine(p4, p3), new BLine(p3, p1), new BLine(p5, p6), new BLine(p6, p8), new BLine(p8, p7), new BLine(p7, p5) }).AsReadOnly();
        }

        
        /// <summary>
        /// Builds one quadrilateral: the bearing wall between the bent depth face and the bent
        /// distance line when block is false, or the back wall between the bent distance line and
        /// the back wall face when it is true.
        /// </summary>
        private IList<BCurve> GetWallCurvesHorizontal(bool block)
        {
            double[] rotated = new double[2];
            
            double wAngleWingLeft = this.GetUsedLeftWingWallAngleParameter().Value - this.SkewAngle;
            double wAngleWingRight = this.GetUsedRightWingWallAngleParameter().Value - this.SkewAngle;
            BXyz p1, p2, p3, p4;
            // Signed like GetBackWallOffset: -BentDistance on the front side, +BentDistance on the
            // back.
            double bentDistanceOffset = BEx.Contains(this.Side, BElementSides.Back) ? this.BentDistance : -this.BentDistance;
            
            BXyz p5 = CrossSection.Transform(new BXyz(this.GetBackWallOffset(), this.LeftWidth, 0));
            BXyz p8 = CrossSection.Transform(new BXyz(this.GetBackWallOffset(), -this.RightWidth, 0));
            
            // With a relative wing angle, only the lateral coordinate of each corner comes from
            // the rotation about the back wall corner while the offset is kept, so the side edges
            // shift sideways to follow the wing direction.
            if (wAngleWingLeft == 0)
            {
                p1 = CrossSection.Transform(new BXyz(this.GetBentDepthOffset(), this.LeftWidth, 0));
                p4 = CrossSection.Transform(new BXyz(bentDistanceOffset, this.LeftWidth, 0));
            }
            else
            {
                rotated = this.RotatePoint(this.GetBentDepthOffset(), this.LeftWidth, wAngleWingLeft, this.GetBackWallOffset(), this.LeftWidth);
                p1 = CrossSection.Transform(new BXyz(this.GetBentDepthOffset(), rotated[1], 0));
                
                rotated = this.RotatePoint( bentDistanceOffset, this.LeftWidth, wAngleWingLeft, this.GetBackWallOffset(), this.LeftWidth);
                p4 = CrossSection.Transform(new BXyz(bentDistanceOffset, rotated[1], 0));
                p4 = CrossSection.Transform(new BXyz(bentDistanceOffset, rotated[1], 0));
            }
            
            if (wAngleWingRight == 0)
            {
                p2 = CrossSection.Transform(new BXyz(this.GetBentDepthOffset(), -this.RightWidth, 0));
                p3 = CrossSection.Transform(new BXyz(bentDistanceOffset, -this.RightWidth, 0));
            }
            else
            {
                rotated = this.RotatePoint(this.GetBentDepthOffset(), -this.RightWidth, wAngleWingRight, this.GetBackWallOffset(), -this.RightWidth);
                p2 = CrossSection.Transform(new BXyz(this.GetBentDepthOffset(), rotated[1], 0));
                
                rotated = this.RotatePoint(bentDistanceOffset, -this.RightWidth, wAngleWingRight, this.GetBackWallOffset(), -this.RightWidth);
                p3 = CrossSection.Transform(new BXyz(bentDistanceOffset, rotated[1], 0));
            }

            List<BCurve> curvesAbutment = new List<BCurve>();

            // Corners are visited in order so each list is a closed loop; the back wall loop
            // reuses p3 and p4 and adds p5 and p8 on the back wall face, which are never rotated.
            if (!block)
            {
                curvesAbutment.Add(new BLine(p1, p2));
                curvesAbutment.Add(new BLine(p2, p3));
                curvesAbutment.Add(new BLine(p3, p4));
                curvesAbutment.Add(new BLine(p4, p1));
            }
            else
            {
                curvesAbutment.Add(new BLine(p4, p3));
                curvesAbutment.Add(new BLine(p3, p8));
                curvesAbutment.Add(new BLine(p8, p5));
                curvesAbutment.Add(new BLine(p5, p4));                
            }            
            
            return curvesAbutment.AsReadOnly();
        }

        /// <summary>
        /// Bearings the wall curves horizontal.
        /// </summary>
        /// <returns>System.Collections.Generic.IList&lt;BCurve&gt;.</returns>
        protected virtual System.Collections.Generic.IList<BCurve> BearingWallCurvesHorizontal()
        {
            return GetWallCurvesHorizontal(false);
        }

        /// <summary>
        /// Gets the back wall curves horizontal.
        /// </summary>
        /// <returns>System.Collections.Generic.IList&lt;BCurve&gt;.</returns>
        protected virtual System.Collections.Generic.IList<BCurve> GetBackWallCurvesHorizontal()
        {
            return GetWallCurvesHorizontal(true);
        }

        /// <summary>
        /// Draws the abutment with its bearing wall, back wall and, if present, wing walls.
        /// </summary>
        protected override void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Draws the bearing wall, then the back wall, then the wing walls over the base
            // drawing; wing walls appear only for WithWings.
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);
            this.DrawBearingWallCore(graphics, size, topLeft, bottomRight, brush, pen);
            this.DrawBechWallCore(graphics, size, topLeft, bottomRight, brush, pen);
            
            if (this.Categories.Contains(BElementCategory.Abutment.Type.WithWings))
            {
                this.DrawAbutmentCore(graphics, size, topLeft, bottomRight, brush, pen);
            }
        }

        /// <summary>
        /// Draws bearing wall core.
        /// </summary>
        /// <param name="graphics">
        /// The graphics.
        /// </param>
        /// <param name="size">
        /// The size.
        /// </param>
        /// <param name="topLeft">
        /// The top left.
        /// </param>
        /// <param name="bottomRight">
        /// The bottom right.
        /// </param>
        /// <param name="brush">
        /// The brush.
        /// </param>
        /// <param name="pen">
        /// The pen.
        /// </param>
        protected virtual void DrawBearingWallCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            var curves = this.BearingWallCurvesHorizontal();
            
            // An outline needs more than two curves before it is turned into a path, filled with
            // the brush and then outlined with the pen.
            if (curves != null && curves.Count > 2)
            {
                var path = BEx.AsDrawable(curves, size, topLeft, bottomRight);
                
                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }

        /// <summary>
        /// Draws the back wall of the abutment.
        /// </summary>
        /// <param name="graphics">
        /// Specifies the graph.
        /// </param>
        /// <param name="size">
        /// Specifies the size.
        /// </param>
        /// <param name="topLeft">
        /// The top left.
        /// </param>
        /// <param name="bottomRight">
        /// The bottom right.
        /// </param>
        /// <param name="brush">
        /// The brush.
        /// </param>
        /// <param name="pen">
        /// Specified the pen with which draws.
        /// </param>
        protected virtual void DrawBechWallCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            var wall = this.GetBackWallCurvesHorizontal();

            if (wall != null && wall.Count > 2)
            {
                var path = BEx.AsDrawable(wall, size, topLeft, bottomRight);

                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }

        /// <summary>
        /// Draws the wing walls of the abutment.
        /// </summary>
        /// <param name="graphics">
        /// Specifies the graph.
        /// </param>
        /// <param name="size">
        /// Specifies the size.
        /// </param>
        /// <param name="topLeft">
        /// The top left.
        /// </param>
        /// <param name="bottomRight">
        /// The bottom right.
        /// </param>
        /// <param name="brush">
        /// The brush.
        /// </param>
        /// <param name="pen">
        /// Specified the pen with which draws.
        /// </param>
        protected virtual void DrawAbutmentCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // All eight wing wall lines go into one path, so both wings are filled and outlined in
            // a single call each.
            var outline = this.GetAbutmentCurvesHorizontal();

            if (outline != null && outline.Count > 2)
            {
                var path = BEx.AsDrawable(outline, size, topLeft, bottomRight);

                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }
        #endregion Drawing Region

        /// <summary>
        /// Gets the planes.
        /// </summary>
        /// <returns>IEnumerable&lt;BPlane&gt;.</returns>
        public override IEnumerable<BPlane> GetPlanes()
        {
            // Adds the abutment's faces after the base planes: two vertical planes bounding the
            // depth and three horizontal levels relative to the tangent plane.
            foreach (var plane in base.GetPlanes())
            {
                yield return plane;
            }

            var verticalBackWall = this.CrossVerticalPlane;

            // On the front side the cross vertical plane is replaced by its Flip() result first,
            // so the same move distances below serve both sides.
            if (BEx.Contains(this.Side, BElementSides.Front))
            {
                verticalBackWall = this.CrossVerticalPlane.Flip();
            }

            // Vertical faces at -BentDepth1 and BentDistance + BackWallThickness, e.g. -0.5 and
            // 1.4, which are 1.9 apart as in Depth.
            var backWall = verticalBackWall.Move(-this.BentDepth1, BElementSide.FrontVertical);

            yield return backWall;

            var plane1 = verticalBackWall.Move(this.BentDistance + this.BackWallThickness, BElementSide.Vertical);

            yield return plane1;

            // Horizontal levels relative to the tangent plane: e.g. BearingWallHeight 4,
            // BackWallHeight 1.8 and GroundLevelOffset 1 give -4, -2.2 and -3.
            var plane3 = this.TangentHorizontalPlane.Move(-this.BearingWallHeight, BElementSide.BottomHorizontal);

            yield return plane3;

            var plane4 = this.TangentHorizontalPlane.Move(-this.BearingWallHeight + this.BackWallHeight, BElementSide.TopHorizontal);

            yield return plane4;

            var plane5 = this.TangentHorizontalPlane.Move(-this.BearingWallHeight + this.GroundLevelOffset, BElementSide.Horizontal);

            yield return plane5;
        }
    }
}
