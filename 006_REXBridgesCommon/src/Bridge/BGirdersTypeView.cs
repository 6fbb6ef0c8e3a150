/*
 * Keeps one girder type's cross-section dimensions and type categories for a bridge and copies
 * changes to them onto the bridge's girder sets. Each dimension is a length parameter that is
 * created on first read, with a default value and positive and maximum-length validations.
 * GetParameters decides from the current categories (concrete or steel, symmetric or
 * non-symmetric) which dimensions are exposed. Changes to a parameter's value, to the categories,
 * or to the family or family type name are pushed to every BGirderSet returned by the bridge's
 * element list. A nested Revit class uses the same categories to choose a default family path.
 */
using System;
using System.Collections.Generic;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;
using System.Linq;
using System.ComponentModel;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Serializable, with a protected serialization constructor further down for restoring
    /// instances.
    /// </summary>
    [Serializable]
    public class BGirdersTypeView : BElement
    {
        #region Private Fields (8) 

        /// <summary>
        /// Backing fields for the lazily built dimension parameters; each stays null until its
        /// private property is first read.
        /// </summary>
        private BParameter<IBLength> heightParameter;
        private BParameter<IBLength> topHeightParameter;
        private BParameter<IBLength> topSlopeHeightParameter;
        private BParameter<IBLength> bottomSlopeHeightParameter;
        private BParameter<IBLength> bottomHeightParameter;
        private BParameter<IBLength> topWidthParameter;
        private BParameter<IBLength> centerWidthParameter;
        private BParameter<IBLength> bottomWidthParameter;

        #endregion Private Fields 

        #region Constructors (3) 

        /// <summary>
        /// Reading TopHeight inside InitializeDefaultRichVariable builds that parameter, so it
        /// exists as soon as construction finishes.
        /// </summary>
        public BGirdersTypeView(BBridge b)
            : base(b)
        {
            InitializeDefaultRichVariable();
        }

        /// <summary>
        /// The deserialization path also calls InitializeDefaultRichVariable, so the TopHeight
        /// label is set however the object was created.
        /// </summary>
        protected BGirdersTypeView(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            InitializeDefaultRichVariable();
        }

        static BGirdersTypeView()
        {

        }

        #endregion Constructors 
 
        #region Protected Methods (4) 

        /// <summary>
        /// The base creation step runs first, then the element's default classification is applied.
        /// </summary>
        protected override void OnCreating()
        {
            base.OnCreating();

            // A new instance starts as a concrete, non-symmetric girder; GetParameters and
            // UpdateDefaultFamilyPaths both branch on these categories.
            Preset(new BElementCategory[] { BElementCategory.BElement.Type.Girder, BElementCategory.Girder.Type.Concrete, BElementCategory.Girder.SymmetryType.NonSymmetric });
            // The girder type and symmetry category types are registered as visible in two
            // separate calls.
            PresetVisibleTypes(new IBElementCategoryType[] { BElementCategory.Girder.Type.Concrete.ElementCategoryType });
            PresetVisibleTypes(new IBElementCategoryType[] { BElementCategory.Girder.SymmetryType.NonSymmetric.ElementCategoryType });
        }

        /// <summary>
        /// Going through the TopHeight property, not the field, creates the parameter with its
        /// default if it is still null before its Text is set.
        /// </summary>
        private void InitializeDefaultRichVariable()
        {
            TopHeight.Text = Resources.Strings.Bridge.BParameterName_TopFlangeHeight;
        }

        /// <summary>
        /// On the first read this builds the "Height" parameter in the "Dimensions" group, gives it
        /// the girder default, and adds Positive and MaxLengthValue checks. Later reads return the
        /// same instance, so its value and validations persist.
        /// </summary>
        private BParameter<IBLength> Height
        {
            get
            {
                if (heightParameter == null)
                {
                    heightParameter = new BParameter<IBLength>(this, "Height", Resources.Strings.BParameterSymbol.GirderHeight, "Dimensions");
                    heightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultHeight;
                    heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(heightParameter));
                    heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(heightParameter));
                }
                return heightParameter;
            }
        }

        /// <summary>
        /// Returns Height only when the element's Parameters contain it, otherwise
        /// BParameter.Empty. Evaluating the check still creates Height if it was null.
        /// </summary>
        protected BParameter<IBLength> HeightParameter
        {
            get { return Parameters.Contains(Height) ? Height : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Same lazy pattern as Height: built once with a default value and Positive and
        /// MaxLengthValue validations.
        /// </summary>
        private BParameter<IBLength> TopHeight
        {
            get
            {
                if (topHeightParameter == null)
                {
                    topHeightParameter = new BParameter<IBLength>(this, "TopHeight", Resources.Strings.BParameterSymbol.GirderTopHeight, "Dimensions");
                    topHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopHeight;
                    topHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(topHeightParameter));
                    topHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(topHeightParameter));
                }
                return topHeightParameter;
            }
        }

        /// <summary>
        /// Falls back to BParameter.Empty when TopHeight is not among the element's Parameters.
        /// </summary>
        protected BParameter<IBLength> TopHeightParameter
        {
            get { return Parameters.Contains(TopHeight) ? TopHeight : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Built lazily like the other dimensions; GetParameters yields it only for concrete
        /// girders.
        /// </summary>
        private BParameter<IBLength> TopSlopeHeight
        {
            get
            {
                if (topSlopeHeightParameter == null)
                {
                    topSlopeHeightParameter = new BParameter<IBLength>(this, "TopSlopeHeight", Resources.Strings.BParameterSymbol.GirderTopSlopeHeight, "Dimensions");
                    topSlopeHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopSlopeHeight;
                    topSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(topSlopeHeightParameter));
                    topSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(topSlopeHeightParameter));
                }
                return topSlopeHeightParameter;
            }
        }

        /// <summary>
        /// Returns BParameter.Empty unless TopSlopeHeight is among the Parameters, which by
        /// GetParameters happens only with the Concrete category.
        /// </summary>
        protected BParameter<IBLength> TopSlopeHeightParameter
        {
            get { return Parameters.Contains(TopSlopeHeight) ? TopSlopeHeight : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Built lazily; like TopSlopeHeight, GetParameters yields it only for concrete girders.
        /// </summary>
        private BParameter<IBLength> BottomSlopeHeight
        {
            get
            {
                if (bottomSlopeHeightParameter == null)
                {
                    bottomSlopeHeightParameter = new BParameter<IBLength>(this, "BottomSlopeHeight", Resources.Strings.BParameterSymbol.GirderBottomSlopeHeight, "Dimensions");
                    bottomSlopeHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultBottomSlopeHeight;
                    bottomSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bottomSlopeHeightParameter));
                    bottomSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bottomSlopeHeightParameter));
                }
                return bottomSlopeHeightParameter;
            }
        }

        /// <summary>
        /// Returns BParameter.Empty unless BottomSlopeHeight is among the Parameters.
        /// </summary>
        protected BParameter<IBLength> BottomSlopeHeightParameter
        {
            get { return Parameters.Contains(BottomSlopeHeight) ? BottomSlopeHeight : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Built lazily; GetParameters yields it for concrete girders and for steel non-symmetric
        /// ones.
        /// </summary>
        private BParameter<IBLength> BottomHeight
        {
            get
            {
                if (bottomHeightParameter == null)
                {
                    bottomHeightParameter = new BParameter<IBLength>(this, "BottomHeight", Resources.Strings.BParameterSymbol.GirderBottomHeight, "Dimensions");
                    bottomHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultBottomHeight;
                    bottomHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bottomHeightParameter));
                    bottomHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bottomHeightParameter));
                }
                return bottomHeightParameter;
            }
        }

        /// <summary>
        /// Returns BParameter.Empty unless BottomHeight is among the Parameters.
        /// </summary>
        protected BParameter<IBLength> BottomHeightParameter
        {
            get { return Parameters.Contains(BottomHeight) ? BottomHeight : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Built lazily; GetParameters always yields it, whatever the categories.
        /// </summary>
        private BParameter<IBLength> TopWidth
        {
            get
            {
                if (topWidthParameter == null)
                {
                    topWidthParameter = new BParameter<IBLength>(this, "TopWidth", Resources.Strings.BParameterSymbol.GirderTopWidth, "Dimensions");
                    topWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopWidth;
                    topWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(topWidthParameter));
                    topWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(topWidthParameter));
                }
                return topWidthParameter;
            }
        }

        protected BParameter<IBLength> TopWidthParameter
        {
            get { return Parameters.Contains(TopWidth) ? TopWidth : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Built lazily; GetParameters always yields it, whatever the categories.
        /// </summary>
        private BParameter<IBLength> CenterWidth
        {
            get
            {
                if (centerWidthParameter == null)
                {
                    centerWidthParameter = new BParameter<IBLength>(this, "CenterWidth", Resources.Strings.BParameterSymbol.GirderCenterWidth, "Dimensions");
                    centerWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefaultCenterWidth;
                    centerWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(centerWidthParameter));
                    centerWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(centerWidthParameter));
                }
                return centerWidthParameter;
            }
        }

        protected BParameter<IBLength> CenterWidthParameter
        {
            get { return Parameters.Contains(CenterWidth) ? CenterWidth : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Built lazily; it appears under the same category condition as BottomHeight.
        /// </summary>
        private BParameter<IBLength> BottomWidth
        {
            get
            {
                if (bottomWidthParameter == null)
                {
                    bottomWidthParameter = new BParameter<IBLength>(this, "BottomWidth", Resources.Strings.BParameterSymbol.GirderBottomWidth, "Dimensions");
                    // The default comes from DefautlBottomWidth, which is the member name as it
                    // stands.
                    bottomWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefautlBottomWidth;
                    bottomWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bottomWidthParameter));
                    bottomWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bottomWidthParameter));
                }
                return bottomWidthParameter;
            }
        }

        protected BParameter<IBLength> BottomWidthParameter
        {
            get { return Parameters.Contains(BottomWidth) ? BottomWidth : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        /// Forwards to each girder set only the categories that are Steel or Symmetric; Concrete
        /// and NonSymmetric entries are skipped. Example: with categories {Girder, Steel,
        /// Symmetric}, each girder set receives Update(Steel) and then Update(Symmetric), in the
        /// order of Categories.
        /// </summary>
        protected override void BElementCategoryChangedInternal(ListChangedEventArgs args)
        {
            foreach (BGirderSet girderSet in Bridge.GetElements().GetAll().AsEnumerable<BGirderSet>())
            {
                foreach (BElementCategory girderType in Categories)
                {
                    if(girderType.ElementCategoryType.Equals(BElementCategory.Girder.Type.Steel.ElementCategoryType) ||
                        girderType.ElementCategoryType.Equals(BElementCategory.Girder.SymmetryType.Symmetric.ElementCategoryType))
                        girderSet.Update(girderType);
                }
            }
        }

        /// <summary>
        /// Girder sets receive the new family name before the base notification runs.
        /// </summary>
        protected override void OnFamilyNameChanged()
        {
            foreach (BGirderSet girderSet in Bridge.GetElements().GetAll().AsEnumerable<BGirderSet>())
            {
                girderSet.FamilyName = FamilyName;
            }
            base.OnFamilyNameChanged();
        }

        /// <summary>
        /// Mirrors OnFamilyNameChanged for the family type name, also before the base call.
        /// </summary>
        protected override void OnFamilyTypeNameChanged()
        {
            foreach (BGirderSet girderSet in Bridge.GetElements().GetAll().AsEnumerable<BGirderSet>())
            {
                girderSet.FamilyTypeName = FamilyTypeName;
            }
            base.OnFamilyTypeNameChanged();
        }

        #endregion Protected Methods 

        #region Public Methods (3) 

        /// <summary>
        /// A lazy iterator, so the categories are read when the caller enumerates the parameters,
        /// not when it calls this method. Traced counts beyond the base parameters: concrete gives
        /// all eight; steel non-symmetric gives six (no slope heights); steel symmetric gives four
        /// (TopWidth, CenterWidth, Height, TopHeight).
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter p in base.GetParameters())
            {
                yield return p;
            }

            // The two top-width dimensions come first, regardless of the categories.
            yield return TopWidth;
            yield return CenterWidth;

            // Bottom width is shown for steel non-symmetric girders or any concrete girder; steel
            // symmetric girders do not get it.
            if ((Categories.Contains(BElementCategory.Girder.Type.Steel) && Categories.Contains(BElementCategory.Girder.SymmetryType.NonSymmetric)) ||
                Categories.Contains(BElementCategory.Girder.Type.Concrete))
            {
                yield return BottomWidth;
            }

            yield return Height;
            yield return TopHeight;

            // Slope heights are tied to the Concrete category alone, without regard to symmetry.
            if (Categories.Contains(BElementCategory.Girder.Type.Concrete))
            {
                yield return TopSlopeHeight;
            }

            if (Categories.Contains(BElementCategory.Girder.Type.Concrete))
            {
                yield return BottomSlopeHeight;
            }

            // The same condition as for BottomWidth, so the bottom width and the bottom height are
            // always exposed together.
            if ((Categories.Contains(BElementCategory.Girder.Type.Steel) && Categories.Contains(BElementCategory.Girder.SymmetryType.NonSymmetric)) ||
                Categories.Contains(BElementCategory.Girder.Type.Concrete))
            {
                yield return BottomHeight;
            }
        }


        /// <summary>
        /// After the base handling, the new value is copied by BridgeName onto each girder set.
        /// Sets with no parameter of that name return null and are skipped; only Value is copied,
        /// not validations or labels.
        /// </summary>
        public override void NotifyParameterChanged(IBParameter parameter)
        {
            base.NotifyParameterChanged(parameter);
            foreach (BGirderSet girderSet in Bridge.GetElements().GetAll().AsEnumerable<BGirderSet>())
            {
                IBParameter tempParameter = girderSet.GetParameterByBridgeName(parameter.BridgeName);
                if (tempParameter != null)
                {
                    tempParameter.Value = parameter.Value;
                }
            }
        }

        #endregion Public Methods 

        #region Properties (3) 

        /// <summary>
        /// Not a collection element.
        /// </summary>
        public override bool IsCollection
        {
            get { return false; }
        }

        public override bool EnableBElementWithFirstMechanism
        {
            get { return false; }
        }

        #endregion Properties

        /// <summary>
        /// Creates the Revit companion that picks the default family path from this element's
        /// categories.
        /// </summary>
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit revit = new BGirdersTypeViewRevit(this);
            return revit;
        }

        /// <summary>
        /// Revit-side wrapper whose job here is choosing the default family path and guarding the
        /// refresh from family data.
        /// </summary>
        protected class BGirdersTypeViewRevit : BElementRevit<BGirdersTypeView>
        {
            #region Private Fields (3)

            /// <summary>
            /// The three candidate default family paths; UpdateDefaultFamilyPaths assigns exactly
            /// one of them to DefaultBothCore.
            /// </summary>
            private BDefaultPathRevit defaultConcreteNonSymmetricFamilyPath = BDefaultPathsRevit.Girder.ConcreteNonSymmetric;
            private BDefaultPathRevit defaultSteelNonSymmetricFamilyPath = BDefaultPathsRevit.Girder.SteelNonSymmetric;
            private BDefaultPathRevit defaultSteelSymmetricFamilyPath = BDefaultPathsRevit.Girder.SteelSymmetric; 

            #endregion Private Fields

            #region Constructors (1)

            public BGirdersTypeViewRevit(BGirdersTypeView bearings)
                : base(bearings)
            {

            }

            static BGirdersTypeViewRevit()
            {

            }

            #endregion Constructors

            #region Protected Methods (1)

            /// <summary>
            /// Concrete is checked first, so a concrete symmetric girder still gets the concrete
            /// non-symmetric path. Otherwise NonSymmetric selects the steel non-symmetric path, and
            /// every remaining case, including no type category at all, falls to the steel
            /// symmetric path.
            /// </summary>
            protected override void UpdateDefaultFamilyPaths()
            {
                if (Element.Categories.Contains(BElementCategory.Girder.Type.Concrete))
                {
                    DefaultBothCore = defaultConcreteNonSymmetricFamilyPath;
                }
                else if (Element.Categories.Contains(BElementCategory.Girder.SymmetryType.NonSymmetric))
                {
                    DefaultBothCore = defaultSteelNonSymmetricFamilyPath;
                }
                else
                {
                    DefaultBothCore = defaultSteelSymmetricFamilyPath;
                }
            }

            #endregion Protected Methods 

            #region Public Methods (1)

            /// <summary>
            /// Refresh new parameter variables from family data
            /// </summary>
            public override void RefreshFromFamily()
            {
                // The family refresh is skipped while the element reports Initializing, so values
                // read from the family are not applied during that phase.
                if (!Element.Initializing)
                {
                    base.RefreshFromFamily();
                }
            }

            #endregion Public Methods
        }
    }
}
