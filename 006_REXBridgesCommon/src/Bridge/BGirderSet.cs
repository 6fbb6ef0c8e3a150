/*
 * Defines the set of girders that spans between a front and a back support, and adds its own
 * cross-section dimension parameters to the spanned element set. Each of the eight dimensions
 * lives in a backing field that is created on first read through a private property, with a
 * default value and positive and maximum-length validations. OnGetParameters yields the base
 * parameters and then the dimensions that fit the set's categories. The protected accessors check
 * against that list, so a dimension outside the current categories reads as BParameter.Empty. Both
 * constructors run Initialize to give the inherited offset and distance parameters girder labels,
 * and elements added to the set are built as girders on the same supports.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using BString = REX.Bridges.Common.Resources.Strings.Bridge;

namespace REX.Bridges.Common.Bridge {
  [Serializable]
  public class BGirderSet : BSpannedElementSet<BGirder> {

    /// <summary>
    /// Backing fields for the eight girder dimensions; each stays null until its private underscore
    /// property is first read, which creates and configures it.
    /// </summary>
    private BParameter<IBLength> heightParameter;
    private BParameter<IBLength> topHeightParameter;
    private BParameter<IBLength> topSlopeHeightParameter;
    private BParameter<IBLength> bottomSlopeHeightParameter;
    private BParameter<IBLength> bottomHeightParameter;
    private BParameter<IBLength> topWidthParameter;
    private BParameter<IBLength> centerWidthParameter;
    private BParameter<IBLength> bottomWidthParameter;

    #region Construction

    /// <summary>
    /// Runs Initialize first so the inherited parameters carry girder labels. It then puts both
    /// girder ends at the default end offset from their support stations, and the leftmost and
    /// rightmost girders at the default edge offsets, using the same defaults on the front and back
    /// supports.
    /// </summary>
    public BGirderSet(BSupport frontSupport, BSupport backSupport, Int32 initialNOfElements)
      : base(frontSupport, backSupport, initialNOfElements) {

      Initialize();

      OffsetFromFrontSupportStation = BDefaultValue.Bridge.BGirderSet.DefaultGirderEndOffset;
      OffsetFromBackSupportStation = BDefaultValue.Bridge.BGirderSet.DefaultGirderEndOffset;

      LeftmostElementOffsetOnFrontSupport = BDefaultValue.Bridge.BGirderSet.DefaultLeftmostGirderOffset;
      RightmostElementOffsetOnFrontSupport = BDefaultValue.Bridge.BGirderSet.DefaultRightmostGirderOffset;

      LeftmostElementOffsetOnBackSupport = BDefaultValue.Bridge.BGirderSet.DefaultLeftmostGirderOffset;
      RightmostElementOffsetOnBackSupport = BDefaultValue.Bridge.BGirderSet.DefaultRightmostGirderOffset;
    }

    /// <summary>
    /// Deserialization path: the public constructor does not run here, so Initialize is called
    /// again to relabel the inherited parameters; none of the default offsets are assigned on this
    /// path.
    /// </summary>
    protected BGirderSet(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
      : base(info, context) {
      Initialize();
    }

    #endregion

    #region override methods

    /// <summary>
    /// Only sets display text and touches no values, so it can run on both construction paths; the
    /// offset, distance and end-offset labels name girders specifically.
    /// </summary>
    private void Initialize() {
      FrontLeftElementOffsetParameter.Text = BString.BParameterName_FrontLeftGirderOffset;
      FrontRightElementOffsetParameter.Text = BString.BParameterName_FrontRightGirderOffset;
      FrontElementDistanceParameter.Text = BString.BParameterName_FrontGirderDistance;

      BackLeftElementOffsetParameter.Text = BString.BParameterName_BackLeftGirderOffset;
      BackRightElementOffsetParameter.Text = BString.BParameterName_BackRightGirderOffset;
      BackElementDistanceParameter.Text = BString.BParameterName_BackGirderDistance;

      BackEndOffsetParameter.Text = BString.BParameterName_BackGirderEndOffset;
      FrontEndOffsetParameter.Text = BString.BParameterName_FrontGirderEndOffset;

      // Front and back station offsets share one label text.
      OffsetFromFrontSupportStationParameter.Text = BString.BParameterName_OnSupportElement_OffsetFromSupportStation;
      OffsetFromBackSupportStationParameter.Text = BString.BParameterName_OnSupportElement_OffsetFromSupportStation;
    }

    /// <summary>
    /// After the base creation step, passes the concrete and non-symmetric girder categories to
    /// Preset; with those two categories OnGetParameters yields all eight dimensions.
    /// </summary>
    protected override void OnCreating() {
      base.OnCreating();
      Preset(new BElementCategory[] { BElementCategory.Girder.Type.Concrete, BElementCategory.Girder.SymmetryType.NonSymmetric });
    }

    /// <summary>
    /// Answers the AddingNew event by putting a girder into e.NewObject, built with this set's
    /// bridge and its front and back supports, so an added element starts on the same supports as
    /// the set.
    /// </summary>
    protected override void OnAddingNewElement(object sender, System.ComponentModel.AddingNewEventArgs e) {
      e.NewObject = new BGirder(this.Bridge, FrontSupport, BackSupport);
    }
    #endregion


    #region Protected Methods

    /// <summary>
    /// Localized display name of the set, read from the resource strings.
    /// </summary>
    protected override string ElementSetName {
      get { return BString.ElementName_BGirderSet; }
    }

    #endregion


    #region IBParameter Methods

    /// <summary>
    /// Yields the base parameters first and then the dimensions, in the order callers will see
    /// them. The private underscore properties are used here, so reading them creates the
    /// parameters without going back through Parameters.
    /// </summary>
    protected override IEnumerable<IBParameter> OnGetParameters() {
      foreach ( var parameter in base.OnGetParameters() ) {
        yield return parameter;
      }

      // Top width, center width, height and top height are yielded for every category combination.
      yield return _topWidthParameter;
      yield return _centerWidthParameter;
      yield return _HeightParameter;
      yield return _topHeightParameter;

      // && binds tighter than ||, so the bottom dimensions appear for concrete girders, or for
      // steel girders that are also non-symmetric. Example: steel with a symmetric category yields
      // only the four dimensions above; steel with non-symmetric adds bottom width and bottom
      // height; concrete adds all four remaining dimensions.
      if (Categories.Contains(BElementCategory.Girder.Type.Steel) && Categories.Contains(BElementCategory.Girder.SymmetryType.NonSymmetric) ||
          Categories.Contains(BElementCategory.Girder.Type.Concrete)) {
        yield return _bottomWidthParameter;
        yield return _bottomHeightParameter;
      }
      // Slope heights belong only to concrete girders; a steel set never lists them.
      if (Categories.Contains(BElementCategory.Girder.Type.Concrete)) {
        yield return _topSlopeHeightParameter;
        yield return _bottomSlopeHeightParameter;
      }
    }

    /// <summary>
    /// Builds a new count parameter on each call, with bridge name NGirders in the Dimensions
    /// group; no default value or validation is attached here.
    /// </summary>
    protected override BParameter<IBNumber> GetNOfElementsParameterCore() {
      var parameter = new BParameter<IBNumber>(
        element: this,
        bridgeName: "NGirders",
        symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.NGirders,
        groupName: "Dimensions"
      );
      return parameter;
    }

    protected BParameter<IBLength> HeightParameter {
      get {
        // Parameters enumerates OnGetParameters, which yields the private backing properties; the
        // check goes through the private backing property so it never recurses. A dimension hidden for the
        // current categories comes back as BParameter.Empty rather than null, so callers can read
        // it without a null check.
        if (!Parameters.Contains(_HeightParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return _HeightParameter;
        }
      }
    }

    /// <summary>
    /// Created on first read: the default height from BDefaultValue is assigned, then two
    /// validations are added, one requiring a positive value and one for the maximum length. The
    /// same pattern repeats for every dimension below, differing only in bridge name, symbol and
    /// default.
    /// </summary>
    private BParameter<IBLength> _HeightParameter {
      get {
        if ( this.heightParameter == null ) {
          this.heightParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "Height",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderHeight,
            groupName: "Dimensions"));
          this.heightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultHeight;
          this.heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.heightParameter));
          this.heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.heightParameter));
        }
        return this.heightParameter;
      }
    }

    /// <summary>
    /// Uses the same visibility rule as HeightParameter; top height is yielded by OnGetParameters
    /// for every category, so this returns the real parameter whenever it is in Parameters.
    /// </summary>
    protected BParameter<IBLength> TopHeightParameter {
      get {
        if (!Parameters.Contains(this._topHeightParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._topHeightParameter;
        }
      }
    }

    /// <summary>
    /// Lazily built like the height parameter, with its own default, symbol and the same two
    /// validations.
    /// </summary>
    private BParameter<IBLength> _topHeightParameter {
      get {
        if ( this.topHeightParameter == null ) {
          this.topHeightParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "TopHeight",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderTopHeight,
            groupName: "Dimensions"));
          this.topHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopHeight;
          this.topHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.topHeightParameter));
          this.topHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.topHeightParameter));
        }
        return this.topHeightParameter;
      }
    }

    /// <summary>
    /// Returns Empty unless the set is concrete, since only that category yields the top slope
    /// height.
    /// </summary>
    protected BParameter<IBLength> TopSlopeHeightParameter {
      get {
        if (!Parameters.Contains(this._topSlopeHeightParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._topSlopeHeightParameter;
        }
      }
    }

    /// <summary>
    /// Created on first read with the top slope default and the positive and maximum-length
    /// validations.
    /// </summary>
    private BParameter<IBLength> _topSlopeHeightParameter {
      get {
        if ( this.topSlopeHeightParameter == null ) {
          this.topSlopeHeightParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "TopSlopeHeight",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderTopSlopeHeight,
            groupName: "Dimensions"));
          this.topSlopeHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopSlopeHeight;
          this.topSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.topSlopeHeightParameter));
          this.topSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.topSlopeHeightParameter));
        }
        return this.topSlopeHeightParameter;
      }
    }

    /// <summary>
    /// Like the top slope height, this is Empty for any set that is not concrete.
    /// </summary>
    protected BParameter<IBLength> BottomSlopeHeightParameter {
      get {
        if (!Parameters.Contains(this._bottomSlopeHeightParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._bottomSlopeHeightParameter;
        }
      }
    }

    /// <summary>
    /// Created on first read with the bottom slope default and the same two validations.
    /// </summary>
    private BParameter<IBLength> _bottomSlopeHeightParameter {
      get {
        if ( bottomSlopeHeightParameter == null ) {
          bottomSlopeHeightParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "BottomSlopeHeight",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderBottomSlopeHeight,
            groupName: "Dimensions"));
          bottomSlopeHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultBottomSlopeHeight;
          bottomSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(bottomSlopeHeightParameter));
          bottomSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bottomSlopeHeightParameter));
        }
        return bottomSlopeHeightParameter;
      }
    }

    /// <summary>
    /// Empty for a steel set that is not non-symmetric; available for concrete sets and for
    /// non-symmetric steel sets.
    /// </summary>
    protected BParameter<IBLength> BottomHeightParameter {
      get {
        if (!Parameters.Contains(this._bottomHeightParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._bottomHeightParameter;
        }
      }
    }

    /// <summary>
    /// Created on first read with the bottom height default and the positive and maximum-length
    /// validations.
    /// </summary>
    private BParameter<IBLength> _bottomHeightParameter {
      get {
        if ( this.bottomHeightParameter == null ) {
          this.bottomHeightParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "BottomHeight",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderBottomHeight,
            groupName: "Dimensions"));
          this.bottomHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultBottomHeight;
          this.bottomHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.bottomHeightParameter));
          this.bottomHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.bottomHeightParameter));
        }
        return this.bottomHeightParameter;
      }
    }

    /// <summary>
    /// Top width is always yielded by OnGetParameters, so Empty comes back here only if it is
    /// missing from Parameters.
    /// </summary>
    protected BParameter<IBLength> TopWidthParameter {
      get {
        if (!Parameters.Contains(this._topWidthParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._topWidthParameter;
        }
      }
    }

    /// <summary>
    /// Created on first read with the top width default and the same two validations.
    /// </summary>
    private BParameter<IBLength> _topWidthParameter {
      get {
        if ( this.topWidthParameter == null ) {
          this.topWidthParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "TopWidth",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderTopWidth,
            groupName: "Dimensions"));
          this.topWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopWidth;
          this.topWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.topWidthParameter));
          this.topWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.topWidthParameter));
        }
        return this.topWidthParameter;
      }
    }

    /// <summary>
    /// Center width is yielded for every category, like top width.
    /// </summary>
    protected BParameter<IBLength> CenterWidthParameter {
      get {
        if (!Parameters.Contains(this._centerWidthParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._centerWidthParameter;
        }
      }
    }

    /// <summary>
    /// Created on first read with the center width default and the positive and maximum-length
    /// validations.
    /// </summary>
    private BParameter<IBLength> _centerWidthParameter {
      get {
        if ( this.centerWidthParameter == null ) {
          this.centerWidthParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "CenterWidth",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderCenterWidth,
            groupName: "Dimensions"));
          this.centerWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefaultCenterWidth;
          this.centerWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.centerWidthParameter));
          this.centerWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.centerWidthParameter));
        }
        return this.centerWidthParameter;
      }
    }



    /// <summary>
    /// Follows the bottom height rule: present for concrete sets or non-symmetric steel sets, and
    /// Empty otherwise.
    /// </summary>
    protected BParameter<IBLength> BottomWidthParameter {
      get {
        if (!Parameters.Contains(this._bottomWidthParameter)) {
          return BParameter<IBLength>.Empty;
        } else {
          return this._bottomWidthParameter;
        }
      }
    }

    /// <summary>
    /// The default comes from DefautlBottomWidth as spelled in BDefaultValue; the validations match
    /// the other dimensions.
    /// </summary>
    private BParameter<IBLength> _bottomWidthParameter {
      get {
        if ( this.bottomWidthParameter == null ) {
          this.bottomWidthParameter = (new BParameter<IBLength>(
            element : (BElement) this,
            bridgeName: "BottomWidth",
            symbol: REX.Bridges.Common.Resources.Strings.BParameterSymbol.GirderBottomWidth,
            groupName: "Dimensions"));
          this.bottomWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefautlBottomWidth;
          this.bottomWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.bottomWidthParameter));
          this.bottomWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.bottomWidthParameter));
        }
        return this.bottomWidthParameter;
      }
    }

    #endregion
  }
}
