/*
 * Keeps the bearings and bearing pedestals of one bent either as one center bearing set with its
 * pedestal set, or as a left and a right pair of sets, and mirrors group-level parameters onto
 * them. The group's parameters are built lazily and listed by GetParameters.
 * CopyParametersFromBearingSets fills them from the left sets, and NotifyParameterChanged pushes
 * later changes down to the sets by bridge name. Changing BearingSetCount stores the new count
 * first and then divides the single set into two or joins the two into one, recopying the group's
 * parameters. Serialization writes the count, the front flag and the sets as lists with the left
 * entry first, and OnCreating reads them back in that order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using REX.Bridges.Common.Geometry;
using System.Runtime.Serialization;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.Bridge.Validation;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Represents a group of bridge bearings and pedestals for one bent.
    /// </summary>
    [Serializable]
    public class BOneBentBearingGroup :
        BBearingGroup, IBElementWithValidation2
    {
        #region Private member data
        /// <summary>
        /// Acts as the left set in the two-set layout and as the center set in the one-set layout.
        /// The public getters decide by bearingSetCount which name returns it.
        /// </summary>
        private BBearingSet2 leftBearingSet;
        /// <summary>
        /// Null whenever the group holds a single set. It is created and cleared together with
        /// rightPedestalSet.
        /// </summary>
        private BBearingSet2 rightBearinSet;

        /// <summary>
        /// Pedestal counterpart of leftBearingSet. It receives the same count and offsets in
        /// NotifyParameterChanged but never the family names.
        /// </summary>
        private BBearingPedestalSet leftPedestalSet;
        private BBearingPedestalSet rightPedestalSet;

        /// <summary>
        /// Decides whether the right sets exist, which parameters GetParameters lists, and which of
        /// the public set getters return a value.
        /// </summary>
        private BElementSetCount bearingSetCount;
        /// <summary>
        /// When false, NotifyParameterChanged still calls the base but forwards nothing to the
        /// sets. Both constructors set it to true.
        /// </summary>
        private bool isBearingValuesChangeEnabled;
        /// <summary>
        /// Serialized with the group. Its setter copies the value to every set that exists.
        /// </summary>
        private bool isFront;
        /// <summary>
        /// Created on the first read of Validator.
        /// </summary>
        private BElementValidator2 validator;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="BOneBentBearingGroup"/> class
        /// </summary>
        /// <param name="bridge">
        /// The bridge object the BearingGroup is contained by.
        /// </param>
        /// <param name="support">
        /// The supprt object the BearingGroup is contained by.
        /// </param>
        /// <remarks>
        /// This is the public constructor.  Use this constructor to create a 
        /// new bearing group.
        /// </remarks>
        public BOneBentBearingGroup(BBridge bridge, BSupport support,
            BElementSetCount bearingSetCount)
            : base(bridge, support, 0)
        {
            // Stored first, because GetParameters and CopyParametersFromBearingSets read the count
            // through BearingSetCount.
            this.bearingSetCount = bearingSetCount;

            // Create the bearing sets
            BElementSide side = (bearingSetCount == BElementSetCount.Two)
                ? BElementSide.Left : BElementSide.Center;
            // Two sets start with 2 bearings each and a single center set starts with 4, so both
            // layouts begin with 4 bearings in total.
            int nOfBearings = (bearingSetCount == BElementSetCount.Two) ? 2 : 4;
            // Each pedestal set is built with the same side, count and station offset as its
            // bearing set, so the two start out matched one to one.
            leftBearingSet = new BBearingSet2(support, side, nOfBearings,
                OffsetFromSupportStation);            

            leftPedestalSet = new BBearingPedestalSet(support, side,
                nOfBearings, OffsetFromSupportStation);

            // Right sets are built only in the two-set layout. In the one-set layout both right
            // fields stay null.
            if (bearingSetCount == BElementSetCount.Two)
            {
                rightBearinSet = new BBearingSet2(support, BElementSide.Right,
                    nOfBearings, OffsetFromSupportStation);

                rightPedestalSet = new BBearingPedestalSet(support, BElementSide.Right,
                    nOfBearings, OffsetFromSupportStation);
            }

            // Only the bearing sets take the family name. Pedestal sets get none here, and none in
            // OnFamilyNameChanged either.
            leftBearingSet.FamilyName = this.FamilyName;
            if (null != rightBearinSet)
                rightBearinSet.FamilyName = this.FamilyName;

            // Set initial values
            isBearingValuesChangeEnabled = true;           
            // Fills the group's parameters from the freshly built sets, so the group starts with
            // the sets' values rather than its own defaults.
            CopyParametersFromBearingSets();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BOneBentBearingGroup"/> class
        /// and deserializes the serialized data.
        /// </summary>
        /// <param name="info">
        /// The data needed to serialize or deserialize an object.
        /// </param>
        /// <param name="context">
        /// The source and destination of a serialized stream 
        /// associated with a serialized object.
        /// </param>
        protected BOneBentBearingGroup(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Only the forwarding flag is set here. The count, the front flag and the sets are
            // read in OnCreating.
            isBearingValuesChangeEnabled = true;
        } 
        #endregion

        #region Serialization
        /// <summary>
        /// Reads back what GetObjectData wrote, using the same key strings. A key changed in one
        /// method must be changed in the other.
        /// </summary>
        protected override void OnCreating(SerializationInfo info, StreamingContext context)
        {
            base.OnCreating(info, context);

            // The count is read first because it decides below whether index 1 of the lists is
            // read.
            bearingSetCount = (BElementSetCount)info.GetValue("BearingSetsCountPropertyName", 
                typeof(BElementSetCount));
            try
            {
                // If this key is missing or cannot be read as a Boolean, the exception is
                // swallowed and the group is treated as not front.
                isFront = info.GetBoolean("IsFrontPropertyName");
            }
            catch (Exception)
            {
                isFront = false;
            }

            // Empty lists that BEx.Deserialize fills from the stored data.
            List<BBearingSet2> bearingSets = new List<BBearingSet2>();
            List<BBearingPedestalSet> bearingPedestalSets = new List<BBearingPedestalSet>();

            // The lists come back in the order GetObjectData added them, so the left set sits at
            // index 0 and the right set, if any, at index 1.
            BEx.Deserialize(info, context, "BearingSetsPropertyName", bearingSets);
            BEx.Deserialize(info, context, "BearingPedestalSetsPropertyName", bearingPedestalSets);

            // GetObjectData adds the left sets unconditionally, so index 0 holds them.
            leftBearingSet = bearingSets[0];
            leftPedestalSet = bearingPedestalSets[0];

            // Index 1 is read only for the Two count. For One, the right fields stay null.
            if (bearingSetCount == BElementSetCount.Two)
            {
                rightBearinSet = bearingSets[1];
                rightPedestalSet = bearingPedestalSets[1];
            }
        }

        /// <summary>
        /// Pulls values up from the sets into the group's parameters. Each group parameter takes
        /// the value of the parameter with the same bridge name on the left bearing set, or failing
        /// that on the left pedestal set. Parameters found on neither keep their value. Only the
        /// left sets are searched, so in the two-set layout the shared dimensions come from the
        /// left sets.
        /// </summary>
        protected virtual void CopyParametersFromBearingSets()
        {
            foreach (IBParameter p in GetParameters())
            {
                IBParameter p2 = leftBearingSet.GetParameterByBridgeName(p.BridgeName);
                if (p2 == null)
                    p2 = leftPedestalSet.GetParameterByBridgeName(p.BridgeName);

                // A group parameter with no match on either left set, such as one supplied by the
                // base, is left unchanged.
                if (p2 != null)
                    p.Value = p2.Value;
            }

            // multi
            NBearings1_.Value = leftBearingSet.NOfElements;
            // Count and offsets are then set directly from the set properties: for the first set
            // from the left set, and in the two-set layout for the second set from the right set.
            LeftmostBearingOffset1_.Value = leftBearingSet.LeftmostElementOffset;
            RightmostBearingOffset1_.Value = leftBearingSet.RightmostElementOffset;

            if (BearingSetCount == BElementSetCount.Two)
            {
                // This branch reads the right set, so the count must already be Two and the right
                // sets built, as in DivideBearingSets after the setter has stored the new count.
                NBearings2_.Value = rightBearinSet.NOfElements;
                LeftmostBearingOffset2_.Value = rightBearinSet.LeftmostElementOffset;
                RightmostBearingOffset2_.Value = rightBearinSet.RightmostElementOffset;
            }
        }
        #endregion

        #region BBearingGroup Overrides
        /// <summary>
        /// Reports the group as a collection whose members are enumerated by GetElements.
        /// </summary>
        public override bool IsCollection
        {
            get { return true; }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Backing field for the lazily built parameter below. It stays null until
        /// BearingPedestalWidth_ is first read.
        /// </summary>
        BParameter<IBLength> bearingPedestalWidth = null;
        /// <summary>
        /// Parameter BearingPedestalWidth
        /// </summary>
        private BParameter<IBLength> BearingPedestalWidth_
        {
            get
            {
                // Built once, on first read, with its bridge name, symbol and group name. Later
                // reads return the same instance, so the validation functions are added only once.
                if (bearingPedestalWidth == null)
                {
                    bearingPedestalWidth = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalWidth",
                        BParameterSymbol.BearingPedestalWidth, "BearingPedestalDimensions");
                    // Each dimension parameter is checked against the maximum length value and for
                    // being positive.
                    bearingPedestalWidth.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalWidth));
                    bearingPedestalWidth.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingPedestalWidth));
                }
                return bearingPedestalWidth;
            }
        }

        private BParameter<IBLength> BearingPedestalWidthParameter
        {
            get
            {
                // The lazily built parameter is returned only if the base Parameters collection
                // contains it. Otherwise the shared Empty parameter is returned, and the public
                // property reads and writes that instead.
                if (Parameters.Contains(BearingPedestalWidth_))
                    return BearingPedestalWidth_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> bearingPedestalMinHeight = null;
        /// <summary>
        /// Parameter BearingPedestalMinHeight
        /// </summary>
        private BParameter<IBLength> BearingPedestalMinHeight_
        {
            get
            {
                if (bearingPedestalMinHeight == null)
                {
                    // Same lazy pattern as the pedestal width, under the bridge name
                    // NotifyParameterChanged checks for the minimum pedestal height.
                    bearingPedestalMinHeight = new BParameter<IBLength>(this,
                        "Bearings_MinBearingPedestalHeight",
                        BParameterSymbol.MinBearingPedestalHeight, "BearingPedestalDimensions");
                    bearingPedestalMinHeight.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalMinHeight));
                    bearingPedestalMinHeight.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingPedestalMinHeight));
                }
                return bearingPedestalMinHeight;
            }
        }

        private BParameter<IBLength> BearingPedestalMinHeightParameter
        {
            get
            {
                if (Parameters.Contains(BearingPedestalMinHeight_))
                    return BearingPedestalMinHeight_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> bearingPedestalThickness1 = null;
        /// <summary>
        /// Parameter BearingPedestalThickness1
        /// </summary>
        private BParameter<IBLength> BearingPedestalThickness1_
        {
            get
            {
                if (bearingPedestalThickness1 == null)
                {
                    // The bridge name is the pedestal depth one, which is the name
                    // NotifyParameterChanged and the pedestal sets use for this thickness.
                    bearingPedestalThickness1 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalDepth1",
                        BParameterSymbol.BearingPedestalDepth1, "BearingPedestalDimensions");
                    bearingPedestalThickness1.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalThickness1));
                    bearingPedestalThickness1.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingPedestalThickness1));
                }
                return bearingPedestalThickness1;
            }
        }

        private BParameter<IBLength> BearingPedestalThickness1Parameter
        {
            get
            {
                if (Parameters.Contains(BearingPedestalThickness1_))
                    return BearingPedestalThickness1_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> bearingPedestalThickness2 = null;
        /// <summary>
        /// Parameter BearingPedestalThickness2
        /// </summary>
        private BParameter<IBLength> BearingPedestalThickness2_
        {
            get
            {
                if (bearingPedestalThickness2 == null)
                {
                    // Second pedestal depth, built and validated exactly like the first and
                    // forwarded under its own bridge name.
                    bearingPedestalThickness2 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalDepth2",
                        BParameterSymbol.BearingPedestalDepth2, "BearingPedestalDimensions");
                    bearingPedestalThickness2.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalThickness2));
                    bearingPedestalThickness2.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingPedestalThickness2));
                }
                return bearingPedestalThickness2;
            }
        }

        private BParameter<IBLength> BearingPedestalThickness2Parameter
        {
            get
            {
                if (Parameters.Contains(BearingPedestalThickness2_))
                    return BearingPedestalThickness2_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> bearingHeight = null;
        /// <summary>
        /// Parameter BearingHeight
        /// </summary>
        private BParameter<IBLength> BearingHeight_
        {
            get
            {
                if (bearingHeight == null)
                {
                    // The bearing dimensions belong to the group BearingDimensions and are
                    // forwarded to the bearing sets rather than the pedestal sets.
                    bearingHeight = new BParameter<IBLength>(this,
                        "Bearings_BearingHeight", BParameterSymbol.BearingHeight,
                        "BearingDimensions");
                    bearingHeight.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingHeight));
                    bearingHeight.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingHeight));
                }
                return bearingHeight;
            }
        }

        private BParameter<IBLength> BearingHeightParameter
        {
            get
            {
                if (Parameters.Contains(BearingHeight_))
                    return BearingHeight_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> bearingThickness = null;
        /// <summary>
        /// Parameter BearingThickness
        /// </summary>
        private BParameter<IBLength> BearingThickness_
        {
            get
            {
                if (bearingThickness == null)
                {
                    // The bridge name here is the bearing depth one, and that name is what the
                    // bearing sets are searched with.
                    bearingThickness = new BParameter<IBLength>(this,
                        "Bearings_BearingDepth", BParameterSymbol.BearingDepth,
                        "BearingDimensions");
                    bearingThickness.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingThickness));
                    bearingThickness.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingThickness));
                }
                return bearingThickness;
            }
        }

        private BParameter<IBLength> BearingThicknessParameter
        {
            get
            {
                if (Parameters.Contains(BearingThickness_))
                    return BearingThickness_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> bearingWidth = null;
        /// <summary>
        /// Parameter BearingWidth
        /// </summary>
        private BParameter<IBLength> BearingWidth_
        {
            get
            {
                if (bearingWidth == null)
                {
                    bearingWidth = new BParameter<IBLength>(this,
                        "Bearings_BearingWidth", BParameterSymbol.BearingWidth,
                        "BearingDimensions");
                    bearingWidth.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingWidth));
                    bearingWidth.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bearingWidth));
                }
                return bearingWidth;
            }
        }

        private BParameter<IBLength> BearingWidthParameter
        {
            get
            {
                if (Parameters.Contains(BearingWidth_))
                    return BearingWidth_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBNumber> nBearings1 = null;
        /// <summary>
        /// Parameter NBearings1
        /// </summary>
        private BParameter<IBNumber> NBearings1_
        {
            get
            {
                if (nBearings1 == null)
                {
                    // The bearing count gets no validation functions, unlike the length
                    // parameters.
                    nBearings1 = new BParameter<IBNumber>(this,
                        "Bearings_NBearings1", BParameterSymbol.NBearings1,
                        "BearingSet");
                }
                return nBearings1;
            }
        }

        private BParameter<IBNumber> NBearings1Parameter
        {
            get
            {
                // The same containment check as the other wrappers. NBearings1 casts the value
                // read through it to int.
                if (Parameters.Contains(NBearings1_))
                    return NBearings1_;

                return BParameter<IBNumber>.Empty;
            }
        }

        BParameter<IBLength> leftmostBearingOffset1 = null;
        /// <summary>
        /// Parameter LeftmostBearingOffset
        /// </summary>
        private BParameter<IBLength> LeftmostBearingOffset1_
        {
            get
            {
                if (leftmostBearingOffset1 == null)
                {
                    // Offsets get only the maximum length check and are not checked for being
                    // positive.
                    leftmostBearingOffset1 = new BParameter<IBLength>(this,
                        "Bearings_LeftmostBearingOffset1",
                        BParameterSymbol.LeftmostBearingOffset1, "BearingSet");
                    leftmostBearingOffset1.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(leftmostBearingOffset1));
                }
                return leftmostBearingOffset1;
            }
        }

        private BParameter<IBLength> LeftmostBearingOffset1Parameter
        {
            get
            {
                if (Parameters.Contains(LeftmostBearingOffset1_))
                    return LeftmostBearingOffset1_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> rightmostBearingOffset1 = null;
        /// <summary>
        /// Parameter RightmostBearingOffset
        /// </summary>
        private BParameter<IBLength> RightmostBearingOffset1_
        {
            get
            {
                if (rightmostBearingOffset1 == null)
                {
                    rightmostBearingOffset1 = new BParameter<IBLength>(this,
                        "Bearings_RightmostBearingOffset1",
                        BParameterSymbol.RightmostBearingOffset1, "BearingSet");
                    rightmostBearingOffset1.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(rightmostBearingOffset1));
                }
                return rightmostBearingOffset1;
            }
        }

        private BParameter<IBLength> RightmostBearingOffset1Parameter
        {
            get
            {
                if (Parameters.Contains(RightmostBearingOffset1_))
                    return RightmostBearingOffset1_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBNumber> nBearings2 = null;
        /// <summary>
        /// Parameter NBearings2
        /// </summary>
        private BParameter<IBNumber> NBearings2_
        {
            get
            {
                if (nBearings2 == null)
                {
                    // Parameters of the second set carry the group name BearingSetRight, while
                    // those of the first set carry BearingSet.
                    nBearings2 = new BParameter<IBNumber>(this,
                        "Bearings_NBearings2", BParameterSymbol.NBearings2,
                        "BearingSetRight");
                }
                return nBearings2;
            }
        }

        private BParameter<IBNumber> NBearings2Parameter
        {
            get
            {
                if (Parameters.Contains(NBearings2_))
                    return NBearings2_;

                return BParameter<IBNumber>.Empty;
            }
        }

        BParameter<IBLength> leftmostBearingOffset2 = null;
        /// <summary>
        /// Parameter LeftmostBearingOffset2
        /// </summary>
        private BParameter<IBLength> LeftmostBearingOffset2_
        {
            get
            {
                if (leftmostBearingOffset2 == null)
                {
                    leftmostBearingOffset2 = new BParameter<IBLength>(this,
                        "Bearings_LeftmostBearingOffset2",
                        BParameterSymbol.LeftmostBearingOffset2, "BearingSetRight");
                    leftmostBearingOffset2.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(leftmostBearingOffset2));
                }
                return leftmostBearingOffset2;
            }
        }

        private BParameter<IBLength> LeftmostBearingOffset2Parameter
        {
            get
            {
                if (Parameters.Contains(LeftmostBearingOffset2_))
                    return LeftmostBearingOffset2_;

                return BParameter<IBLength>.Empty;
            }
        }

        BParameter<IBLength> rightmostBearingOffset2 = null;
        /// <summary>
        /// Parameter RightmostBearingOffset2
        /// </summary>
        private BParameter<IBLength> RightmostBearingOffset2_
        {
            get
            {
                if (rightmostBearingOffset2 == null)
                {
                    rightmostBearingOffset2 = new BParameter<IBLength>(this,
                        "Bearings_RightmostBearingOffset2",
                        BParameterSymbol.RightmostBearingOffset2, "BearingSetRight");
                    rightmostBearingOffset2.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(rightmostBearingOffset2));
                }
                return rightmostBearingOffset2;
            }
        }

        private BParameter<IBLength> RightmostBearingOffset2Parameter
        {
            get
            {
                if (Parameters.Contains(RightmostBearingOffset2_))
                    return RightmostBearingOffset2_;

                return BParameter<IBLength>.Empty;
            }
        }

        /// <summary>
        /// Writes the count, the front flag and both kinds of sets under the keys OnCreating reads.
        /// In each list the left set always comes first, and the right one follows only if it
        /// exists.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            List<BBearingSet2> bearingSets = new List<BBearingSet2>();
            bearingSets.Add(leftBearingSet);
            if (rightBearinSet != null)
                bearingSets.Add(rightBearinSet);

            List<BBearingPedestalSet> bearingPedestalSets = new List<BBearingPedestalSet>();
            bearingPedestalSets.Add(leftPedestalSet);
            if (rightPedestalSet != null)
                bearingPedestalSets.Add(rightPedestalSet);

            // The keys must stay identical to the ones OnCreating reads, or the data cannot be
            // restored.
            info.AddValue("BearingSetsCountPropertyName", bearingSetCount);
            info.AddValue("IsFrontPropertyName", isFront);
            BEx.Serialize(info, context, "BearingSetsPropertyName", bearingSets);
            BEx.Serialize(info, context, "BearingPedestalSetsPropertyName", bearingPedestalSets);
        }
        #endregion

        #region Events
        /// <summary>
        /// Pushes the group's family name down to the bearing sets before the base handler runs.
        /// The pedestal sets are left untouched.
        /// </summary>
        protected override void OnFamilyNameChanged()
        {
            if (leftBearingSet != null)
                leftBearingSet.FamilyName = FamilyName;
            if (rightBearinSet != null)
                rightBearinSet.FamilyName = FamilyName;

            base.OnFamilyNameChanged();
        }

        protected override void OnFamilyTypeNameChanged()
        {
            // A null type name is not forwarded, so the sets keep their previous type name.
            if (FamilyTypeName != null)
            {
                if (leftBearingSet != null)
                    leftBearingSet.FamilyTypeName = FamilyTypeName;
                if (rightBearinSet != null)
                    rightBearinSet.FamilyTypeName = FamilyTypeName;
            }

            base.OnFamilyTypeNameChanged();
        }

        /// <summary>
        /// Routes a changed group parameter to the sets by its bridge name. Pedestal dimensions go
        /// to the pedestal sets, bearing dimensions to the bearing sets, counts and offsets to both
        /// sets of the same side, and the support station offset to all sets. The base handler
        /// always runs first.
        /// </summary>
        public override void NotifyParameterChanged(IBParameter parameter)
        {
            base.NotifyParameterChanged(parameter);

            // With forwarding off, the group's value changes but the sets keep their old values.
            if (!isBearingValuesChangeEnabled)
                return;

            // pass pedestal dimensions on to the pedestal sets
            if (parameter.BridgeName == "Bearings_BearingPedestalWidth")
                SetParameterValueOnBearingPedestalSets(parameter);
            if (parameter.BridgeName == "Bearings_MinBearingPedestalHeight")
                SetParameterValueOnBearingPedestalSets(parameter);
            if (parameter.BridgeName == "Bearings_BearingPedestalDepth1")
                SetParameterValueOnBearingPedestalSets(parameter);
            if (parameter.BridgeName == "Bearings_BearingPedestalDepth2")
                SetParameterValueOnBearingPedestalSets(parameter);

            // pass bearing dimensions on to the bearing sets
            if (parameter.BridgeName == "Bearings_BearingHeight")
                SetParameterValueOnBearingSets(parameter);
            if (parameter.BridgeName == "Bearings_BearingDepth")
                SetParameterValueOnBearingSets(parameter);
            if (parameter.BridgeName == "Bearings_BearingWidth")
                SetParameterValueOnBearingSets(parameter);

            // Count and offsets are read back through the public properties, so NBearings1 passes
            // through an int cast. For example, a value of 3.0 sets both left sets to 3 elements.
            if (parameter.BridgeName == "Bearings_NBearings1")
            {
                leftBearingSet.NOfElements = NBearings1;
                leftPedestalSet.NOfElements = NBearings1;
            }
            if (parameter.BridgeName == "Bearings_LeftmostBearingOffset1")
            {
                leftBearingSet.LeftmostElementOffset = LeftmostBearingOffset1;
                leftPedestalSet.LeftmostElementOffset = LeftmostBearingOffset1;
            }
            if (parameter.BridgeName == "Bearings_RightmostBearingOffset1")
            {
                leftBearingSet.RightmostElementOffset = RightmostBearingOffset1;
                leftPedestalSet.RightmostElementOffset = RightmostBearingOffset1;
            }

            // These three names address the right sets, which exist only in the two-set layout.
            // GetParameters lists these parameters only when the count is Two.
            if (parameter.BridgeName == "Bearings_NBearings2")
            {
                rightBearinSet.NOfElements = NBearings2;
                rightPedestalSet.NOfElements = NBearings2;
            }
            if (parameter.BridgeName == "Bearings_LeftmostBearingOffset2")
            {
                rightBearinSet.LeftmostElementOffset = LeftmostBearingOffset2;
                rightPedestalSet.LeftmostElementOffset = LeftmostBearingOffset2;
            }
            if (parameter.BridgeName == "Bearings_RightmostBearingOffset2")
            {
                rightBearinSet.RightmostElementOffset = RightmostBearingOffset2;
                rightPedestalSet.RightmostElementOffset = RightmostBearingOffset2;
            }

            // The support station offset is passed to both the bearing and the pedestal sets,
            // which look it up under the same bridge name.
            if (parameter.BridgeName == "OnSupportElement_OffsetFromSupportStation")
            {                
                SetParameterValueOnBearingSets(parameter);
                SetParameterValueOnBearingPedestalSets(parameter);
            }
        }

        /// <summary>
        /// Copies one value to the parameter with the same bridge name on each pedestal set. The
        /// lookup result is used directly, so every pedestal set needs a parameter with that name.
        /// </summary>
        private void SetParameterValueOnBearingPedestalSets(IBParameter param)
        {
            leftPedestalSet.GetParameterByBridgeName(param.BridgeName).Value
                = param.Value;
            if (rightPedestalSet != null)
                rightPedestalSet.GetParameterByBridgeName(param.BridgeName).Value
                    = param.Value;
        }

        /// <summary>
        /// Bearing-set counterpart of the pedestal helper above. It likewise needs each bearing set
        /// to have a parameter with that bridge name.
        /// </summary>
        protected virtual void SetParameterValueOnBearingSets(IBParameter param)
        {
            leftBearingSet.GetParameterByBridgeName(param.BridgeName).Value = param.Value;
            if (rightBearinSet != null)
                rightBearinSet.GetParameterByBridgeName(param.BridgeName).Value = param.Value;
        }
        #endregion

        #region Methods
        /// <summary>
        /// For a model, we prefer to have two sets of bearing. This is
        /// needed when skew is not zero. However, when user changes
        /// the skew to zero we need to join two set into one.
        /// </summary>
        public virtual void ConcatBearingSets()
        {
            // The right sets must exist here. The method dereferences them without a check and is
            // only reached from BearingSetCount when the count goes from Two to One.
            leftBearingSet.NOfElements += rightBearinSet.NOfElements;
            // The joined set keeps the left set's leftmost offset and takes the right set's
            // rightmost offset. For example, 3 left and 2 right bearings become one center set of
            // 5 spanning both outer offsets.
            leftBearingSet.RightmostElementOffset = rightBearinSet.RightmostElementOffset;
            leftBearingSet.Side = BElementSide.Center;

            // The right bearing set is dropped first. Only the right pedestal set is still read
            // below.
            rightBearinSet = null;

            // Pedestals are joined the same way, so they keep matching the bearings in count,
            // outer offsets and side.
            leftPedestalSet.NOfElements += rightPedestalSet.NOfElements;
            leftPedestalSet.RightmostElementOffset = rightPedestalSet.RightmostElementOffset;
            leftPedestalSet.Side = BElementSide.Center;

            // With both right fields null and the count already One, the recopy below reads only
            // the left sets.
            rightPedestalSet = null;
            // The group's first-set parameters take the joined set's count and offsets, so a
            // later division starts from them.
            CopyParametersFromBearingSets();
        }

        /// <summary>
        /// When skew changes from zero to non-zero the bearings are divided
        /// into a left and a right set of bearings.
        /// </summary>
        public virtual void DivideBearingSets()
        {
            // Splits the current count by road width, then builds the new right sets and narrows
            // the left ones. The setter has already stored Two, so CopyParametersFromBearingSets
            // below also reads the new right set.
            int nLeft, nRight;
            SplitBearings(leftBearingSet.NOfElements, out nLeft, out nRight);

            // The new right sets are built with nRight, and the left set's count is reduced to
            // nLeft through NBearings1 once the offsets below have been set.
            rightBearinSet = new BBearingSet2(Support, BElementSide.Right, nRight,
                OffsetFromSupportStation);
            rightPedestalSet = new BBearingPedestalSet(Support, BElementSide.Right,
                nRight, OffsetFromSupportStation);
            // As in the constructor, only the bearing set takes the family names. The type name is
            // copied only when it is not null.
            rightBearinSet.FamilyName = FamilyName;
            if (FamilyTypeName != null)
                rightBearinSet.FamilyTypeName = FamilyTypeName;

            // Set initial bearing configuration
            double first = leftBearingSet.LeftmostElementOffset;
            // These are read before any parameter changes, so they describe the still-joined set.
            double last = leftBearingSet.RightmostElementOffset;
            // Half the bearing spacing becomes the inner offset of both sets. With a spacing of
            // 2.4, the left set's rightmost offset and the right set's leftmost offset are each
            // 1.2, while the outer offsets keep the joined set's first and last values.
            double half = leftBearingSet.ElementDistance / 2;
            // The group's parameters take the sets' values first, so each assignment below
            // reaches the sets.
            CopyParametersFromBearingSets();

            // After this, the left set spans from first to half and the right set from half to
            // last.
            RightmostBearingOffset1Parameter.Value = half;
            LeftmostBearingOffset1Parameter.Value = first;
            RightmostBearingOffset2Parameter.Value = last;
            LeftmostBearingOffset2Parameter.Value = half;
            // The spacing above is the joined set's, so the left set turns to the left side only now.
            leftBearingSet.Side = BElementSide.Left;
            leftPedestalSet.Side = BElementSide.Left;
            // The count is changed last, after the sides and offsets. The right sets already hold
            // nRight from their construction.
            NBearings1Parameter.Value = nLeft;
        }

        /// <summary>
        /// Shares n bearings between the left and right sets in proportion to the road width on
        /// each side of the bearings. For example, with n = 4, a left width of 6 and a right width
        /// of 3, the ratio is 2, so n2 = (int)(4 / 3) = 1 and n1 = 3.
        /// </summary>
        private void SplitBearings(int n, out int n1, out int n2)
        {
            // Each width is the support's road width on that side for this group, less the first
            // set's current outer offset on that side. Both widths are clamped at zero below.
            double leftWidth = Support.GetRoadLeftWidth(this) - LeftmostBearingOffset1Parameter.Value;

            double rightWidth = Support.GetRoadRightWidth(this)  -
                RightmostBearingOffset1Parameter.Value;
            if (leftWidth < 0.0)
                leftWidth = 0.0;
            if (rightWidth < 0.0)
                rightWidth = 0.0;

            // A zero right width gives a ratio of zero, which hands all n bearings to n2 before
            // the corrections below and avoids dividing by zero.
            double intervalsInEachSide = (0.0 == rightWidth) ? 0.0 : (leftWidth / rightWidth);
            // The cast truncates, so the right side gets the rounded-down share and the left side
            // gets the rest.
            n2 = (int)((double)n / (1.0 + intervalsInEachSide));
            n1 = n - n2;

            // Each side gets at least one bearing, taken from the other side only if that side has
            // more than one. For n = 1, both sides end with 1.
            if (n1 == 0)
            {
                n1 += 1;
                if (n2 > 1)
                    n2 -= 1;
            }
            if (n2 == 0)
            {
                n2 += 1;
                if (n1 > 1)
                    n1 -= 1;
            }
        } 
        #endregion

        #region IEnumerable
        /// <summary>
        /// Yields each bearing set before its pedestal set: the left pair first, and the right pair
        /// only when it exists.
        /// </summary>
        public override IEnumerable<BElement> GetElements()
        {
            yield return leftBearingSet;
            yield return leftPedestalSet;
            if (rightBearinSet != null)
            {
                yield return rightBearinSet;
                yield return rightPedestalSet;
            }
        }

        /// <summary>
        /// Lists the base parameters, then the seven dimension parameters, then the count and
        /// offsets of the first set, and those of the second set only for the Two count.
        /// CopyParametersFromBearingSets walks this same sequence.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter p in base.GetParameters())
            {
                yield return p;
            }

            // Reading each property builds its parameter on first use, so enumerating here creates
            // every parameter it yields.
            yield return BearingHeight_;
            yield return BearingWidth_;
            yield return BearingThickness_;
            yield return BearingPedestalWidth_;
            yield return BearingPedestalMinHeight_;
            yield return BearingPedestalThickness1_;
            yield return BearingPedestalThickness2_;

            // Multi 
            yield return NBearings1_;
            yield return LeftmostBearingOffset1_;
            yield return RightmostBearingOffset1_;

            if (BearingSetCount == BElementSetCount.Two)
            {
                yield return NBearings2_;
                yield return LeftmostBearingOffset2_;
                yield return RightmostBearingOffset2_;
            }
        }
        #endregion

        #region Properties        
        public bool IsFront
        {
            get { return isFront; }
            set
            {
                // Stores the flag and copies it to every set that exists, bearings and pedestals
                // alike.
                isFront = value;

                leftBearingSet.IsFront = value;
                leftPedestalSet.IsFront = value;
                if (rightBearinSet != null)
                    rightBearinSet.IsFront = value;
                if (rightPedestalSet != null)
                    rightPedestalSet.IsFront = value;
            }
        }

        public BElementSetCount BearingSetCount
        {
            get { return bearingSetCount; }
            set
            {
                BElementSetCount prevBearingCntType = bearingSetCount;
                // The new count is stored before dividing or joining, so GetParameters and
                // CopyParametersFromBearingSets, run inside those methods, already see the new
                // layout.
                bearingSetCount = value;

                // Setting the same count again does nothing.
                if (prevBearingCntType != bearingSetCount)
                {
                    // Going from One toward another count divides the set, and anything else
                    // joins them, so any change here must keep the call and the stored value
                    // consistent.
                    if (prevBearingCntType == BElementSetCount.One)
                        DivideBearingSets();
                    else
                        ConcatBearingSets();
                }
            }
        }
        /// <summary>
        /// The left and right getters return null in the one-set layout. Each layout therefore
        /// exposes either the left and right views or the center view.
        /// </summary>
        public BBearingSet2 LeftBearingSet
        {
            get
            {
                if (bearingSetCount == BElementSetCount.Two)
                    return leftBearingSet;

                return null;
            }
        }
       
        public BBearingSet2 RightBearingSet
        {
            get
            {
                if (bearingSetCount == BElementSetCount.Two)
                    return rightBearinSet;

                return null;
            }
        }

        /// <summary>
        /// Returns the same leftBearingSet field as LeftBearingSet, under this name and only for
        /// the One count.
        /// </summary>
        public BBearingSet2 CenterBearingSet
        {
            get
            {
                if (bearingSetCount == BElementSetCount.One)
                    return leftBearingSet;

                return null;
            }
        }

        public BBearingPedestalSet LeftBearingPedestalSet
        {
            get
            {
                if (bearingSetCount == BElementSetCount.Two)
                    return leftPedestalSet;

                return null;
            }
        }

        public BBearingPedestalSet RightBearingPedestalSet
        {
            get
            {
                if (bearingSetCount == BElementSetCount.Two)
                    return rightPedestalSet;

                return null;
            }
        }

        /// <summary>
        /// Returns the same leftPedestalSet field as LeftBearingPedestalSet, and only for the One
        /// count.
        /// </summary>
        public BBearingPedestalSet CenterBearingPedestalSet
        {
            get
            {
                if (bearingSetCount == BElementSetCount.One)
                    return leftPedestalSet;

                return null;
            }
        }

        /// <summary>
        /// The dimension properties go through the containment-checked wrappers, so a parameter
        /// missing from Parameters makes them use Empty.
        /// </summary>
        public double BearingHeight
        {
            get { return BearingHeightParameter.Value; }
            set { BearingHeightParameter.Value = value; }
        }

        public double BearingWidth
        {
            get { return BearingWidthParameter.Value; }
            set { BearingWidthParameter.Value = value; }
        }

        public double BearingThickness
        {
            get { return BearingThicknessParameter.Value; }
            set { BearingThicknessParameter.Value = value; }
        }

        public double BearingPedestalMinHeight
        {
            get { return BearingPedestalMinHeightParameter.Value; }
            set { BearingPedestalMinHeightParameter.Value = value; }
        }

        public double BearingPedestalWidth
        {
            get { return BearingPedestalWidthParameter.Value; }
            set { BearingPedestalWidthParameter.Value = value; }
        }

        public double BearingPedestalThickness1
        {
            get { return BearingPedestalThickness1Parameter.Value; }
            set { BearingPedestalThickness1Parameter.Value = value; }
        }

        public double BearingPedestalThickness2
        {
            get { return BearingPedestalThickness2Parameter.Value; }
            set { BearingPedestalThickness2Parameter.Value = value; }
        }

        /// <summary>
        /// The stored value is cast to int, which drops any fraction.
        /// </summary>
        public int NBearings1
        {
            get { return (int) NBearings1Parameter.Value; }
            set { NBearings1Parameter.Value = value; }
        }
        public double LeftmostBearingOffset1
        {
            get { return LeftmostBearingOffset1Parameter.Value; }
            set { LeftmostBearingOffset1Parameter.Value = value; }
        }
        public double RightmostBearingOffset1
        {
            get { return RightmostBearingOffset1Parameter.Value; }
            set { RightmostBearingOffset1Parameter.Value = value; }
        }

        public int NBearings2
        {
            get { return (int)NBearings2Parameter.Value; }
            set { NBearings2Parameter.Value = value; }
        }
        public double LeftmostBearingOffset2
        {
            get { return LeftmostBearingOffset2Parameter.Value; }
            set { LeftmostBearingOffset2Parameter.Value = value; }
        }
        public double RightmostBearingOffset2
        {
            get { return RightmostBearingOffset2Parameter.Value; }
            set { RightmostBearingOffset2Parameter.Value = value; }
        }
        #endregion

        #region Validation
        /// <summary>
        /// Created once on first read and bound to this group. Later reads return the same
        /// instance.
        /// </summary>
        public BElementValidator2 Validator
        {
            get
            {
                if (validator == null)
                {
                    validator = new BElementValidator2(this);

                    validator.AddValidationFunction(
                        new BElementValidationFunctionDelegate(
                        delegate(BElement element, BElementMessages messages)
                        {
                            return 0;
                        }
                        ));
                }

                return validator;
            }
        } 
        #endregion
    }
}
