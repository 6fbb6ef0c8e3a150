/*
 * Models the bearings of a support that carries bearings. The bearings sit in one BBearingSet
 * spanning the whole width, or in a left set and a right set when the parent support has the
 * TwoSlopes category. Lazily built bridge parameters hold the pedestal and bearing dimensions,
 * bearing counts, edge offsets and read-only spacings. Their ValueChanged handlers push edits down
 * into the sets, ReadParameterValues pulls set values back up, and set PropertyChanged events feed
 * the computed spacing back. UpdateBearingSets splits or merges the sets when the parent's slope
 * category changes. When a reference ("first") element is assigned, categories, counts and offsets
 * are copied from it and translated between one-set and two-set layouts.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    [Serializable]
    public class BBearings : BElementChild<BSupportWithBearings>
    {
        /// <summary>
        /// Key under which the bearing set list is written by GetObjectData and read back in the
        /// deserializing OnCreating; both sides must use the same string or the sets are lost on
        /// load.
        /// </summary>
        protected string BearingSetsPropertyName = "BearingSets";

        /// <summary>
        /// Stays null until UpdateBearingSets first runs. After that it holds one set (Center side)
        /// or two sets, with index 0 the left set and index 1 the right set. Many handlers below
        /// index [0] and [1] directly, so they rely on this shape.
        /// </summary>
        private List<BBearingSet> _bearingSets = null;

        /// <summary>
        /// Each parameter field below is filled once, by its matching ...ParameterCore getter.
        /// Fields ending in 1 describe the set at index 0 and fields ending in 2 describe the set
        /// at index 1; the unnumbered dimension fields apply to every set.
        /// </summary>
        private BParameter<IBLength> _BearingPedestalWidth;
        private BParameter<IBLength> _BearingPedestalMinHeight;
        private BParameter<IBLength> _BearingPedestalDepth1;
        private BParameter<IBLength> _BearingPedestalDepth2;
        private BParameter<IBLength> _BearingHeight;
        private BParameter<IBLength> _BearingDepth;
        private BParameter<IBLength> _BearingWidth;
        private BParameter<IBNumber> _NBearings1;
        private BParameter<IBLength> _LeftmostBearingOffset1;
        private BParameter<IBLength> _RightmostBearingOffset1;
        private BParameter<IBLength> _BearingDistance1;
        private BParameter<IBNumber> _NBearings2;
        private BParameter<IBLength> _LeftmostBearingOffset2;
        private BParameter<IBLength> _RightmostBearingOffset2;
        private BParameter<IBLength> _BearingDistance2;

        /// <summary>
        /// Kept in a field so that the very same delegate instance can be subscribed in
        /// OnFirstElementSet and removed in OnFirstElementSetting; a fresh delegate would not
        /// unsubscribe the old one. It is assigned in both the normal constructor and the
        /// deserializing OnCreating.
        /// </summary>
        private ListChangedEventHandler FirstParentCategoriesChanged;

        /// <summary>
        /// Order matters here. The sets are created first, from the parent's categories, so that
        /// ReadParameterValues has a set at index 0 to read from. The station is copied only after
        /// that, and only then are the parent events subscribed.
        /// </summary>
        public BBearings(BSupportWithBearings parentElement) : base(parentElement)
        {
            UpdateBearingSets();
            ReadParameterValues();

            // The station mirrors the parent's station and is kept in step afterwards by
            // Parent_PropertyChanged.
            base.Station = base.Parent.Station;

            this.FirstParentCategoriesChanged = OnFirstParentCategoriesChanged;
            Parent.CategoriesChanged += new ListChangedEventHandler(OnParentCategoriesChanged);

            this.Parent.PropertyChanged += Parent_PropertyChanged;
        }

        /// <summary>
        /// Leaves its body empty. The bearing sets are restored in OnCreating(info, context), and
        /// the event subscriptions are added again in OnDeserialization.
        /// </summary>
        public BBearings(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>
        /// Only a "Station" change on the parent is acted on; every other property name is ignored.
        /// </summary>
        private void Parent_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "Station")
            {
                base.Station = base.Parent.Station;
            }
        }

        /// <summary>
        /// After the base setup, adopts the parent's pedestal-width category and its slope
        /// category. Each is looked up by its generic category type through BEx.Find.
        /// </summary>
        protected override void OnCreating()
        {
            base.OnCreating();
            Update(BEx.Find(Parent.Categories,
                typeof(BElementCategory<BElementCategory.BearingPedestal.Width>)));
            Update(BEx.Find(Parent.Categories,
                typeof(BElementCategory<BElementCategory.Slope.Sub>)));
        }


        /// <summary>
        /// The deserializing constructor does not run the normal constructor's body, so the
        /// delegate field is assigned again here. The list is recreated empty and filled from the
        /// stored data; the PropertyChanged subscriptions on those sets are added later, in
        /// OnDeserialization.
        /// </summary>
        protected override void OnCreating(SerializationInfo info, StreamingContext context)
        {
            FirstParentCategoriesChanged = OnFirstParentCategoriesChanged;
            base.OnCreating(info, context);

            _bearingSets = new List<BBearingSet>();
            BEx.Deserialize(info, context, BearingSetsPropertyName, _bearingSets);
        }

        #region Parameters

        /// <summary>
        /// Builds the parameter on first access and attaches its change handler and validations, so
        /// later reads return the same instance. The handler copies the new width into each bearing
        /// set through the non-Core accessor, which yields the Empty placeholder's value when this
        /// parameter is not registered in Parameters.
        /// </summary>
        protected virtual BParameter<IBLength> BearingPedestalWidthParameterCore
        {
            get
            {
                if (_BearingPedestalWidth == null)
                {
                    _BearingPedestalWidth = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalWidth",
                        BParameterSymbol.BearingPedestalWidth,
                        "BearingPedestalDimensions");

                    // Nothing is pushed into the sets while this element reports Initializing.
                    // GetBearingSets can itself create the sets if _bearingSets is still null.
                    _BearingPedestalWidth.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingPedestalWidth = BearingPedestalWidthParameter.Value;
                            }
                        }
                    };

                    // A value must pass both the maximum-length check and the positive check; the
                    // same pair guards the other six dimension parameters.
                    _BearingPedestalWidth.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingPedestalWidth));
                    _BearingPedestalWidth.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingPedestalWidth));
                }
                return _BearingPedestalWidth;
            }
        }

        /// <summary>
        /// Returns the real parameter only while it is registered in Parameters; otherwise reads
        /// and writes go to the shared BParameter&lt;IBLength&gt;.Empty. The other private
        /// accessors below follow this same rule.
        /// </summary>
        private BParameter<IBLength> BearingPedestalWidthParameter
        {
            get
            {
                if (!Parameters.Contains(BearingPedestalWidthParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingPedestalWidthParameterCore;
            }
        }

        /// <summary>
        /// Same lazy pattern as the pedestal width; each change is copied into every set's
        /// BearingPedestalMinHeight.
        /// </summary>
        protected virtual BParameter<IBLength> BearingPedestalMinHeightParameterCore
        {
            get
            {
                if (_BearingPedestalMinHeight == null)
                {
                    _BearingPedestalMinHeight = new BParameter<IBLength>(this,
                        "Bearings_MinBearingPedestalHeight",
                        BParameterSymbol.MinBearingPedestalHeight,
                        "BearingPedestalDimensions");

                    _BearingPedestalMinHeight.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingPedestalMinHeight = BearingPedestalMinHeightParameter.Value;
                            }
                        }
                    };

                    _BearingPedestalMinHeight.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingPedestalMinHeight));
                    _BearingPedestalMinHeight.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingPedestalMinHeight));
                }
                return _BearingPedestalMinHeight;
            }
        }

        private BParameter<IBLength> BearingPedestalMinHeightParameter
        {
            get
            {
                if (!Parameters.Contains(BearingPedestalMinHeightParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingPedestalMinHeightParameterCore;
            }
        }

        /// <summary>
        /// Same lazy pattern; each change is copied into every set's BearingPedestalDepth1.
        /// </summary>
        protected virtual BParameter<IBLength> BearingPedestalDepth1ParameterCore
        {
            get
            {
                if (_BearingPedestalDepth1 == null)
                {
                    _BearingPedestalDepth1 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalDepth1",
                        BParameterSymbol.BearingPedestalDepth1,
                        "BearingPedestalDimensions");

                    _BearingPedestalDepth1.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingPedestalDepth1 = BearingPedestalDepth1Parameter.Value;
                            }
                        }
                    };

                    _BearingPedestalDepth1.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingPedestalDepth1));
                    _BearingPedestalDepth1.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingPedestalDepth1));
                }
                return _BearingPedestalDepth1;
            }
        }

        private BParameter<IBLength> BearingPedestalDepth1Parameter
        {
            get
            {
                if (!Parameters.Contains(BearingPedestalDepth1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingPedestalDepth1ParameterCore;
            }
        }

        /// <summary>
        /// Same lazy pattern; each change is copied into every set's BearingPedestalDepth2.
        /// </summary>
        protected virtual BParameter<IBLength> BearingPedestalDepth2ParameterCore
        {
            get
            {
                if (_BearingPedestalDepth2 == null)
                {
                    _BearingPedestalDepth2 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalDepth2",
                        BParameterSymbol.BearingPedestalDepth2,
                        "BearingPedestalDimensions");

                    _BearingPedestalDepth2.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingPedestalDepth2 = BearingPedestalDepth2Parameter.Value;
                            }
                        }
                    };

                    _BearingPedestalDepth2.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingPedestalDepth2));
                    _BearingPedestalDepth2.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingPedestalDepth2));
                }
                return _BearingPedestalDepth2;
            }
        }

        private BParameter<IBLength> BearingPedestalDepth2Parameter
        {
            get
            {
                if (!Parameters.Contains(BearingPedestalDepth2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingPedestalDepth2ParameterCore;
            }
        }

        /// <summary>
        /// Bearing size parameters use the "BearingDimensions" group. A height change is copied
        /// into every set.
        /// </summary>
        protected virtual BParameter<IBLength> BearingHeightParameterCore
        {
            get
            {
                if (_BearingHeight == null)
                {
                    _BearingHeight = new BParameter<IBLength>(this,
                        "Bearings_BearingHeight",
                        BParameterSymbol.BearingHeight,
                        "BearingDimensions");

                    _BearingHeight.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingHeight = BearingHeightParameter.Value;
                            }
                        }
                    };

                    _BearingHeight.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingHeight));
                    _BearingHeight.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingHeight));
                }
                return _BearingHeight;
            }
        }

        private BParameter<IBLength> BearingHeightParameter
        {
            get
            {
                if (!Parameters.Contains(BearingHeightParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingHeightParameterCore;
            }
        }

        /// <summary>
        /// Same pattern as the bearing height, for the depth of the bearings in every set.
        /// </summary>
        protected virtual BParameter<IBLength> BearingDepthParameterCore
        {
            get
            {
                if (_BearingDepth == null)
                {
                    _BearingDepth = new BParameter<IBLength>(this,
                        "Bearings_BearingDepth",
                        BParameterSymbol.BearingDepth,
                        "BearingDimensions");

                    _BearingDepth.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingDepth = BearingDepthParameter.Value;
                            }
                        }
                    };

                    _BearingDepth.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingDepth));
                    _BearingDepth.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingDepth));
                }
                return _BearingDepth;
            }
        }

        private BParameter<IBLength> BearingDepthParameter
        {
            get
            {
                if (!Parameters.Contains(BearingDepthParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingDepthParameterCore;
            }
        }

        /// <summary>
        /// Same pattern as the bearing height, for the width of the bearings in every set.
        /// </summary>
        protected virtual BParameter<IBLength> BearingWidthParameterCore
        {
            get
            {
                if (_BearingWidth == null)
                {
                    _BearingWidth = new BParameter<IBLength>(this,
                                        "Bearings_BearingWidth",
                        BParameterSymbol.BearingWidth,
                        "BearingDimensions");

                    _BearingWidth.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            foreach (var item in GetBearingSets())
                            {
                                item.BearingWidth = BearingWidthParameter.Value;
                            }
                        }
                    };

                    _BearingWidth.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingWidth));
                    _BearingWidth.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BearingWidth));
                }
                return _BearingWidth;
            }
        }

        private BParameter<IBLength> BearingWidthParameter
        {
            get
            {
                if (!Parameters.Contains(BearingWidthParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingWidthParameterCore;
            }
        }

        /// <summary>
        /// Bearing count of the set at index 0. It is created in the "BearingSet" group, and
        /// GetParameters renames that group to "BearingSetLeft" when this element has TwoSlopes.
        /// The handler casts to int, which truncates, so 3.7 becomes 3 bearings.
        /// </summary>
        protected virtual BParameter<IBNumber> NBearings1ParameterCore
        {
            get
            {
                if (_NBearings1 == null)
                {
                    _NBearings1 = new BParameter<IBNumber>(this,
                        "Bearings_NBearings1",
                        BParameterSymbol.NBearings1,
                        "BearingSet");

                    _NBearings1.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            // Requires _bearingSets to be non-null with at least one entry when a
                            // change arrives outside initialization.
                            var bearingSet = _bearingSets[0];
                            bearingSet.NBearings = (int)this.NBearings1Parameter.Value;
                        }
                    };

                    _NBearings1.AddValidationFunction(NBearingsParameterStrongValidation);
                }
                return _NBearings1;
            }
        }

        private BParameter<IBNumber> NBearings1Parameter
        {
            get
            {
                if (!Parameters.Contains(NBearings1ParameterCore))
                {
                    return BParameter<IBNumber>.Empty;
                }
                return NBearings1ParameterCore;
            }
        }

        /// <summary>
        /// Accepts counts from 1 through BBearingSet.MAX_NBearings inclusive; for example 0 fails
        /// and 1 passes. The value is not checked for being whole, and the parameter argument is
        /// ignored.
        /// </summary>
        public virtual bool NBearingsParameterStrongValidation(IBParameter param, double value)
        {
            if (value < 1)
            {
                return false;
            }

            if (value > BBearingSet.MAX_NBearings)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Outer left offset of the set at index 0. Only the maximum-length check is attached, so
        /// zero and negative offsets pass validation here.
        /// </summary>
        protected virtual BParameter<IBLength> LeftmostBearingOffset1ParameterCore
        {
            get
            {
                if (_LeftmostBearingOffset1 == null)
                {
                    _LeftmostBearingOffset1 = new BParameter<IBLength>(this,
                        "Bearings_LeftmostBearingOffset1",
                        BParameterSymbol.LeftmostBearingOffset1,
                        "BearingSet");

                    _LeftmostBearingOffset1.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            var bearingSet = _bearingSets[0];
                            bearingSet.LeftmostBearingOffset = this.LeftmostBearingOffset1Parameter.Value;
                        }
                    };

                    _LeftmostBearingOffset1.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_LeftmostBearingOffset1));
                }
                return _LeftmostBearingOffset1;
            }
        }

        private BParameter<IBLength> LeftmostBearingOffset1Parameter
        {
            get
            {
                if (!Parameters.Contains(LeftmostBearingOffset1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return LeftmostBearingOffset1ParameterCore;
            }
        }

        /// <summary>
        /// Outer right offset of the set at index 0, with the same single maximum-length check.
        /// </summary>
        protected virtual BParameter<IBLength> RightmostBearingOffset1ParameterCore
        {
            get
            {
                if (_RightmostBearingOffset1 == null)
                {
                    _RightmostBearingOffset1 = new BParameter<IBLength>(this,
                        "Bearings_RightmostBearingOffset1",
                        BParameterSymbol.RightmostBearingOffset1,
                        "BearingSet");

                    _RightmostBearingOffset1.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            var bearingSet = _bearingSets[0];
                            bearingSet.RightmostBearingOffset = this.RightmostBearingOffset1Parameter.Value;
                        }
                    };

                    _RightmostBearingOffset1.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_RightmostBearingOffset1));
                }
                return _RightmostBearingOffset1;
            }
        }

        private BParameter<IBLength> RightmostBearingOffset1Parameter
        {
            get
            {
                if (!Parameters.Contains(RightmostBearingOffset1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return RightmostBearingOffset1ParameterCore;
            }
        }

        /// <summary>
        /// Read-only and without a change handler. Its value comes from set 0, through
        /// BearingSets_PropertyChanged and ReadParameterValues.
        /// </summary>
        protected virtual BParameter<IBLength> BearingDistance1ParameterCore
        {
            get
            {
                if (_BearingDistance1 == null)
                {
                    _BearingDistance1 = new BParameter<IBLength>(this,
                        "Bearings_BearingDistance1",
                        BParameterSymbol.BearingDistance1,
                        "BearingSet");
                    _BearingDistance1.ReadOnly = true;

                    _BearingDistance1.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingDistance1));
                }
                return _BearingDistance1;
            }
        }

        private BParameter<IBLength> BearingDistance1Parameter
        {
            get
            {
                if (!Parameters.Contains(BearingDistance1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingDistance1ParameterCore;
            }
        }

        /// <summary>
        /// Bearing count of the set at index 1, in the "BearingSetRight" group. GetParameters
        /// yields it only when this element has TwoSlopes.
        /// </summary>
        protected virtual BParameter<IBNumber> NBearings2ParameterCore
        {
            get
            {
                if (_NBearings2 == null)
                {
                    _NBearings2 = new BParameter<IBNumber>(this,
                        "Bearings_NBearings2",
                        BParameterSymbol.NBearings2,
                        "BearingSetRight");

                    _NBearings2.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            // Requires a second set to exist when this handler runs outside
                            // initialization.
                            var bearingSet = _bearingSets[1];

                            bearingSet.NBearings = (int)this.NBearings2ParameterCore.Value;
                        }
                    };

                    _NBearings2.AddValidationFunction(NBearingsParameterStrongValidation);
                }
                return _NBearings2;
            }
        }

        private BParameter<IBNumber> NBearings2Parameter
        {
            get
            {
                if (!Parameters.Contains(NBearings2ParameterCore))
                {
                    return BParameter<IBNumber>.Empty;
                }
                return NBearings2ParameterCore;
            }
        }

        /// <summary>
        /// Outer left offset of the set at index 1; the handler writes straight into that set.
        /// </summary>
        protected virtual BParameter<IBLength> LeftmostBearingOffset2ParameterCore
        {
            get
            {
                if (_LeftmostBearingOffset2 == null)
                {
                    _LeftmostBearingOffset2 = new BParameter<IBLength>(this,
                        "Bearings_LeftmostBearingOffset2",
                        BParameterSymbol.LeftmostBearingOffset2,
                        "BearingSetRight");

                    _LeftmostBearingOffset2.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            var bearingSet = _bearingSets[1];
                            bearingSet.LeftmostBearingOffset =
                                this.LeftmostBearingOffset2ParameterCore.Value;
                        }
                    };

                    _LeftmostBearingOffset2.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_LeftmostBearingOffset2));
                }
                return _LeftmostBearingOffset2;
            }
        }

        private BParameter<IBLength> LeftmostBearingOffset2Parameter
        {
            get
            {
                if (!Parameters.Contains(LeftmostBearingOffset2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return LeftmostBearingOffset2ParameterCore;
            }
        }

        /// <summary>
        /// Outer right offset of the set at index 1; the handler writes straight into that set.
        /// </summary>
        protected virtual BParameter<IBLength> RightmostBearingOffset2ParameterCore
        {
            get
            {
                if (_RightmostBearingOffset2 == null)
                {
                    _RightmostBearingOffset2 = new BParameter<IBLength>(this,
                        "Bearings_RightmostBearingOffset2",
                        BParameterSymbol.RightmostBearingOffset2,
                        "BearingSetRight");

                    _RightmostBearingOffset2.ValueChanged += delegate
                    {
                        if (!this.Initializing)
                        {
                            var bearingSet = _bearingSets[1];
                            bearingSet.RightmostBearingOffset =
                                this.RightmostBearingOffset2ParameterCore.Value;
                        }
                    };

                    _RightmostBearingOffset2.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_RightmostBearingOffset2));
                }
                return _RightmostBearingOffset2;
            }
        }

        private BParameter<IBLength> RightmostBearingOffset2Parameter
        {
            get
            {
                if (!Parameters.Contains(RightmostBearingOffset2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return RightmostBearingOffset2ParameterCore;
            }
        }

        /// <summary>
        /// Read-only spacing of the set at index 1, filled from that set's BearingDistance.
        /// </summary>
        protected virtual BParameter<IBLength> BearingDistance2ParameterCore
        {
            get
            {
                if (_BearingDistance2 == null)
                {
                    _BearingDistance2 = new BParameter<IBLength>(this,
                        "Bearings_BearingDistance2",
                        BParameterSymbol.BearingDistance2,
                        "BearingSetRight");
                    _BearingDistance2.ReadOnly = true;

                    _BearingDistance2.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_BearingDistance2));
                }
                return _BearingDistance2;
            }
        }

        private BParameter<IBLength> BearingDistance2Parameter
        {
            get
            {
                if (!Parameters.Contains(BearingDistance2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                return BearingDistance2ParameterCore;
            }
        }

        /// <summary>
        /// This is a lazy iterator, so the group names below are only assigned when an enumeration
        /// reaches them, and they are reassigned on every enumeration. It tests this element's own
        /// Categories, not the parent's. The set-2 parameters appear only for TwoSlopes.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            yield return this.BearingPedestalWidthParameterCore;
            yield return this.BearingPedestalDepth1ParameterCore;
            yield return this.BearingPedestalDepth2ParameterCore;
            yield return this.BearingPedestalMinHeightParameterCore;

            yield return this.BearingWidthParameterCore;
            yield return this.BearingDepthParameterCore;
            yield return this.BearingHeightParameterCore;

            if (Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
            {
                this.NBearings1ParameterCore.GroupName = "BearingSetLeft";
                this.LeftmostBearingOffset1ParameterCore.GroupName = "BearingSetLeft";
                this.RightmostBearingOffset1ParameterCore.GroupName = "BearingSetLeft";
                this.BearingDistance1ParameterCore.GroupName = "BearingSetLeft";
            }
            else
            {
                this.NBearings1ParameterCore.GroupName = "BearingSet";
                this.LeftmostBearingOffset1ParameterCore.GroupName = "BearingSet";
                this.RightmostBearingOffset1ParameterCore.GroupName = "BearingSet";
                this.BearingDistance1ParameterCore.GroupName = "BearingSet";
            }

            yield return NBearings1ParameterCore;
            yield return LeftmostBearingOffset1ParameterCore;
            yield return RightmostBearingOffset1ParameterCore;
            yield return BearingDistance1ParameterCore;

            if (Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
            {
                yield return NBearings2ParameterCore;
                yield return LeftmostBearingOffset2ParameterCore;
                yield return RightmostBearingOffset2ParameterCore;
                yield return BearingDistance2ParameterCore;
            }
        }

        /// <summary>
        /// Lists the base children first and then each bearing set. Calling GetBearingSets here can
        /// create and load the sets if they do not exist yet.
        /// </summary>
        public override IEnumerable<BElement> GetElements()
        {
            foreach (BElement element in base.GetElements())
            {
                yield return element;
            }

            foreach (BBearingSet bearingSet in GetBearingSets())
            {
                yield return bearingSet;
            }
        }
        #endregion

        #region Serialization

        /// <summary>
        /// Writes the bearing set list after the base data; OnCreating(info, context) reads it back
        /// under the same key.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            //bearing sets
            BEx.Serialize(info, context, BearingSetsPropertyName, _bearingSets);
        }

        #region Parameter properties

        /// <summary>
        /// Truncates the stored number to int. The setter clamps values above MAX_NBearings down to
        /// the maximum, so MAX_NBearings + 3 is stored as MAX_NBearings. Low values are left to the
        /// validation. The write goes through the accessor, so the ValueChanged handler can push
        /// the count into set 0.
        /// </summary>
        protected int NBearings1
        {
            get
            {
                int retVal = (int)this.NBearings1Parameter.Value;
                return retVal;
            }

            set
            {
                if (value > BBearingSet.MAX_NBearings)
                    NBearings1Parameter.Value = BBearingSet.MAX_NBearings;
                else
                    NBearings1Parameter.Value = value;
            }
        }

        /// <summary>
        /// Same as NBearings1, but for the set at index 1.
        /// </summary>
        protected int NBearings2
        {
            get
            {
                int retVal = (int)this.NBearings2Parameter.Value;
                return retVal;
            }

            set
            {
                if (value > BBearingSet.MAX_NBearings)
                    NBearings2Parameter.Value = BBearingSet.MAX_NBearings;
                else
                    NBearings2Parameter.Value = value;
            }
        }
        #endregion
        #endregion

        /// <summary>
        /// Public entry point that raises this element's name-change handling from outside.
        /// </summary>
        public void OnNameChangedExternal()
        {
            OnNameChanged();
        }

        /// <summary>
        /// Copies this element's family name onto every bearing of every set before the base
        /// notification runs.
        /// </summary>
        protected override void OnFamilyNameChanged()
        {
            ReadOnlyCollection<BBearingSet> list = this.GetBearingSets();

            if (list != null)
            {
                foreach (var item in list)
                {
                    foreach (var item2 in item.GetBearings())
                    {
                        item2.FamilyName = this.FamilyName;
                    }
                }
            }

            base.OnFamilyNameChanged();
        }

        /// <summary>
        /// Copies this element's family type name onto every bearing of every set before the base
        /// notification runs.
        /// </summary>
        protected override void OnFamilyTypeNameChanged()
        {
            ReadOnlyCollection<BBearingSet> list = this.GetBearingSets();

            if (list != null)
            {
                foreach (var item in list)
                {
                    foreach (var item2 in item.GetBearings())
                    {
                        item2.FamilyTypeName = this.FamilyTypeName;
                    }
                }
            }

            base.OnFamilyTypeNameChanged();
        }

        /// <summary>
        /// Re-subscribes the loaded sets first, so that the reshaping that follows raises spacing
        /// updates. UpdateBearingSets then reconciles the stored set count with the parent's
        /// current slope category, splitting or merging the sets if they differ.
        /// </summary>
        public override void OnDeserialization(object sender)
        {
            base.OnDeserialization(sender);

            foreach (BBearingSet bearingSet in _bearingSets)
            {
                bearingSet.PropertyChanged += BearingSets_PropertyChanged;
            }

            UpdateBearingSets();

            //refresh the ui.
            foreach (IBParameter param in GetParameters())
            {
                param.Value = param.Value;
            }

            // Event handlers are not serialized, so the subscriptions are added again after loading.
            Parent.CategoriesChanged += OnParentCategoriesChanged;
            this.Parent.PropertyChanged += Parent_PropertyChanged;
        }

        /// <summary>
        /// Appends the parent's text so that log or debug output can tell bearings on different
        /// supports apart.
        /// </summary>
        public override string ToString()
        {
            var s = base.ToString();
            s += " in object: " + Parent;
            return s;
        }

        /// <summary>
        /// Reacts to changes on the reference element. A category change copies the counts only
        /// when CopyFromFirst is set. A change to any of the three named count parameters calls
        /// CopySpecialNBearings without checking CopyFromFirst.
        /// </summary>
        public override void OnDataChangedOnFirstElement(BrinoZaDataChangedEventArgs e)
        {
            base.OnDataChangedOnFirstElement(e);

            if (e.DataChangeType == BrinoZaDataChangeType.Category)
            {
                //categories themselves may have changed.
                if (AsIBElementWithFirst.CopyFromFirst)
                    CopySpecialNBearings();
            }
            else if (e.DataChangeType == BrinoZaDataChangeType.Parameter)
            {
                //calculation of 1,2 values may be affected so update again:
                if (e.Parameter.BridgeName == "Bearings_NBearings" ||
                    e.Parameter.BridgeName == "Bearings_NBearings1" ||
                    e.Parameter.BridgeName == "Bearings_NBearings2")
                {
                    CopySpecialNBearings();
                }
            }

        }

        /// <summary>
        /// Handles only two kinds of list change: an added slope category, and a Reset, which
        /// re-adopts the pedestal-width and slope categories. Removals and item changes leave
        /// `updated` false, so nothing is refreshed for them.
        /// </summary>
        protected virtual void OnParentCategoriesChanged(object sender, ListChangedEventArgs e)
        {
            var updated = false;

            if (e.ListChangedType == ListChangedType.ItemAdded)
            {
                // Uses e.NewIndex as a position in Parent.Categories, which is only valid for
                // ItemAdded.
                var category = Parent.Categories[e.NewIndex];
                if (category is BElementCategory<BElementCategory.Slope.Sub>)
                {
                    
                    Update(category);
                    updated = (category is BElementCategory<BElementCategory.Slope.Sub>);
                }
            }
            else if (e.ListChangedType == ListChangedType.Reset)
            {
                //update categories to new value.
                Update(BEx.Find(Parent.Categories, typeof(BElementCategory<BElementCategory.BearingPedestal.Width>)));
                Update(BEx.Find(Parent.Categories, typeof(BElementCategory<BElementCategory.Slope.Sub>)));
                updated = true;
            }

            if (updated)
            {
                // Reshapes the sets to the new slope category before reading their values back
                // into the parameters.
                RefreshBearings();
                ReadParameterValues();
            }
        }

        /// <summary>
        /// Adopts every reference category whose ElementCategoryType differs from NoSlope's, then
        /// copies the family name and the parameters. CopySpecialNBearings runs last, so its
        /// translated counts and offsets replace the plain copies of those parameters.
        /// </summary>
        protected override void OnCopyingDataFromFirst()
        {

            foreach (BElementCategory category in AsIBElementWithFirst.FirstElement.ThisElement.Categories)
            {
                if (!category.ElementCategoryType.Equals(BElementCategory.Slope.Sub.NoSlope.ElementCategoryType))
                {
                    Update(category);
                }
            }

            CopyFamilyNameFromFirst();
            CopyParametersFromFirst();
            CopySpecialNBearings();
        }

        /// <summary>
        /// Reshapes the sets first and then calls ClearParameters. It copies the counts from the
        /// reference only when CopyFromFirst is set.
        /// </summary>
        public void RefreshBearings()
        {
            UpdateBearingSets();
            ClearParameters();

            if (AsIBElementWithFirst.CopyFromFirst)
                CopySpecialNBearings();
        }

        /// <summary>
        /// Runs before a new reference is assigned. It removes this element's handler from the old
        /// reference parent's CategoriesChanged, and pairs with OnFirstElementSet.
        /// </summary>
        protected override void OnFirstElementSetting(IBElementWithFirst value)
        {
            base.OnFirstElementSetting(value);

            if (this.AsIBElementWithFirst.FirstElement != null)
            {
                BElement firstBElement = AsIBElementWithFirst.FirstElement.ThisElement;
               
                if (firstBElement is BElementChild<BSupportWithBearings>)
                {
                    BElementChild<BSupportWithBearings> firstBElementChild = (BElementChild<BSupportWithBearings>)firstBElement;
                    firstBElementChild.Parent.CategoriesChanged -= FirstParentCategoriesChanged;
                }
            }
        }

        /// <summary>
        /// Runs after the reference is assigned and subscribes to its parent's category changes. It
        /// uses the stored delegate so that OnFirstElementSetting can later remove exactly this
        /// handler.
        /// </summary>
        protected override void OnFirstElementSet()
        {
            base.OnFirstElementSet();

            if (this.AsIBElementWithFirst.FirstElement != null)
            {
                BElement firstBElement = AsIBElementWithFirst.FirstElement.ThisElement;

                if (firstBElement is BElementChild<BSupportWithBearings>)
                {
                    BElementChild<BSupportWithBearings> firstBElementChild = (BElementChild<BSupportWithBearings>)firstBElement;
                    firstBElementChild.Parent.CategoriesChanged += FirstParentCategoriesChanged;
                }
            }
        }

        /// <summary>
        /// Follows category changes on the reference support, but only when this support has a
        /// category of the same type and this element shows it too. It assumes the reference is a
        /// BBearings and that e.NewIndex, unless negative as on a Reset, is a valid index in both
        /// category lists.
        /// </summary>
        protected virtual void OnFirstParentCategoriesChanged(object sender, ListChangedEventArgs e)
        {
            BBearings firstBEement = AsIBElementWithFirst.FirstElement as BBearings;
            if (e.NewIndex < 0)
                return;
            // A Reset or other negative index has already returned above, so NewIndex is used as a
            // position here.
            BElementCategory newCategory = firstBEement.Parent.Categories[e.NewIndex];

            //If the category is not in the support, then mechanism should not apply: 
            bool contains = false;
            // First checks whether this element's parent has any category of the same type at all.
            foreach (BElementCategory item in Parent.Categories)
            {
                if (item.ElementCategoryType.Equals(newCategory.ElementCategoryType))
                {
                    contains = true;
                }
            }

            if (contains)
            {
                bool found = false;
                // Then checks this element's own categories, so a category the parent has but this
                // element does not show is not adopted.
                foreach (BElementCategory item in this.Categories)
                {
                    if (item.ElementCategoryType.Equals(newCategory.ElementCategoryType))
                    {
                        found = true;
                    }
                }

                if (found)
                {
                    // Adopts the category at the same index from this element's own parent, not
                    // the reference's category object.
                    Update(Parent.Categories[e.NewIndex]);

                    if (AsIBElementWithFirst.CopyFromFirst)
                        CopySpecialNBearings();
                }
            }
        }

        /// <summary>
        /// Splits `total` bearings between left and right in proportion to the free widths: road
        /// width minus the outer offset, with a floor of 0. The formula n2 = round(total / (1 +
        /// L/R)) equals round(total·R/(L+R)). For example, total 6 with L=4 and R=2 gives n2 = 2
        /// and n1 = 4. Math.Round rounds halves to even, so total 5 with L=R gives 2.5 → n2 = 2 and
        /// n1 = 3.
        /// </summary>
        private void DistributeBearings(int total, out int n1, out int n2)
        {
            double offsetLeft = Parent.GetRoadLeftWidth(this) - LeftmostBearingOffset1Parameter.Value;
            double offsetRight = Parent.GetRoadRightWidth(this) - RightmostBearingOffset1Parameter.Value;

            if (offsetLeft < 0) { offsetLeft = 0; }
            if (offsetRight < 0) { offsetRight = 0; }

            // If R is 0 and L is positive, L/R is infinity and n2 becomes 0; the block below then
            // moves one bearing to the right side.
            n2 = (int)Math.Round((total) / (1 + offsetLeft / offsetRight));
            n1 = total - n2;

            //at least one bearing for each part:
            if (n1 == 0)
            {
                // Each side ends with at least one bearing, even if that means one more than
                // requested: total 1 with L=R gives n2 = round(0.5) = 0 and n1 = 1, after which n2
                // becomes 1, making 2 bearings.
                n1 = n1 + 1;
                if (n2 > 1)
                    n2 = n2 - 1;
            }
            if (n2 == 0)
            {
                n2 = n2 + 1;
                if (n1 > 1)
                    n1 = n1 - 1;
            }
        }

        /// <summary>
        /// Translates the reference's counts and offsets according to both parents' slope
        /// categories. Reference with one set and this element with two sets: split the count and
        /// the outer offsets. Reference with two sets and this element with one set: sum the counts
        /// and keep the two outermost offsets. Both with two sets: copy straight. Both with one
        /// set: nothing is copied here.
        /// </summary>
        protected virtual void CopySpecialNBearings()
        {
            if (AsIBElementWithFirst.FirstElement == null)
                return;

            // Casts the reference element to BBearings; any other element type throws
            // InvalidCastException.
            var firstValue = (BBearings)AsIBElementWithFirst.FirstElement.ThisElement;

            BSupport firstParent = firstValue.Parent;
            BSupport myParent = this.Parent;

            //number of parts has changed from two to one:
            if (myParent.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
            {
                if (firstParent.Categories.Contains(BElementCategory.Slope.Sub.OneSlope)
                    || firstParent.Categories.Contains(BElementCategory.Slope.Sub.NoSlope))
                {
                    //distribute bearings
                    int n1;
                    int n2;
                    // The split is computed from this element's road widths and its current set-1
                    // offsets, before those offsets are overwritten below.
                    DistributeBearings(firstValue.NBearings1, out n1, out n2);

                    NBearings1 = n1;
                    NBearings2 = n2;

                    double tmpDist1 = firstValue.LeftmostBearingOffset1Parameter.Value;
                    double tmpDist2 = firstValue.RightmostBearingOffset1Parameter.Value;

                    // The inner offsets on both sides become half the reference spacing, or half
                    // the pedestal width when the spacing is 0. For example, a spacing of 1.2
                    // gives 0.6 on each side of the split. The reference's outer offsets become
                    // the outer offsets of the left and right sets.
                    RightmostBearingOffset1Parameter.Value = firstValue.GetBearingSets()[0].BearingDistance != 0 ? firstValue.GetBearingSets()[0].BearingDistance / 2 : firstValue.GetBearingSets()[0].BearingPedestalWidth / 2;
                    LeftmostBearingOffset1Parameter.Value = tmpDist1;
                    RightmostBearingOffset2Parameter.Value = tmpDist2;
                    LeftmostBearingOffset2Parameter.Value = firstValue.GetBearingSets()[0].BearingDistance != 0 ? firstValue.GetBearingSets()[0].BearingDistance / 2 : firstValue.GetBearingSets()[0].BearingPedestalWidth / 2;
                }
            }

            //number of parts has changed from one to two:
            if (myParent.Categories.Contains(BElementCategory.Slope.Sub.NoSlope) ||
                myParent.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
            {
                if (firstParent.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
                {
                    // Sums the two reference counts, for example 3 + 4 = 7; the NBearings1 setter
                    // clamps the sum to MAX_NBearings.
                    NBearings1 = firstValue.NBearings1 + firstValue.NBearings2;

                    // The outer edges of the merged set come from the left set's leftmost offset
                    // and the right set's rightmost offset.
                    double tmp1 = firstValue.LeftmostBearingOffset1Parameter.Value;
                    double tmp2 = firstValue.RightmostBearingOffset2Parameter.Value;

                    LeftmostBearingOffset1Parameter.Value = tmp1;
                    RightmostBearingOffset1Parameter.Value = tmp2;
                }
            }

            //no change:
            if (myParent.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes) &&
                firstParent.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
            {
                NBearings1 = firstValue.NBearings1;
                NBearings2 = firstValue.NBearings2;
                LeftmostBearingOffset1Parameter.Value = firstValue.LeftmostBearingOffset1Parameter.Value;
                RightmostBearingOffset1Parameter.Value =
                    firstValue.RightmostBearingOffset1Parameter.Value;
                LeftmostBearingOffset2Parameter.Value = firstValue.LeftmostBearingOffset2Parameter.Value;
                RightmostBearingOffset2Parameter.Value =
                    firstValue.RightmostBearingOffset2Parameter.Value;
            }
        }

        /// <summary>
        /// Revit adapter for this element. Its default family path is always the bearing path, and
        /// it skips refreshing from the family while the element is initializing.
        /// </summary>
        protected class BBearingsRevit : BElementRevit<BBearings>
        {
            private BDefaultPathRevit _DefaultPath = BDefaultPathsRevit.Bearing;

            public BBearingsRevit(BBearings bearings) : base(bearings)
            {
            }

            protected override void UpdateDefaultFamilyPaths()
            {
                DefaultBothCore = _DefaultPath;
            }

            public override void RefreshFromFamily()
            {
                if (!this.Element.Initializing)
                    base.RefreshFromFamily();
            }
        }

        /// <summary>
        /// Factory that gives this element its nested Revit adapter.
        /// </summary>
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit bearings = new BBearingsRevit(this);
            return bearings;
        }

        /// <summary>
        /// Pulls set values into the parameters. Set 0 supplies every shared dimension plus count,
        /// offsets and spacing 1; set 1 supplies only count, offsets and spacing 2. It requires
        /// _bearingSets to be non-null. Writes go through the accessors, so handlers can push the
        /// same values back into the sets.
        /// </summary>
        public void ReadParameterValues()
        {
            List<BBearingSet> list = _bearingSets;

            if (list.Count > 0 && list[0] != null)
            {
                {
                    var bearingSet = list[0];

                    BearingPedestalWidthParameter.Value = bearingSet.BearingPedestalWidth;
                    BearingPedestalMinHeightParameter.Value = bearingSet.BearingPedestalMinHeight;
                    BearingPedestalDepth1Parameter.Value = bearingSet.BearingPedestalDepth1;
                    BearingPedestalDepth2Parameter.Value = bearingSet.BearingPedestalDepth2;
                    BearingHeightParameter.Value = bearingSet.BearingHeight;
                    BearingWidthParameter.Value = bearingSet.BearingWidth;
                    BearingDepthParameter.Value = bearingSet.BearingDepth;
                    NBearings1Parameter.Value = bearingSet.NBearings;
                    LeftmostBearingOffset1Parameter.Value = bearingSet.LeftmostBearingOffset;
                    RightmostBearingOffset1Parameter.Value =
                        bearingSet.RightmostBearingOffset;
                    BearingDistance1Parameter.Value =
                        bearingSet.BearingDistance;
                }


                if (this._bearingSets.Count > 1 && list.Count > 1 && list[1] != null)
                {
                    var bearingSet = list[1];

                    NBearings2Parameter.Value = bearingSet.NBearings;
                    LeftmostBearingOffset2Parameter.Value = bearingSet.LeftmostBearingOffset;
                    RightmostBearingOffset2Parameter.Value =
                        bearingSet.RightmostBearingOffset;
                    BearingDistance2Parameter.Value =
                        bearingSet.BearingDistance;
                }
            }
        }

        /// <summary>
        /// Copies this element's station into the sets. It covers only the NoSlope and TwoSlopes
        /// categories and writes to index 1 only in the two-slope branch.
        /// </summary>
        protected virtual void CalculateBearingProperties()
        {
            if (Categories.Contains(BElementCategory.Slope.Sub.NoSlope))
            {
                if (_bearingSets[0] != null)
                {
                    _bearingSets[0].Station = base.Station;
                }
            }
            if (Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
            {
                if (_bearingSets[0] != null)
                {
                    _bearingSets[0].Station = base.Station;
                }

                if (_bearingSets[1] != null)
                {
                    _bearingSets[1].Station = base.Station;
                }
            }
        }

        /// <summary>
        /// Reconciles the set count with the parent's slope category. With TwoSlopes it creates
        /// left and right sets when none exist, keeps two existing sets, or splits a single set.
        /// Otherwise it creates a center set when none exists, or merges two sets into one, and
        /// marks set 0 as Center.
        /// </summary>
        public void UpdateBearingSets()
        {
            if (Parent.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
            {
                if (_bearingSets == null)
                {
                    //init bearing sets objects
                    _bearingSets = new List<BBearingSet>();

                    var bearingSetLeft = new BBearingSet(Parent, BElementSide.Left);
                    _bearingSets.Add(bearingSetLeft);

                    var bearingSetRight = new BBearingSet(Parent, BElementSide.Right);
                    _bearingSets.Add(bearingSetRight);

                    bearingSetLeft.PropertyChanged += BearingSets_PropertyChanged;
                    bearingSetRight.PropertyChanged += BearingSets_PropertyChanged; ;
                }
                else if (_bearingSets.Count == 2)
                {
                    return;
                }
                else
                {
                    // Splits the single set's count with DistributeBearings; for example 6
                    // bearings with left free width 4 and right free width 2 become 4 on the left
                    // and 2 on the right.
                    var totalBearings = _bearingSets[0].NBearings;
                    int n1;
                    int n2;
                    DistributeBearings(totalBearings, out n1, out n2);

                    var tmp1 = this._bearingSets[0].LeftmostBearingOffset;
                    // The new inner offsets, on both sides of the split, are half the old spacing,
                    // or half the pedestal width when the spacing is 0.
                    var tmp2 = this._bearingSets[0].BearingDistance != 0 ? this._bearingSets[0].BearingDistance / 2 : this._bearingSets[0].BearingPedestalWidth / 2;
                    var tmp3 = this._bearingSets[0].BearingDistance != 0 ? this._bearingSets[0].BearingDistance / 2 : this._bearingSets[0].BearingPedestalWidth / 2;

                    var tmp4 = this._bearingSets[0].RightmostBearingOffset;

                    // The existing set becomes the left set. The new right set has no dimensions
                    // of its own, so it receives them from the current shared parameters.
                    this._bearingSets[0].Side = BElementSide.Left;
                    var bearingSetRight = new BBearingSet(Parent, BElementSide.Right);
                    bearingSetRight.PropertyChanged += BearingSets_PropertyChanged;
                    _bearingSets.Add(bearingSetRight);

                    bearingSetRight.BearingWidth = this.BearingWidthParameter.Value;
                    bearingSetRight.BearingHeight = this.BearingHeightParameter.Value;
                    bearingSetRight.BearingDepth = this.BearingDepthParameter.Value;

                    bearingSetRight.BearingPedestalWidth = this.BearingPedestalWidthParameter.Value;
                    bearingSetRight.BearingPedestalMinHeight = this.BearingPedestalMinHeightParameter.Value;
                    bearingSetRight.BearingPedestalDepth1 = this.BearingPedestalDepth1Parameter.Value;
                    bearingSetRight.BearingPedestalDepth2 = this.BearingPedestalDepth2Parameter.Value;

                    // IsFirst is cleared for the duration of the parameter writes below and
                    // restored to its previous value afterwards.
                    bool isFirst = AsIBElementWithFirst.IsFirst;
                    AsIBElementWithFirst.IsFirst = false;

                    // These writes go through the parameters, whose handlers push the counts and
                    // offsets into sets 0 and 1.
                    NBearings1 = n1;
                    LeftmostBearingOffset1Parameter.Value = tmp1;
                    RightmostBearingOffset1Parameter.Value = tmp2;
                    NBearings2 = bearingSetRight.NBearings;
                    NBearings2 = n2;
                    LeftmostBearingOffset2Parameter.Value = tmp3;
                    RightmostBearingOffset2Parameter.Value = tmp4;

                    AsIBElementWithFirst.IsFirst = isFirst;
                }
            }
            else
            {
                if (_bearingSets == null)
                {
                    //init bearing sets objects
                    _bearingSets = new List<BBearingSet>();
                    // A fresh center set is created and its values are read into the parameters.
                    // Returning early skips the Side assignment, which the constructor already set
                    // to Center.
                    var bearingSetCenter = new BBearingSet(Parent, BElementSide.Center);
                    _bearingSets.Add(bearingSetCenter);

                    bearingSetCenter.PropertyChanged += BearingSets_PropertyChanged;

                    this.ReadParameterValues();
                    return;
                }
                else if (_bearingSets.Count == 2)
                {
                    // Merge: the counts are summed and clamped to MAX_NBearings. The outermost
                    // offsets of both sets are kept, and the right set is dropped from the list.
                    var totalBearings = _bearingSets[0].NBearings + _bearingSets[1].NBearings;
                    {
                        if (totalBearings > BBearingSet.MAX_NBearings)
                            totalBearings = BBearingSet.MAX_NBearings;
                    }

                    var tmp1 = this._bearingSets[0].LeftmostBearingOffset;
                    var tmp2 = this._bearingSets[1].RightmostBearingOffset;


                    _bearingSets.Remove(_bearingSets[1]);

                    this._bearingSets[0].NBearings = totalBearings;
                    this._bearingSets[0].LeftmostBearingOffset = tmp1;
                    this._bearingSets[0].RightmostBearingOffset = tmp2;
                }

                // Reached with one set or right after a merge, so the remaining set is always
                // marked Center here.
                _bearingSets[0].Side = BElementSide.Center;
            }
        }

        /// <summary>
        /// Mirrors each set's "Bearings_BearingDistance" change into the read-only spacing
        /// parameter for that set. The sender is matched by position, so a set that is no longer in
        /// the list updates nothing.
        /// </summary>
        private void BearingSets_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (sender.Equals(this._bearingSets[0]))
            {
                if (e.PropertyName == "Bearings_BearingDistance")
                {
                    this.BearingDistance1Parameter.Value = this._bearingSets[0].BearingDistance;
                }
            }
            if (this._bearingSets.Count == 2)
            {
                if (sender.Equals(this._bearingSets[1]))
                {
                    if (e.PropertyName == "Bearings_BearingDistance")
                    {
                        this.BearingDistance2Parameter.Value = this._bearingSets[1].BearingDistance;
                    }
                }
            }
        }

        #region Properties

        /// <summary>
        /// Combines the parent's name with the localized element label.
        /// </summary>
        public override string Name
        {
            get { return Parent.Name + ", " + Resources.Strings.Bridge.ElementName_BBearings; }
        }

        /// <summary>
        /// Reads through the accessor, so it returns the Empty placeholder's value when the
        /// parameter is not registered.
        /// </summary>
        public double BearingPedestalDepth1
        {
            get { return this.BearingPedestalDepth1Parameter.Value; }
        }

        public double BearingPedestalDepth2
        {
            get { return this.BearingPedestalDepth2Parameter.Value; }
        }

        /// <summary>
        /// Turning this on enables the reference-element hooks used above, such as
        /// OnFirstElementSet and OnCopyingDataFromFirst.
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get { return true; }
        }

        public override bool IsCollection
        {
            get { return false; }
        }

        public object ValidationRules { get; set; }
        #endregion

        #region API

        /// <summary>
        /// Creates and loads the sets on first use. It returns a read-only wrapper over the live
        /// list: callers cannot add or remove sets, but they can see later splits and merges and
        /// can change each set's properties.
        /// </summary>
        public ReadOnlyCollection<BBearingSet> GetBearingSets()
        {
            if (_bearingSets == null)
            {
                UpdateBearingSets();
                ReadParameterValues();
            }

            return _bearingSets.AsReadOnly();
        }
        #endregion
    }
}
