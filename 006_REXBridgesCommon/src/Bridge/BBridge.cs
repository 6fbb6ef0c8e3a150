/*
 * Abstract base for a bridge model. It holds the bridge's identity, name, unit flag, optional
 * overrides of the road start and end stations, and a list of element ids, and it creates its
 * message list, road wrapper, category list and product object lazily on first use. ValidateBridge
 * is the main check: it clears the shared message list, checks support stations, runs each
 * element's own validator recursively, calls the subclass hook, and on success drops station
 * overrides that no longer match the road. Many helpers flatten the subclass's GetElements through
 * BEx.GetAll, then search, filter, draw or position bearings by cross-section geometry from
 * RoadWrapper. Serialization pairs the protected constructor with GetObjectData through fixed key
 * names.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Images;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Bridge.Validation;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Collections;
using RM = REX.Bridges.Common.Resources.Strings.Bridge;

namespace REX.Bridges.Common.Bridge
{
  /// <summary>
  /// Base class for individual bridge objects.
  /// </summary>
  public abstract class BBridge : BExtensionObject, IBBridgeAnalytical, ISerializable
  {
    /// <summary>
    /// Key for the bridge name in both GetObjectData and the deserializing constructor; the two
    /// must use the same string or stored names are not read back.
    /// </summary>
    protected const String NamePropertyName = "Name";

    /// <summary>
    /// Shared message list, created by the ElementMessages getter. Every validator appends to it,
    /// and ValidateBridge and ValidateRoadStations clear it at the start of each run.
    /// </summary>
    private BElementMessages _elementMessages;
    /// <summary>
    /// Created on first read of RoadWrapper around the extension's road at that moment; all road
    /// stations and cross sections in this class come through it.
    /// </summary>
    private BRoadWrapper _roadWrapper;
    /// <summary>
    /// Filled once by the ElementCategories getter from NewElementCategories; an override of
    /// NewElementCategories only has effect if it runs before that first read.
    /// </summary>
    private BReadOnlyCollection<BElementCategory> _elementCategories;
    private String _name;
    private BBridgeProduct _bridgeProduct;
    /// <summary>
    /// Backing list for RevitIdsCore; the deserializing constructor replaces it with the stored
    /// list, and the getter creates an empty one when it is null.
    /// </summary>
    private List<Int32> _revitIds;
    /// <summary>
    /// Cached read-only wrapper over the list returned by RevitIdsCore, so later Clear and Add
    /// calls on that list show through it.
    /// </summary>
    private ReadOnlyCollection<Int32> _readOnlyRevitIds;
    /// <summary>
    /// Hex GUID without hyphens, made in either public constructor and read back from the stream,
    /// so a loaded bridge keeps the id it was saved with.
    /// </summary>
    private String _id;
    private String _bridgeExtensionDescription;
    /// <summary>
    /// Snapshot of the extension's length-unit setting at construction or load; it does not follow
    /// later unit changes.
    /// </summary>
    private Boolean _isImperial;
    /// <summary>
    /// Defaults to true, so the one-argument constructor leaves notification on.
    /// </summary>
    private Boolean _notifyParameterValueChanged = true;
    /// <summary>
    /// Optional override of the road start station; null makes RoadStartStation fall back to the
    /// road wrapper's current value.
    /// </summary>
    private Nullable<Double> _roadStartStation = null;
    /// <summary>
    /// Optional override of the road end station with the same null fallback as the start override.
    /// </summary>
    private Nullable<Double> _roadEndStation = null;
    /// <summary>
    /// Element groups registered through Add&lt;T&gt;; each entry is subscribed to ListChanged
    /// exactly once.
    /// </summary>
    private List<IBElements> _elements = new List<IBElements>();

    /// <summary>
    /// <b>Contructor</b> - internal code adjusts the default values of bridge
    /// parameters according to bridge dimensions.
    /// <br/><em>Be aware of layering, because if you later change the
    /// bridge model parameters (e.g. assign the values from catalog), 
    /// you may need to reassign the values of translated parameters.</em> 
    /// </summary>
    /// <param name="extension">BExtension object.</param>  
    public BBridge(BExtension extension) : base(extension)
    {
        // Format "N" gives 32 hex digits with no separators.
        _id = System.Guid.NewGuid().ToString("N");
        // Read from the extension passed in, before any derived-class code runs.
        _isImperial = extension.UnitsBridge.IsImperialLength;
        // The description is captured only when the context extension's references hold this key;
        // otherwise it stays null, and null is what GetObjectData later writes.
        if (ThisContext.Extension.References.ContainsKey("REX_ModuleDescription")) {
          _bridgeExtensionDescription = this.Extension.GetExtensionDescription();
        }
    }

    /// <summary>
    /// <b>Contructor</b> - internal code adjusts the default values of bridge
    /// parameters according to bridge dimensions.
    /// <br/><em>Be aware of layering, because if you later change the
    /// bridge model parameters (e.g. assign the values from catalog), 
    /// you may need to reassign the values of translated parameters.</em> 
    /// </summary>
    /// <param name="extension">BExtension object.</param>  
    /// <param name="notifyParameterValueChanged">Specifies whether notifying parameter value is changed.</param>
    public BBridge(BExtension extension, Boolean notifyParameterValueChanged) : base(extension)
    {
       // Stored first; the remaining steps are the same as in the one-argument constructor.
       _notifyParameterValueChanged = notifyParameterValueChanged;
        _id = System.Guid.NewGuid().ToString("N");
        _isImperial = extension.UnitsBridge.IsImperialLength;
        if (ThisContext.Extension.References.ContainsKey("REX_ModuleDescription"))
        {
          _bridgeExtensionDescription = this.Extension.GetExtensionDescription();
        }
    }

    /// <summary>
    /// Constructor - implementes serialization.
    /// </summary>
    /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
    /// <param name="context">The destination (see <see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
    protected BBridge(SerializationInfo info, StreamingContext context) : base(info, context)
    {
      // Registers this bridge in the context dictionary under "Bridge" so that child objects
      // deserialized with the same context can find their owner; it throws if the context carries
      // no dictionary.
      BBridge.UpdateStreamingContext(context, this);

      // Every key read here must match a key written by GetObjectData, or deserialization throws.
      this._name = info.GetString(NamePropertyName);
      // The stored list becomes the live backing list, so RefreshRevitIds and AddUnusedRevitIds
      // later modify it in place.
      this._revitIds = (List<System.Int32>)info.GetValue("RevitIds", typeof(List<System.Int32>));
      // GetDouble always yields a number, so after a load both overrides hold a value, and
      // RoadStartStation and RoadEndStation return the stored values until a successful
      // ValidateBridge, ValidateRoadStations or AdjustProportionally clears them.
      this._roadEndStation = new Nullable<Double>(info.GetDouble("RoadEndStation"));
      this._roadStartStation = new Nullable<Double>(info.GetDouble("RoadStartStation"));
      this._id = info.GetString("Id");
      this._bridgeExtensionDescription = info.GetString("BridgeExtensionDescription");
      // Read through a BEx helper rather than info.GetBoolean.
      this._isImperial = BEx.GetValueOrDefault<Boolean>(info, "IsImperial");
    }

    /// <summary>
    /// Transfers data from a serialization info object to destination this object for dematerialization.
    /// </summary>
    /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data. </param>
    /// <param name="context">The destination (<see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
    public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      // Writes the Name property, so a subclass override of Name decides what is stored.
      info.AddValue(NamePropertyName, this.Name);

      // Goes through RevitIdsCore, so an empty list is created and written when none exists yet.
      info.AddValue("RevitIds", this.RevitIdsCore);
      // Writes the effective station (the override if present, else the road's), which the
      // constructor then restores as an override.
      info.AddValue("RoadStartStation", this.RoadStartStation);
      info.AddValue("RoadEndStation", this.RoadEndStation);

      info.AddValue("Id", this.Id);
      // May write null when the constructor did not capture a description.
      info.AddValue("BridgeExtensionDescription", this.BridgeExtensionDescription);
      info.AddValue("IsImperial", this.IsImperial);
    }

    /// <summary>
    /// Serializes template - for the use of serializer dialog.
    /// </summary>  
    public abstract void SerializeTemplate(SerializationInfo info, StreamingContext context);

    /// <summary>
    /// Deserializes template - for the use of serializer dialog.
    /// </summary>  
    public abstract void DeserializeTemplate(SerializationInfo info, StreamingContext context);

    /// <summary>
    /// Top-level elements of the bridge; most helpers here expand them with BEx.GetAll before
    /// searching, so child elements are reached too.
    /// </summary>
    public abstract IEnumerable<BElement> GetElements();

    /// <summary>
    /// Subclass calculation entry point.
    /// </summary>
    public abstract void CalculateBridge();

    /// <summary>
    /// Updates the serialization context with the provided bridge.
    /// </summary>
    public static StreamingContext UpdateStreamingContext(StreamingContext context, BBridge bridge)
    {
      // The context must carry a dictionary; otherwise the helper throws before anything is
      // registered.
      if (!BEx.IsDictionarised(context))
      {
        BException.ThrowExceptionStreamingContextIsNotDictionarised();
      }
      // A null bridge is rejected with an argument exception naming the bridge.
      if (bridge == null)
      {
        BException.ThrowArgumentNullException(BException.ArgumentName.Bridge);
      }

      Dictionary<String, Object> dictionary = BEx.GetDictionary(context);
      // Dictionary.Add throws if "Bridge" is already present, so one context can register only one
      // bridge, and calling this twice on the same context fails.
      dictionary.Add("Bridge", bridge);

      // The base registration runs after the bridge entry has been added.
      BExtensionChildObject.UpdateStreamingContext(context, bridge);

      // Returns the same context so calls can be chained.
      return context;
    }

    /// <summary>
    /// Default combo image is the category's own image; subclasses can override it per category.
    /// </summary>
    public virtual Image GetCategoryComboImage(BElementCategory cat)
    {
      return cat.Image;
    }

    /// <summary>
    /// Default combo text is the category's own text.
    /// </summary>
    public virtual String GetCategoryComboText(BElementCategory cat)
    {
      return cat.Text;
    }

    /// <summary>
    /// The element type argument is not consulted by this default: every value of the category type
    /// is returned, in the order Values yields them, in a new list that callers may change.
    /// </summary>
    public virtual List<BElementCategory> GetSupportedCategoriesForElementType(Type bElementType, IBElementCategoryType categoryType)
    {
      List<BElementCategory> categories = new List<BElementCategory>();
      foreach (BElementCategory elementCategory in categoryType.Values)
      {
        categories.Add(elementCategory);
      }
      return categories;
    }

    /// <summary>
    /// Validates the parameters. Wizzard invokes this method for each wizzard page
    /// and displays the return messages in ErrorProvider component at the specified
    /// control. Also, this method gets called before bridge calculater. In this case,
    /// if error messages are returned, the calculator stucks.
    /// </summary>
    /// <returns></returns>
    public virtual Boolean ValidateBridge()
    {
      // Starts true and is only ever lowered, so one failing step is enough to make the whole
      // result false.
      Boolean valid = true;
      // Clears the shared list first because every step below appends to it; without this,
      // messages from earlier runs would pile up.
      this.ElementMessages.Clear();
      // A station error lowers the result, but validation goes on so that all messages are
      // gathered in one pass.
      if (ValidateStations(this.ElementMessages) > 0)
      {
        valid = false;
      }
      foreach (BElement element in GetElements())
      {
        // The &= operator always evaluates its right side, so every top-level element is validated
        // even after an earlier one has failed.
        valid &= ValidateElementRecursive2(element, this.ElementMessages);
      }

      // The subclass hook runs last and receives the same list that already holds the built-in
      // messages.
      valid &= OnValidateBridge(this.ElementMessages);
      // Overrides are touched only on full success. Each override is compared with the road's
      // current start or end within station precision; a mismatch clears it. Example: override
      // start 100.0, road start 102.0 gives not equal, so the override is cleared and
      // RoadStartStation then returns 102.0.
      if (valid) {
        if (!BComparer.Equals(this.RoadStartStation, 
                              this.RoadWrapper.GetRoadStartStation(), 
                              this.Extension.UnitsBridge.PrecisionStation)) {
          _roadStartStation = null;
        }
        if (!BComparer.Equals(this.RoadEndStation,
                              this.RoadWrapper.GetRoadEndStation(),
                              this.Extension.UnitsBridge.PrecisionStation))
        {
          _roadEndStation = null;
        }
      }
      return valid;
    }

    /// <summary>
    /// User defined bridge validation.
    /// </summary>
    /// <param name="errorMessages"></param>
    protected virtual Boolean OnValidateBridge(BElementMessages errorMessages)
    {
      // Default hook adds no messages and reports success.
      return true;
    }

    /// <summary>
    /// Depth-first walk: the element itself is checked first, then each child through GetElements,
    /// and results are combined with &amp;=.
    /// </summary>
    protected Boolean ValidateElementRecursive2(BElement element, BElementMessages messages)
    {
      Boolean valid = true;
      // Elements that do not support this validation are skipped themselves, but their children
      // are still visited below.
      if (element.SupportsValidation2)
      {
        IBElementWithValidation2 IBElementWithValidation2 = element.AsIBElementWithValidation2;
        // The validator returns its error count; any count above zero marks the element invalid.
        if (IBElementWithValidation2.Validator.Validate(this.ElementMessages) > 0)
        {
          valid = false;
        }
      }
      // Children are always visited, even when the parent failed, so every descendant reports its
      // messages.
      foreach (BElement child in element.GetElements())
      {
        valid &= ValidateElementRecursive2(child, messages);
      }
      return valid;
    }

    protected virtual Int32 ValidateStations(BElementMessages validationMessages)
    {
      // Sums the counts returned by each comparison; ValidateBridge only tests whether the total
      // is above zero.
      Int32 errorCount = 0;
      // Requires the bridge to implement both abutment and pier interfaces and to hold at least
      // two abutments, since indexes 0 and 1 are read below without checks.
      BElements<BAbutment> abutments = (this as IBridgeWithAbutments).Abutments;
      BElements<BPier> piers = (this as IBridgeWithPiers).Piers;

      // Placement of left abutment along the roadway
      errorCount += BElementValidator2.Compare(abutments[0], abutments[0].GetParameterByBridgeName("Station"), RoadWrapper.GetRoadStartStation(), BParameterComparisonType.GreaterThanOrEqual, null, Strings.Validation.Validation_RoadStart, null, validationMessages);

      // Placement of supports along the roadway
      if (piers.Count > 0) {
        // The first pier must lie strictly past the first abutment; equal stations count as an
        // error.
        errorCount += BElementValidator2.Compare(piers[0], piers[0].GetParameterByBridgeName("Station"), abutments[0].Station, BParameterComparisonType.GreaterThan, null, Strings.Validation.Validation_PositionOf + " " + abutments[0].Name, null, validationMessages);

        // Each later pier must lie strictly past the one before it. Example: piers at 30 and 30
        // give one error, and piers at 30 and 60 give none.
        for (Int32 i = 1; i < piers.Count; i++) {
          errorCount += BElementValidator2.Compare(piers[i], piers[i].GetParameterByBridgeName("Station"), piers[i - 1].Station, BParameterComparisonType.GreaterThan, null, Strings.Validation.Validation_PositionOf + " " + piers[i - 1].Name, null, validationMessages);
        }
      }

      // Placement of right abutment along the roadway
      BSupport lastSupport = (piers.Count > 0) ? (BSupport)piers[piers.Count - 1] : (BSupport)abutments[0];
      // The second abutment must lie strictly past the last support, which is the last pier or,
      // with no piers, the first abutment.
      errorCount += BElementValidator2.Compare(abutments[1], abutments[1].GetParameterByBridgeName("Station"), lastSupport.Station, BParameterComparisonType.GreaterThan, null, Strings.Validation.Validation_PositionOf + " " + lastSupport.Name, null, validationMessages);
      // Closing bound: the second abutment may sit exactly on the road end. Example: road 0 to
      // 100, abutments at 0 and 100, piers at 30 and 60 give a total of zero.
      errorCount += BElementValidator2.Compare(abutments[1], abutments[1].GetParameterByBridgeName("Station"), RoadWrapper.GetRoadEndStation(), BParameterComparisonType.LessThanOrEqual, null, Strings.Validation.Validation_RoadEnd, null, validationMessages);

      return errorCount;
    }

    public virtual Int32 ValidateLeftmostBearingOffsetToAlignment(BElementMessages errorMessages, BElement element)
    {
      // Returns the number of errors for one bearing set's left offset, measured from the
      // alignment.
      Int32 errorCount = 0;
      // The element must be a bearing set; any other type gives null here and fails on the next
      // line.
      BBearingSet bearingSet = element as BBearingSet;
      // The deck is looked up at the station of the bearing set's parent support, with no side
      // filter.
      BMassDeck deck = GetElementOrDefault<BMassDeck>(bearingSet.Parent.Station, null);
      // A missing deck counts as one error, but the message is added only in debug mode, so
      // outside it the count can be nonzero with no message listed.
      if (deck == null)
      {
        errorCount++;
        if (this.Extension.ExtensionSettings.Debug == true)
        {
          errorMessages.Add(bearingSet.Parent, String.Format(Strings.Validation.Validation_DeckMissingAtStation, BParameter<IBStation>.DisplayFormatValue(this.Extension, bearingSet.Parent.Station)));
        }
        return errorCount;
      }
      double deckLeftOffset = deck.LeftAlignmentOffset;
      double supportLeftOffset = bearingSet.Parent.LeftAlignmentOffset;
      //a. Left offset parameter (LeftmostBearingOffset) must be greater than the left distance from the slope bottom first element of the substructure to the alignment.
      //LeftmostBearingOffset cannot be smaller than this value
      double leftmostBearingOKOffset = -System.Math.Min(deckLeftOffset, supportLeftOffset) + 0.5 * bearingSet.BearingPedestalWidth;
      //b. Element spacing parameter (Element distance) must be smaller than the distance from outer edge of the first element of the substructure to the roadway centerline.
      //LeftmostBearingOffset cannot be greater than this value
      BCrossSection crossSection = RoadWrapper.GetCrossSection(bearingSet.Station,
                                     bearingSet.SkewAngle);
      // Upper limit comes from the road cross section taken at the bearing set's station and skew
      // angle.
      double leftmostBearingExcessOffset = crossSection.DistanceLeft;
      // Half a pedestal is kept back from the edge. Example: DistanceLeft 6.0 with a pedestal of
      // 0.6 gives 5.7.
      double leftmostBearingExcessOffset2 = (leftmostBearingExcessOffset - 0.5 * bearingSet.BearingPedestalWidth);
      //Left element offset can be calculated or left as defined by user
      if (BComparer.CompareLength(leftmostBearingOKOffset, leftmostBearingExcessOffset2) >= 0)
      {
        errorCount++;
        errorMessages.Add(bearingSet, Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_BEARINGS);
      }
      else
      {
        // Range test with plain comparisons: the lower bound is inclusive and the upper bound
        // exclusive. With 0.8 and 5.7, an offset of 0.5 fails, 3.0 passes and 5.7 fails.
        if (!(leftmostBearingOKOffset <= bearingSet.LeftmostBearingOffset & leftmostBearingExcessOffset2 > bearingSet.LeftmostBearingOffset))
        {
          errorCount++;
          // The message names the parameter, shows its current value and both bounds, all
          // formatted in the extension's length units.
          errorMessages.Add(bearingSet, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, bearingSet.GetParameterByBridgeName("Bearings_LeftmostBearingOffset").Text, bearingSet.GetParameterByBridgeName("Bearings_LeftmostBearingOffset").DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, leftmostBearingOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, leftmostBearingExcessOffset2)));
        }
      }

      return errorCount;
    }

    public virtual Int32 ValidateRightmostBearingOffsetToAlignment(BElementMessages errorMessages, BElement element)
    {
      // Mirror of the left check, using right offsets and the right cross-section distance.
      Int32 errorCount = 0;
      BBearingSet bearingSet = element as BBearingSet;
      // The deck is again looked up at the parent support's station.
      BMassDeck deck = GetElementOrDefault<BMassDeck>(bearingSet.Parent.Station, null);
      // As on the left, a missing deck counts as an error and is reported only in debug mode.
      if (deck == null)
      {
        errorCount++;
        if (this.Extension.ExtensionSettings.Debug == true)
        {
          errorMessages.Add(bearingSet.Parent, String.Format(Strings.Validation.Validation_DeckMissingAtStation, BParameter<IBStation>.DisplayFormatValue(this.Extension, bearingSet.Parent.Station)));
        }
        return errorCount;
      }
      double deckRightOffset = deck.RightAlignmentOffset;
      double supportRightOffset = bearingSet.Parent.RightAlignmentOffset;

      // a. Right offset parameter (RightmostBearingOffset) must be greater than the distance from the slope bottom last element of the substructure to the alignment.
      // RightmostBearingOffset cannot be smaller than this value
      double rightmostBearingOKOffset = -System.Math.Min(deckRightOffset, supportRightOffset) + 0.5 * bearingSet.BearingPedestalWidth;
      // b. Element spacing parameter (Element distance) must be smaller than the distance from outer edge of the last element of the substructure to the roadway centerline.
      // RightmostBearingOffset cannot be greater than this value
      BCrossSection crossSection = RoadWrapper.GetCrossSection(bearingSet.Station,
                                     bearingSet.SkewAngle);
      double rightmostBearingExcessOffset = crossSection.DistanceRight;
      // Upper bound is the right cross-section distance less half the pedestal width.
      double rightmostBearingExcessOffset2 = (rightmostBearingExcessOffset - 0.5 * bearingSet.BearingPedestalWidth);

      // Right element offset can be calculated or left as defined by user
      if (BComparer.CompareLength(rightmostBearingOKOffset, rightmostBearingExcessOffset2) >= 0)
      {
        errorCount++;
        errorMessages.Add(bearingSet, Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_BEARINGS);
      }
      else
      {
        // Lower bound inclusive, upper bound exclusive, with plain comparisons.
        if (!(rightmostBearingOKOffset <= bearingSet.RightmostBearingOffset & rightmostBearingExcessOffset2 > bearingSet.RightmostBearingOffset))
        {
          errorCount++;
          errorMessages.Add(bearingSet, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, bearingSet.GetParameterByBridgeName("Bearings_RightmostBearingOffset").Text, bearingSet.GetParameterByBridgeName("Bearings_RightmostBearingOffset").DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, rightmostBearingOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, rightmostBearingExcessOffset2)));
        }
      }

      return errorCount;
    }

    public virtual Int32 ValidateLeftmostBearingOffsetToCenter(BElementMessages errorMessages, BElement element)
    {
      // Variant measured from the centre: no deck or support offsets are involved, so no deck
      // lookup and no missing-deck error.
      Int32 errorCount = 0;
      BBearingSet bearingSet = element as BBearingSet;
      //Left element offset can be calculated or left as defined by user
      double leftmostBearingOffsetToCenterOKOffset = 0.5 * bearingSet.BearingPedestalWidth;
      BCrossSection crossSection = RoadWrapper.GetCrossSection(bearingSet.Station,
                                     bearingSet.SkewAngle);
      // Upper limit is the cross section's left distance at the bearing set's station and skew.
      double leftmostBearingOffsetToCenterExcessOffset = crossSection.DistanceLeft;
      double leftmostBearingOffsetToCenterExcessOffset2 = (leftmostBearingOffsetToCenterExcessOffset - 0.5 * bearingSet.BearingPedestalWidth);
      // Example: pedestal 0.6 and DistanceLeft 4.0 give the range from 0.3 up to but not including
      // 3.7; DistanceLeft 0.5 gives 0.3 against -0.1 and a no-space message.
      if (BComparer.CompareLength(leftmostBearingOffsetToCenterOKOffset, leftmostBearingOffsetToCenterExcessOffset2) >= 0)
      {
        errorCount++;
        errorMessages.Add(bearingSet, Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_BEARINGS);
      }
      else
      {
        // Tested against the same LeftmostBearingOffset property that the alignment variant uses.
        if (!(leftmostBearingOffsetToCenterOKOffset <= bearingSet.LeftmostBearingOffset & leftmostBearingOffsetToCenterExcessOffset2 > bearingSet.LeftmostBearingOffset))
        {
          errorCount++;
          errorMessages.Add(bearingSet, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, bearingSet.GetParameterByBridgeName("Bearings_LeftmostBearingOffset").Text, bearingSet.GetParameterByBridgeName("Bearings_LeftmostBearingOffset").DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, leftmostBearingOffsetToCenterOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, leftmostBearingOffsetToCenterExcessOffset2)));
        }
      }
      return errorCount;
    }

    public virtual Int32 ValidateRightmostBearingOffsetToCenter(BElementMessages errorMessages, BElement element)
    {
      // Right-hand mirror of the centre variant.
      Int32 errorCount = 0;
      BBearingSet bearingSet = element as BBearingSet;
      //Right element offset can be calculated or left as defined by user
      double rightmostBearingOffsetToCenterOKOffset = 0.5 * bearingSet.BearingPedestalWidth;
      BCrossSection crossSection = RoadWrapper.GetCrossSection(bearingSet.Station,
                                     bearingSet.SkewAngle);
      // Upper limit is the cross section's right distance.
      double rightmostBearingOffsetToCenterExcessOffset = crossSection.DistanceRight;
      double rightmostBearingOffsetToCenterExcessOffset2 = (rightmostBearingOffsetToCenterExcessOffset - 0.5 * bearingSet.BearingPedestalWidth);
      // No-space test with length tolerance.
      if (BComparer.CompareLength(rightmostBearingOffsetToCenterOKOffset, rightmostBearingOffsetToCenterExcessOffset2) >= 0)
      {
        errorCount++;
        errorMessages.Add(bearingSet, Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_BEARINGS);
      }
      else
      {
        // Tested against RightmostBearingOffset with an inclusive lower bound and an exclusive
        // upper bound.
        if (!(rightmostBearingOffsetToCenterOKOffset <= bearingSet.RightmostBearingOffset & rightmostBearingOffsetToCenterExcessOffset2 > bearingSet.RightmostBearingOffset))
        {
          errorCount++;
          errorMessages.Add(bearingSet, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, bearingSet.GetParameterByBridgeName("Bearings_RightmostBearingOffset").Text, bearingSet.GetParameterByBridgeName("Bearings_RightmostBearingOffset").DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, rightmostBearingOffsetToCenterOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, rightmostBearingOffsetToCenterExcessOffset2)));
        }
      }
      return errorCount;
    }

    protected virtual Int32 ValidateLeftElementOffsetToAlignment(BElement set, BElementMessages errorMessages, BCrossSection crossSection, IBParameter ElementWidthParameter, IBParameter LeftElementOffsetParameter, Double deckLeftOffset, Double supportLeftOffset, String elementsInSetName)
    {
      // General form of the alignment check for any element set, using the element-width parameter
      // in place of the pedestal width.
      Int32 errorCount = 0;
      // On slopes c) is calculated, otherwise user defines the distance
      //LeftElementOffset cannot be smaller than:
      double leftOffsetOKOffset = -System.Math.Min(deckLeftOffset, supportLeftOffset) + 0.5 * ElementWidthParameter.Value;
      //LeftElementOffset cannot be greater than
      double leftOffsetExcessOffset = crossSection.DistanceLeft - 0.5 * ElementWidthParameter.Value;
      // The no-space message is formatted with the caller's name for the elements in the set.
      if (BComparer.CompareLength(leftOffsetOKOffset, leftOffsetExcessOffset) >= 0)
      {
        errorCount++;
        errorMessages.Add(set, string.Format(Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_ELEMENTS, elementsInSetName));
      }
      else
      {
        // Reads the parameter's Value directly; an offset equal to the upper bound fails.
        if (!(leftOffsetOKOffset <= LeftElementOffsetParameter.Value & leftOffsetExcessOffset > LeftElementOffsetParameter.Value))
        {
          errorCount++;
          errorMessages.Add(set, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, LeftElementOffsetParameter.Text, LeftElementOffsetParameter.DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, leftOffsetOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, leftOffsetExcessOffset)));
        }
      }
      return errorCount;
    }

    protected virtual Int32 ValidateRightElementOffsetToAlignment(BElement set, BElementMessages errorMessages, BCrossSection crossSection, IBParameter ElementWidthParameter, IBParameter RightElementOffsetParameter, Double deckRightOffset, Double supportRightOffset, String elementsInSetName)
    {
      // Right-hand mirror of ValidateLeftElementOffsetToAlignment.
      Int32 errorCount = 0;
      // On slopes c) is calculated, otherwise user defines the distance
      //RightElementOffset cannot be smaller than:
      double rightOffsetOKOffset = -System.Math.Min(deckRightOffset, supportRightOffset) + 0.5 * ElementWidthParameter.Value;
      //RightElementOffset cannot be greater than
      double rightOffsetExcessOffset = crossSection.DistanceRight - 0.5 * ElementWidthParameter.Value;

      // Right element offset can be calculated or left as defined by user
      if (BComparer.CompareLength(rightOffsetOKOffset, rightOffsetExcessOffset) >= 0)
      {
        errorCount++;
        errorMessages.Add(set, string.Format(Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_ELEMENTS, elementsInSetName));
      }
      else
      {
        // Plain comparisons: lower bound inclusive, upper bound exclusive.
        if (!(rightOffsetOKOffset <= RightElementOffsetParameter.Value & rightOffsetExcessOffset > RightElementOffsetParameter.Value))
        {
          errorCount++;
          errorMessages.Add(set, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, RightElementOffsetParameter.Text, RightElementOffsetParameter.DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, rightOffsetOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, rightOffsetExcessOffset)));
        }
      }
      return errorCount;
    }

    protected virtual Int32 ValidateLeftElementOffsetToCenter(BElement set, BElementMessages errorMessages, BCrossSection crossSection, IBParameter ElementWidthParameter, IBParameter LeftElementOffsetParameter, String elementsInSetName)
    {
      // Centre variant: the offset is measured from the centre line, so only half the element
      // width is needed as the lower bound.
      Int32 errorCount = 0;
      // On slopes c) is calculated, otherwise user defines the distance
      //LeftElementOffset cannot be smaller than:
      double leftOffsetOKOffset = 0.5 * ElementWidthParameter.Value;
      //LeftElementOffset cannot be greater than:
      double leftOffsetExcessOffset = crossSection.DistanceLeft - 0.5 * ElementWidthParameter.Value;
      // Example: width 1.0 and DistanceLeft 3.0 give the range from 0.5 up to but not including
      // 2.5.
      if (BComparer.CompareLength(leftOffsetOKOffset, leftOffsetExcessOffset) >= 0)
      {
        errorCount++;
        errorMessages.Add(set, string.Format(Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_ELEMENTS, elementsInSetName));
      }
      else
      {
        // Used for the inner side of a one-sided set, where the offset is entered by the user
        // rather than calculated.
        if (!(leftOffsetOKOffset <= LeftElementOffsetParameter.Value & leftOffsetExcessOffset > LeftElementOffsetParameter.Value))
        {
          errorCount++;
          errorMessages.Add(set, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, LeftElementOffsetParameter.Text, LeftElementOffsetParameter.DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, leftOffsetOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, leftOffsetExcessOffset)));
        }
      }
      return errorCount;
    }

    protected virtual Int32 ValidateRightElementOffsetToCenter(BElement set, BElementMessages errorMessages, BCrossSection crossSection, IBParameter ElementWidthParameter, IBParameter RightElementOffsetParameter, String elementsInSetName)
    {
      // Right-hand mirror of the left centre check.
      Int32 errorCount = 0;
      // On slopes c) is calculated, otherwise user defines the distance
      //RightElementOffset cannot be smaller than:
      double rightOffsetOKOffset = 0.5 * ElementWidthParameter.Value;
      //RightElementOffset cannot be greater than:

      double rightOffsetExcessOffset = crossSection.DistanceRight - 0.5 * ElementWidthParameter.Value;

      // Right element offset can be calculated or left as defined by user
      if (BComparer.CompareLength(rightOffsetOKOffset, rightOffsetExcessOffset) >= 0)
      {
        errorCount++;
        errorMessages.Add(set, string.Format(Strings.Validation.NOT_ENOUGH_SPACE_TO_POSITION_ELEMENTS, elementsInSetName));
      }
      else
      {
        // The range test runs only when there is room.
        if (!(rightOffsetOKOffset <= RightElementOffsetParameter.Value & rightOffsetExcessOffset > RightElementOffsetParameter.Value))
        {
          errorCount++;
          errorMessages.Add(set, string.Format(Strings.Validation.SHOULD_BE_BETWEEN, RightElementOffsetParameter.Text, RightElementOffsetParameter.DisplayFormattedValue, BParameter<IBLength>.DisplayFormatValue(this.Extension, rightOffsetOKOffset), BParameter<IBLength>.DisplayFormatValue(this.Extension, rightOffsetExcessOffset)));
        }
      }
      return errorCount;
    }

    protected virtual Int32 ValidateElementDistanceParameter(BElement set, BElementMessages errorMessages,
      IBParameter ElementDistanceParameter, IBParameter ElementWidthParameter,
      IBParameter LeftElementOffsetParameter, IBParameter RightElementOffsetParameter, 
      IBParameter NOfElementsParameter)
    {
      // Returns zero or the count from the single comparison.
      Int32 errorCount = 0;
      //Element distance must be greater than the element's width
      if (ElementDistanceParameter.Value != 0d)
      {
        // Prefix and suffix texts frame the comparison message and point to the offsets or element
        // count that the user can change instead.
        string first = Strings.Validation.Validation_Calculated + " " + ElementDistanceParameter.Text + " " + Strings.Validation.Validation_Value;
        string second = Strings.Validation.Validation_Change + " " + LeftElementOffsetParameter.Text + ", " + RightElementOffsetParameter.Text + " or " + NOfElementsParameter.Text + " " + Strings.Validation.Validation_ToCorrectThis;

        // The two parameters are compared directly, with equality allowed.
        errorCount += BElementValidator2.Compare(set, ElementDistanceParameter, ElementWidthParameter,BParameterComparisonType.GreaterThanOrEqual, first, null, second, errorMessages);
      }
      return errorCount;
    }

    protected virtual Int32 ValidateOnSupportElementSet<T>(BOnSupportElementSet<T> set, BElementMessages errorMessages,
      IBParameter ElementWidthParameter,
      Double deckLeftOffset, Double deckRightOffset, String elementsInSetName) where T : BOnSupportElement
    {
      // Every input comes from the set itself, except the element width, the deck offsets and the
      // display name, which the caller supplies.
      BCrossSection crossSection = set.CrossSection;
      IBParameter LeftElementOffsetParameter = set.LeftElementOffsetParameter;
      IBParameter RightElementOffsetParameter = set.RightElementOffsetParameter;
      Double supportLeftOffset = set.Support.LeftAlignmentOffset;
      Double supportRightOffset = set.Support.RightAlignmentOffset;
      IBParameter ElementDistanceParameter = set.ElementDistanceParameter;
      IBParameter NOfElementsParameter = set.NumberOfElementsParameter;

      Int32 errorCount = 0;

      //If both left and right spans exist
      if (BEx.Contains(set.Side, BElementSides.Left))
      {
        errorCount += ValidateLeftElementOffsetToAlignment(set, errorMessages, crossSection, 
          ElementWidthParameter, 
          LeftElementOffsetParameter, 
          deckLeftOffset, 
          supportLeftOffset, 
          elementsInSetName);
        errorCount += ValidateRightElementOffsetToCenter(set, errorMessages, crossSection, 
          ElementWidthParameter,
          RightElementOffsetParameter,
          elementsInSetName);
      }
      // With the Right flag the roles are swapped: the inner left edge is measured from the centre
      // and the outer right edge from the alignment.
      if (BEx.Contains(set.Side, BElementSides.Right))
      {
        errorCount += ValidateLeftElementOffsetToCenter(set, errorMessages, crossSection,
          ElementWidthParameter,
          LeftElementOffsetParameter, 
          elementsInSetName);
        errorCount += ValidateRightElementOffsetToAlignment(set, errorMessages, crossSection,
          ElementWidthParameter,
          RightElementOffsetParameter, 
          deckRightOffset, 
          supportRightOffset, 
          elementsInSetName);
      }
      // The three tests are separate ifs, so a side that matches more than one gets each matching
      // pair of checks; when the side is not a single side, both edges are checked against the
      // alignment.
      if (!BEx.IsLeftOrRight(set.Side))
      {
        errorCount += ValidateLeftElementOffsetToAlignment(set, errorMessages, crossSection, 
          ElementWidthParameter,
          LeftElementOffsetParameter, 
          deckLeftOffset, 
          supportLeftOffset, 
          elementsInSetName);
        errorCount += ValidateRightElementOffsetToAlignment(set, errorMessages, crossSection, 
          ElementWidthParameter,
          RightElementOffsetParameter, 
          deckRightOffset, 
          supportRightOffset, 
          elementsInSetName);
      }
      // The element-distance check always runs, whatever the side.
      errorCount += ValidateElementDistanceParameter(set, errorMessages, 
        ElementDistanceParameter, 
        ElementWidthParameter,
        LeftElementOffsetParameter, 
        RightElementOffsetParameter,
        NOfElementsParameter);
      return errorCount;
    }

    protected virtual Int32 ValidateSpannedElementSet<T>(BSpannedElementSet<T> set, BElementMessages errorMessages,
      IBParameter ElementWidthParameter,
      Double deckLeftOffset, Double deckRightOffset, String elementsInSetName) where T : BSpannedElement
    {
      // One running total for both ends, so a single set can report up to twice the errors of one
      // end.
      Int32 errorCount = 0;
      {
        // Front end: its cross section, offset parameters, support offsets and distance parameter
        // are all front-specific.
        BCrossSection crossSection = set.FrontCrossSection;
        IBParameter LeftElementOffsetParameter = set.FrontLeftElementOffsetParameter;
        IBParameter RightElementOffsetParameter = set.FrontRightElementOffsetParameter;
        Double supportLeftOffset = set.FrontSupport.LeftAlignmentOffset;
        Double supportRightOffset = set.FrontSupport.RightAlignmentOffset;
        IBParameter ElementDistanceParameter = set.FrontElementDistanceParameter;
        // The element count parameter is shared by both ends.
        IBParameter NOfElementsParameter = set.NumberOfElementsParameter;

        // Spannedelement set and element can be a mix of left, right and both
        if (set.Side == BElementSide.Left)
        {
          // Left offset is calculated, right offset is defined by the user
          errorCount += ValidateLeftElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, LeftElementOffsetParameter, deckLeftOffset, supportLeftOffset, elementsInSetName);
          errorCount += ValidateRightElementOffsetToCenter(set, errorMessages, crossSection, ElementWidthParameter, RightElementOffsetParameter, elementsInSetName);
        }
        // Right side: the left offset is checked from the centre and the right offset from the
        // alignment.
        if (set.Side == BElementSide.Right)
        {
          // Left offset is defined by the user, right offset is calculated
          errorCount += ValidateLeftElementOffsetToCenter(set, errorMessages, crossSection, ElementWidthParameter, LeftElementOffsetParameter, elementsInSetName);
          errorCount += ValidateRightElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, RightElementOffsetParameter, deckRightOffset, supportRightOffset, elementsInSetName);
        }
        // Both sides: each edge is checked against the alignment. A side value other than these
        // three runs only the distance check.
        if (set.Side == BElementSide.Both)
        {
          // Left offset is calculated, right offset is calculated
          errorCount += ValidateLeftElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, LeftElementOffsetParameter, deckLeftOffset, supportLeftOffset, elementsInSetName);
          errorCount += ValidateRightElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, RightElementOffsetParameter, deckRightOffset, supportRightOffset, elementsInSetName);
        }
        // The front distance parameter is checked against the width.
        errorCount += ValidateElementDistanceParameter(set, errorMessages, ElementDistanceParameter, ElementWidthParameter, LeftElementOffsetParameter, RightElementOffsetParameter, NOfElementsParameter);
      }
      {
        // Back end: the same rules are applied to the back cross section and to the back support's
        // offsets.
        BCrossSection crossSection = set.BackCrossSection;
        IBParameter LeftElementOffsetParameter = set.BackLeftElementOffsetParameter;
        IBParameter RightElementOffsetParameter = set.BackRightElementOffsetParameter;
        Double supportLeftOffset = set.BackSupport.LeftAlignmentOffset;
        Double supportRightOffset = set.BackSupport.RightAlignmentOffset;
        IBParameter ElementDistanceParameter = set.BackElementDistanceParameter;
        // The same element count parameter as the front is used for the back message.
        IBParameter NOfElementsParameter = set.NumberOfElementsParameter;

        // Spannedelement set and element can be a mix of left, right and both
        if (set.Side == BElementSide.Left)
        {
          // Left offset is calculated, right offset is defined by the user
          errorCount += ValidateLeftElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, LeftElementOffsetParameter, deckLeftOffset, supportLeftOffset, elementsInSetName);
          errorCount += ValidateRightElementOffsetToCenter(set, errorMessages, crossSection, ElementWidthParameter, RightElementOffsetParameter, elementsInSetName);
        }
        if (set.Side == BElementSide.Right)
        {
          // Left offset is defined by the user, right offset is calculated
          errorCount += ValidateLeftElementOffsetToCenter(set, errorMessages, crossSection, ElementWidthParameter, LeftElementOffsetParameter, elementsInSetName);
          errorCount += ValidateRightElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, RightElementOffsetParameter, deckRightOffset, supportRightOffset, elementsInSetName);
        }
        if (set.Side == BElementSide.Both)
        {
          // Left offset is calculated, right offset is calculated
          errorCount += ValidateLeftElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, LeftElementOffsetParameter, deckLeftOffset, supportLeftOffset, elementsInSetName);
          errorCount += ValidateRightElementOffsetToAlignment(set, errorMessages, crossSection, ElementWidthParameter, RightElementOffsetParameter, deckRightOffset, supportRightOffset, elementsInSetName);
        }
        // The back distance parameter is checked separately from the front one.
        errorCount += ValidateElementDistanceParameter(set, errorMessages, ElementDistanceParameter, ElementWidthParameter, LeftElementOffsetParameter, RightElementOffsetParameter, NOfElementsParameter);
      }
      return errorCount;
    }

    #region GetElement & GetElementOrDefault

    /// <summary>
    /// Linear search with three modes: side and station, side only, or station only. The first
    /// element in enumeration order that fits wins, and with neither filter given it returns null
    /// without scanning.
    /// </summary>
    protected BElement GetElement(Double? station, BElementSide? side, IEnumerable<BElement> elements, Type elementType)
    {
      if (side.HasValue && station.HasValue)
      {
        BElementSide side_ = side.Value;
        double station_ = station.Value;
        foreach (BElement element in elements)
        {
          // IsAssignableFrom lets subclasses of the requested type match; the station test passes
          // a zero tolerance argument to IsOnStation.
          if ((elementType.IsAssignableFrom(element.GetType()))
            && element.Side == side_
            && element.IsOnStation(station_, 0d))
          {
            return element;
          }
        }
      }
      else
        if (side.HasValue)
        {
          // Side-only mode ignores the station completely.
          BElementSide side_ = side.Value;
          foreach (BElement element in elements)
          {
            if (elementType.IsAssignableFrom(element.GetType()) 
              && element.Side == side_)
            {
              return element;
            }
          }
        }
        else
          if (station.HasValue)
          {
            // Station-only mode ignores the side.
            double station_ = station.Value;
            foreach (BElement element in elements)
            {
              if (elementType.IsAssignableFrom(element.GetType()) 
                && element.IsOnStation(station_, 0d))
              {
                return element;
              }
            }
          }
      // Reached when nothing matched or when both filters were null.
      return null;
    }

    public T GetElementOrDefault<T>(Double? station, BElementSide? side) where T : BElement, IBCreatableElement
    {
      // Searches the flattened element tree, so nested elements can match as well.
      IEnumerable<BElement> elements = null;
      elements = BEx.GetAll(GetElements());
      if (elements != null)
      {
        // The as-cast cannot fail for a match, because GetElement already filtered by typeof(T).
        T element = GetElement(station, side, elements, typeof(T)) as T;
        if (element != null)
        {
          return element;
        }
      }
      return null;
    }

    /// <summary>
    /// Returns the first flattened element of type T that lies on the given cross section at the
    /// side offset, or null.
    /// </summary>
    public T GetElementOrDefault<T>(BCrossSection crossSection, Double sideOffset) where T : BSpannedElement
    {
      foreach (T element in BEx.AsEnumerable<T>(BEx.GetAll(GetElements())))
      {
        if (element.IsOnCrossSection(crossSection, sideOffset))
        {
          return element;
        }
      }
      return null;
    }

    #endregion GetElement & GetElementOrDefault

    #region GetDrawableElements & GetElements

    /// <summary>
    /// Lazy iterator: the flattened tree is walked again on each enumeration, so the result
    /// reflects the elements at that moment.
    /// </summary>
    public virtual IEnumerable<BElement> GetElements(BCrossSection crossSection)
    {
      foreach (BElement element in BEx.GetAll(GetElements()))
      {
        // Keeps only elements whose horizontal extent the cross section crosses.
        if (element.IntersectsHorizontal(crossSection))
        {
          yield return element;
        }
      }
    }

    /// <summary>
    /// Builds the cross section from the road at the given station and skew, then defers to the
    /// overload that takes a cross section.
    /// </summary>
    public virtual IEnumerable<BElement> GetElements(Double station, Double skewAngle)
    {
      BCrossSection crossSection = RoadWrapper.GetCrossSection(station, skewAngle);
      foreach (BElement element in GetElements(crossSection))
      {
        yield return element;
      }
    }

    /// <summary>
    /// The explicit interface version materializes the lazy sequence into a read-only list, a
    /// snapshot that later element changes do not alter.
    /// </summary>
    IList<BElement> IBBridgeAnalytical.GetElements(BCrossSection crossSection)
    {
      IList<BElement> elements = new List<BElement>(GetElements(crossSection)).AsReadOnly();
      return elements;
    }

    /// <summary>
    /// Same snapshot behaviour for the station and skew overload.
    /// </summary>
    IList<BElement> IBBridgeAnalytical.GetElements(double station, double skewAngle)
    {
      IList<BElement> elements = new List<BElement>(GetElements(station, skewAngle)).AsReadOnly();
      return elements;
    }

    /// <summary>
    /// Linear search over the flattened tree; string == is an ordinal comparison, and the first
    /// match is returned.
    /// </summary>
    public BElement GetElementByID(string ID)
    {
      foreach (BElement element in BEx.GetAll(GetElements()))
      {
        if (element.ID == ID)
        {
          return element;
        }
      }
      return null;
    }

    #endregion GetDrawableElements & GetElements

    #region  GetAnalyticalCrossSections

     /// <summary>
     /// Default returns null rather than an empty list, so callers must handle null.
     /// </summary>
     public virtual IList<BCrossSection> GetAnalyticalCrossSections()     
     {
       return null;
     }
    #endregion GetAnalyticalCrossSections

     #region CalculateBridgeOld

     /// <summary>
     /// Positions bearings, pedestals and the support for each top-level support with bearings.
     /// Deck and roadway must both exist at the support's station, because their heights are read
     /// without a check. Three layouts are chosen by the slope categories of deck and support.
     /// </summary>
     public virtual void CalculateBridgeOld()
     {
       foreach (BElement element in GetElements())
       {
         if (element is BSupportWithBearings)
         {
           BSupportWithBearings supportWithBearings = (BSupportWithBearings)element;
           // Heights are read at the station in LandXML units, while element lookups use the plain
           // station.
           Double stationInLandXMLUnits = supportWithBearings.StationInLandXMLUnits;
           Double station = supportWithBearings.Station;
           // The cross section uses the support's own cross-section angle.
           BCrossSection crossSection = RoadWrapper.GetCrossSection(supportWithBearings.Station, supportWithBearings.CrossSectionAngleRad);
           BMassDeck deck = GetElementOrDefault<BMassDeck>(station, null);
           BMassRoadway roadway = GetElementOrDefault<BMassRoadway>(station, null);
           // Vertical distance from the road surface down to the bottom of the superstructure:
           // deck height plus roadway height.
           double bottomOfStructressLandSize = deck.get_Height(stationInLandXMLUnits) + roadway.get_Height(stationInLandXMLUnits);
           // Remembers the first bearing set, whose bearing height later sets the support level in
           // the two-slope layout.
           BBearingSet bearingSet0 = null;
           // Counts bearing sets. It is incremented after the first layout for every set, so it
           // also counts sets to which that layout does not apply.
           int i = 0;
           foreach (BBearingSet bearingSet in supportWithBearings.GetBearings().GetBearingSets())
           {
             if (bearingSet0 == null)
             {
               bearingSet0 = bearingSet;
             }
             // Every bearing set takes the support's station before any positioning.
             bearingSet.Station = station;
             // Layout one: deck and support both have two slopes, and each bearing set lies on one
             // half of the cross section.
             if ((deck.Categories.Contains(BElementCategory.Slope.Super.TwoSlopes)) &&
               (element.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes)))
             {
               BXyz bearingLineStart;
               BXyz bearingLineEnd;
               // The second set, with count 1, runs from the left point to the alignment; every
               // other set runs from the alignment to the right point. Both lines are lowered by
               // the structure depth.
               if (i == 1)
               {
                 bearingLineStart = crossSection.PointLeft - new BXyz(0, 0, bottomOfStructressLandSize);
                 bearingLineEnd = crossSection.AlignmentPoint - new BXyz(0, 0, bottomOfStructressLandSize);
               }
               else
               {
                 bearingLineStart = crossSection.AlignmentPoint - new BXyz(0, 0, bottomOfStructressLandSize);
                 bearingLineEnd = crossSection.PointRight - new BXyz(0, 0, bottomOfStructressLandSize);
               }              
               BXyz bearingLine = bearingLineEnd - bearingLineStart;
               // Unit vector along the lowered bearing line.
               BXyz bearingLineUnit = bearingLine / bearingLine.Length;
               BXyz soffitPointWithOffsetStart;
               BXyz soffitPointWithOffsetEnd;
               if (i == 0)
               {
                 // Dividing by the cosine of the slope angle turns a horizontal offset into a
                 // length along the slope. Example: offset 1.0 on a slope with cosine 0.995 gives
                 // about 1.005 along the line.
                 soffitPointWithOffsetStart = bearingLineStart + bearingLineUnit * bearingSet.LeftmostBearingOffset / System.Math.Cos(crossSection.AngleRight);
                 soffitPointWithOffsetEnd = bearingLineEnd - bearingLineUnit * bearingSet.RightmostBearingOffset / System.Math.Cos(crossSection.AngleRight);
               }
               else
               {
                 soffitPointWithOffsetStart = bearingLineStart + bearingLineUnit * bearingSet.LeftmostBearingOffset / System.Math.Cos(crossSection.AngleLeft);
                 soffitPointWithOffsetEnd = bearingLineEnd - bearingLineUnit * bearingSet.RightmostBearingOffset / System.Math.Cos(crossSection.AngleLeft);
               }
               BXyz soffitLine = soffitPointWithOffsetEnd - soffitPointWithOffsetStart;
               // Splits the span between the offset ends into NBearings - 1 equal steps, so the
               // first and last bearings sit exactly on the ends. Example: ends at 0 and 6 with 4
               // bearings give steps of 2 and positions 0, 2, 4 and 6.
               BXyz soffitLineUnit = soffitLine / (bearingSet.NBearings - 1);
               List<BXyz> soffitLineLocations = new List<BXyz>();
               for (int c = 0; c < bearingSet.NBearings; c++)
               {
                 soffitLineLocations.Add(soffitPointWithOffsetStart + soffitLineUnit * c);
               }
               int j = 0;
               IList<BBearing> bearings = bearingSet.GetBearings();
               Double bearingPedestalHeight;
               // Pedestals are computed first, which returns their height through the out
               // argument.
               bearingSet.CalculateBearingPedestals(out bearingPedestalHeight);
               IList<BBearingPedestal> bearingPedestals = bearingSet.GetBearingPedestals();
               foreach (BBearing bearing in bearings)
               {
                 // Pedestals are indexed in step with bearings, so both lists must have the same
                 // count.
                 bearing.Location = soffitLineLocations[j];
                 // Each pedestal sits directly under its bearing, lowered by that bearing's
                 // height.
                 BXyz bearingPedestalLocation = soffitLineLocations[j] - new BXyz(0, 0, bearing.Height);
                 bearingPedestals[j].Location = bearingPedestalLocation;
                 j++;
               }
               // sides of the support top are perpendicular to the slope
               BXyz supportLocation = new BXyz(crossSection.AlignmentPoint.X, crossSection.AlignmentPoint.Y, crossSection.AlignmentPoint.Z) - new BXyz(0, 0, bottomOfStructressLandSize) - new BXyz(0, 0, bearingSet0.BearingHeight) - new BXyz(0, 0, bearingPedestalHeight);
               // The support is placed at the alignment point, lowered by the structure depth, the
               // first set's bearing height and the pedestal height.
               element.Location = supportLocation;
             }
             i++;
             // Layout two: a two-slope deck on a support with no slope. Bearings follow the deck
             // soffit across both slopes and pedestals take up the height difference.
             if ((deck.Categories.Contains(BElementCategory.Slope.Super.TwoSlopes)) &&
               (element.Categories.Contains(BElementCategory.Slope.Sub.NoSlope)))
             {
               bearingSet.CalculateBearingDistance();
               bearingSet.CalculateBearingPedestals();
               List<BXyz> soffitLineLocations = new List<BXyz>();
               // Only a vertical offset; subtracting it from a cross-section point lowers that
               // point to the soffit.
               BXyz bearingLineStart = new BXyz(0, 0, bottomOfStructressLandSize);
               BXyz bearingLineEndRight = crossSection.PointRight - bearingLineStart;  // Right slope
               BXyz bearingLineEndLeft = crossSection.AlignmentPoint - bearingLineStart;  // Left slope
               BXyz bearingLineEndFurhest = crossSection.PointLeft - bearingLineStart;  // Furthest from alignment
               int k = 0;
               foreach (BBearing bearing in bearingSet.GetBearings())
               {
                 // Bearing Index is 1-based, so subspanNo counts spacings from the first bearing.
                 int subspanNo = bearing.Index - 1;
                 // A bearing whose horizontal position, subspanNo times the spacing plus the left
                 // offset, is below DistanceLeft goes in the first group, laid from the lowered
                 // right point toward the alignment; k keeps the last subspan placed there.
                 if (((subspanNo) * bearingSet.BearingDistance + bearingSet.LeftmostBearingOffset) < crossSection.DistanceLeft)
                 {
                   BXyz bearingLine = bearingLineEndLeft - bearingLineEndRight;
                   BXyz bearingLineUnit = bearingLine / bearingLine.Length;
                   Double deltaL = bearingSet.LeftmostBearingOffset / System.Math.Cos(crossSection.AngleLeft);
                   BXyz soffitPointWithOffsetStart = bearingLineEndRight + bearingLineUnit * (deltaL);
                   BXyz soffitPoint = soffitPointWithOffsetStart + (bearingLineUnit) * (subspanNo) * bearingSet.BearingDistance / System.Math.Cos(crossSection.AngleLeft);
                   soffitLineLocations.Add(soffitPoint);
                   k = subspanNo;
                 }
                 else
                 {
                   // The remaining bearings restart their count after k and are laid from the
                   // lowered left point toward the alignment. Example: spacing 2, left offset 1
                   // and DistanceLeft 4 put bearings 1 and 2 (positions 1 and 3) in the first
                   // group with k = 1, then bearing 3 starts at 0 and bearing 4 at 1.
                   subspanNo = subspanNo - (k + 1);
                   Double cosa = System.Math.Cos(crossSection.AngleRight);
                   BXyz bearingLine = bearingLineEndLeft - bearingLineEndFurhest;
                   BXyz bearingLineUnit = bearingLine / bearingLine.Length;
                   Double deltaR = bearingSet.RightmostBearingOffset / cosa;
                   BXyz soffitPointWithOffsetStart = bearingLineEndFurhest + bearingLineUnit * deltaR;
                   BXyz soffitPoint = soffitPointWithOffsetStart + (bearingLineUnit) * (subspanNo) * bearingSet.BearingDistance / cosa;
                   soffitLineLocations.Add(soffitPoint);
                 }
               }
               // Despite its name, highestPoint ends up holding the smallest Z among the soffit
               // locations.
               Double highestPoint = soffitLineLocations[0].Z;
               int u = 0;
               foreach (BXyz point in soffitLineLocations)
               {
                 if (point.Z < highestPoint)
                   highestPoint = point.Z;
                 u++;
               }
               u = 0;
               IList<BBearing> bearings = bearingSet.GetBearings();
               bearingSet.CalculateBearingPedestals();
               IList<BBearingPedestal> bearingPedestals = bearingSet.GetBearingPedestals();
               // Common pedestal bottom level: the lowest soffit Z less the bearing height and the
               // minimum pedestal height, so the pedestal under the lowest bearing gets exactly
               // the minimum height when its bearing height equals BearingHeight.
               Double pedestalBottom = highestPoint - bearingSet.BearingHeight - bearingSet.BearingPedestalMinHeight;

               foreach (BBearing bearing in bearings)
               {
                 bearing.Location = soffitLineLocations[u];
                 BXyz bearingPedestalLocation = soffitLineLocations[u] - new BXyz(0, 0, bearing.Height);
                 bearingPedestals[u].Location = bearingPedestalLocation;
                 // All four pedestal heights are set to the same value, the distance from the
                 // pedestal location down to the common bottom.
                 Double bearingPedestalUpperHeight = bearingPedestalLocation.Z - pedestalBottom;
                 bearingPedestals[u].H1 = bearingPedestalUpperHeight;
                 bearingPedestals[u].H2 = bearingPedestalUpperHeight;
                 bearingPedestals[u].H3 = bearingPedestalUpperHeight;
                 bearingPedestals[u].H4 = bearingPedestalUpperHeight;
                 u++;
               }
               // The support top is placed at the alignment's plan position and at the common
               // pedestal bottom level.
               BXyz supportLocation = new BXyz(crossSection.AlignmentPoint.X, crossSection.AlignmentPoint.Y, pedestalBottom); // -supportHeight, which has value of 0
               element.Location = supportLocation;
             }
             // Layout three: a one-slope deck on a support with no slope. Bearings are spaced
             // evenly along one straight soffit line from the lowered left point to the lowered
             // right point.
             if ((deck.Categories.Contains(BElementCategory.Slope.Super.OneSlope)) &&
               (element.Categories.Contains(BElementCategory.Slope.Sub.NoSlope)))
             {
               BXyz bearingLineLeft = crossSection.PointLeft - new BXyz(0, 0, bottomOfStructressLandSize);
               BXyz bearingLineRight = crossSection.PointRight - new BXyz(0, 0, bottomOfStructressLandSize);              
               BXyz soffitLine = bearingLineRight - bearingLineLeft;
               BXyz soffitLineUnit = soffitLine / soffitLine.Length;
               // Offsets are converted to lengths along the line with the cosine of the cross
               // section's bottom angle.
               BXyz soffitPointWithOffsetStart = bearingLineLeft + soffitLineUnit * bearingSet.LeftmostBearingOffset / System.Math.Cos(crossSection.AngleBottom);
               BXyz soffitPointWithOffsetEnd = bearingLineRight - soffitLineUnit * bearingSet.RightmostBearingOffset / System.Math.Cos(crossSection.AngleBottom);
               BXyz soffitLinePart = soffitPointWithOffsetEnd - soffitPointWithOffsetStart;
               // Same equal division as layout one: NBearings - 1 steps from the start end to the
               // end end.
               BXyz soffitLinePartUnit = soffitLinePart / (bearingSet.NBearings - 1);
               List<BXyz> soffitLineLocations = new List<BXyz>();
               for (int c = 0; c < bearingSet.NBearings; c++)
               {
                 soffitLineLocations.Add(soffitPointWithOffsetStart + soffitLinePartUnit * c);
               }
               int j;
               // Picks the bearing at the lower end of the line: the first when the left end is
               // not higher than the right, otherwise the last.
               if (bearingLineLeft.Z <= bearingLineRight.Z)
               {
                 j = 0;
               }
               else
               {
                 j = bearingSet.GetBearings().Count - 1;
               }
               double highestPoint = soffitLineLocations[j].Z;
               // A Z level, not a height: the lower-end bearing's soffit Z less the bearing height
               // and the minimum pedestal height. Example: Z 10.0, bearing 0.1 and minimum 0.3
               // give 9.6, so that pedestal (top 9.9) is 0.3 high and one whose top is at 10.3 is
               // 0.7 high.
               double bearingPedestalMinHeight = highestPoint - bearingSet.BearingHeight - bearingSet.BearingPedestalMinHeight;
               int k = 0;
               IList<BBearing> bearings = bearingSet.GetBearings();
               IList<BBearingPedestal> bearingPedestals = bearingSet.GetBearingPedestals();
               foreach (BBearing bearing in bearings)
               {
                 bearing.Location = soffitLineLocations[k];
                 BXyz bearingPedestalLocation = soffitLineLocations[k] - new BXyz(0, 0, bearing.Height);
                 bearingPedestals[k].Location = bearingPedestalLocation;
                 bearingPedestals[k].H1 = (bearingPedestalLocation.Z - bearingPedestalMinHeight);
                 bearingPedestals[k].H2 = (bearingPedestalLocation.Z - bearingPedestalMinHeight);
                 bearingPedestals[k].H3 = (bearingPedestalLocation.Z - bearingPedestalMinHeight);
                 bearingPedestals[k].H4 = (bearingPedestalLocation.Z - bearingPedestalMinHeight);
                 k++;
               }
               // The support sits at the alignment's plan position on that common level.
               BXyz supportLocation = new BXyz(crossSection.AlignmentPoint.X, crossSection.AlignmentPoint.Y, bearingPedestalMinHeight); // -supportHeight, which has value of 0
               element.Location = supportLocation;
             }
           }
         }
       }
     }
     #endregion CalculateBridgeOld

    /// <summary>
    /// Looks a key up in the bridge string resources; an empty or null name gives null, and
    /// ResourceManager.GetString also returns null for a key it does not have.
    /// </summary>
    public virtual String GetVisibleItemText(String itemName)
    {
      String text = null;
      if (!String.IsNullOrEmpty(itemName))
      {
        text = Strings.Bridge.ResourceManager.GetString(itemName);
      }
      return text;
    }

    #region GetText
    /// <summary>
    /// The key is "BParameterName_" followed by the parameter's bridge name; with no bridge name
    /// there is no text.
    /// </summary>
    public virtual String GetParameterText(IBParameter parameter)
    {
      if (!String.IsNullOrEmpty(parameter.BridgeName))
      {
        return GetVisibleItemText("BParameterName_" + parameter.BridgeName);
      }
      return null;
    }

    /// <summary>
    /// Same scheme with the "BParameterGroupName_" prefix and the group name.
    /// </summary>
    public virtual String GetParameterGroupText(IBParameter parameter)
    {
      if (!String.IsNullOrEmpty(parameter.GroupName))
      {
        return GetVisibleItemText("BParameterGroupName_" + parameter.GroupName);
      }
      return null;
    }

    /// <summary>
    /// Concatenating the enum uses its member name, so the key is "BElementSide_" followed by that
    /// name.
    /// </summary>
    public virtual String GetText(BElementSide elementSide)
    {
      String text = null;
      text = GetVisibleItemText("BElementSide_" + elementSide);
      return text;
    }

    /// <summary>
    /// Joins the texts of every defined flag member whose bits overlap the argument, separated by
    /// spaces. A member with value zero never matches, and a member without resource text adds only
    /// a space.
    /// </summary>
    public virtual String GetText(BElementSides elementSides)
    {
      String text = null;
      foreach (BElementSides e in Enum.GetValues(typeof(BElementSides)))
      {
        if ((elementSides & e) != 0)
        {
          // Each piece is prefixed with a space, so the result begins with one space. Example:
          // Left and Right give " left text right text".
          text = text + " " + GetText(BEx.Compact(e, e));
        }
      }
      if (!String.IsNullOrEmpty(text))
      {
        // Drops that single leading space; with no matching member the text stays null.
        text = text.Substring(1);
      }
      return text;
    }
    #endregion GetText

    public virtual BElementMessages ElementMessages
    {
      get
      {
        // Created on first use with this bridge as owner, then reused by all validation runs.
        if (_elementMessages == null)
        {
          _elementMessages = new BElementMessages(this);
        }
        return _elementMessages;
      }
    }

    public virtual BRoadWrapper RoadWrapper
    {
      get
      {
        // Created once with the extension's road at first access; later reads return the same
        // wrapper.
        if (_roadWrapper == null)
        {
          _roadWrapper = new BRoadWrapper(this, this.Extension.Road);
        }
        return _roadWrapper;
      }
    }

    /// <summary>
    /// Support order is: first abutment, then the piers in collection order, then second abutment.
    /// Missing interfaces or abutments are skipped, so a bridge with only piers still gets a list.
    /// </summary>
    public virtual ReadOnlyCollection<BSupport> GetSupports()
    {
      List<BSupport> supportList = new List<BSupport>();
      if ((WithAbutments != null) && (WithAbutments.Abutments.Count > 0))
      {
        supportList.Add(WithAbutments.Abutments[0]);
      }
      if (WithPiers != null) 
      {
        foreach (BPier pier in WithPiers.Piers)
        {
          supportList.Add(pier);
        }
      }
      if ((WithAbutments != null) && (WithAbutments.Abutments.Count > 1))
      {
        supportList.Add(WithAbutments.Abutments[1]);
      }
      return supportList.AsReadOnly();
    }

    /// <summary>
    /// Gets stations data source.
    /// </summary>
    /// <value>
    /// Stations in data source.
    /// </value>
    public virtual List<Double> GetStationsDataSource()
    {
      // Stations follow GetSupports order, one entry per support.
      ReadOnlyCollection<BSupport> supports = GetSupports();
      List<Double> stationsDataSource = new List<Double>(supports.Count);
      for (Int32 i= 0; i < supports.Count; i++)
      {
        stationsDataSource.Add(supports[i].Station);
      }
      return stationsDataSource;
    }

    /// <summary>
    /// Gets sides data source.
    /// </summary>
    /// <value>
    /// Sides in data source.
    /// </value>
    public virtual List<string> GetSidesDataSource()
    {      
      // A fixed list of three localized side names in the order left, centre, right.
      List<string> sidesDataSource = new List<string>(3);
      sidesDataSource.Add(Strings.Bridge.BElementSide_Left);
      sidesDataSource.Add(Strings.Bridge.BElementSide_Center);
      sidesDataSource.Add(Strings.Bridge.BElementSide_Right);
      return sidesDataSource;
    }

    #region GetElementCategory & ElementCategories

    /// <summary>
    /// Linear search by Id over ElementCategories; the first match wins and an unknown Id gives
    /// null.
    /// </summary>
    public virtual BElementCategory GetElementCategory(String elementCategoryId)
    {
      foreach (BElementCategory elementCategory in ElementCategories)
      {
        if (elementCategory.Id == elementCategoryId)
        {
          return elementCategory;
        }
      }
      return null;
    }

    public virtual BCollection<BElementCategory> NewElementCategories()
    {
      // Local helper that appends all values of one category type to the shared collection; the
      // order of the calls below is the order of the result.
      Action<IBElementCategoryType> f;
      BCollection<BElementCategory> elementCategories = new BCollection<BElementCategory>();
      f = delegate(IBElementCategoryType type) {
        foreach (BElementCategory elementCategory in type.Values)
        {
          elementCategories.Add(elementCategory);
        }
        return;
      };
      // Category types are added one after another, so if two of them share an Id,
      // GetElementCategory finds the one from the earlier type.
      f(new BElementCategory.Abutment.BearingWallCrossSectionSlope());
      f(new BElementCategory.Abutment.Type());
      f(new BElementCategory.BearingPedestal.Width());
      f(new BElementCategory.BElement.Type());
      f(new BElementCategory.Pier.CapCrossSectionSlope());
      f(new BElementCategory.Slope.Sub());
      f(new BElementCategory.Slope.Super());
      f(new BElementCategory.Barrier.Type());
      f(new BElementCategory.Deck.Type());
      f(new BElementCategory.Roadway.Type());
      f(new BElementCategory.Girder.Type());
      f(new BElementCategory.Girder.SymmetryType());
      f(new BElementCategory.SpannedElement.Type());
      f(new BElementCategory.Haunch.Type());
      return elementCategories;
    }

    public virtual BReadOnlyCollection<BElementCategory> ElementCategories
    {
      get
      {
        if (_elementCategories == null)
        {
          // Built once and wrapped read-only; later reads return the cached collection.
          _elementCategories = NewElementCategories().AsReadOnly();
        }
        return _elementCategories;
      }
    }

    #endregion GetElementCategory & ElementCategories

    /// <summary>
    /// Subclass image for an element's category combination; may be null.
    /// </summary>
    public abstract Image GetElementCategoriesImage(BElement element);

    /// <summary>
    /// Lazy sequence: the subclass image comes first if it is not null, then images from each type
    /// test that matches the element.
    /// </summary>
    public virtual System.Collections.Generic.IEnumerable<Image> GetCustomizableElementImages(BElement element) {
      Image image = this.GetElementCategoriesImage(element);
      if (image != null) {
        yield return image;
      }
      // Abutments yield an image only when both a slope category and a wing category match; other
      // combinations add nothing.
      if (element is BAbutment) {
        // Abutment
        if (element.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes)) {
          // Slopes
          if (element.Categories.Contains(BElementCategory.Abutment.Type.WithWings)) {
            // Wings
            yield return CustomizableElementImages.AbutmentTwoSlopesWithWings();
          }
          else if (element.Categories.Contains(BElementCategory.Abutment.Type.NoWings)) {
            // No Wings
            yield return CustomizableElementImages.AbutmentTwoSlopesNoWings();
          }
        }
        else if (element.Categories.Contains(BElementCategory.Slope.Sub.NoSlope)) {
          // No slopes
          if (element.Categories.Contains(BElementCategory.Abutment.Type.WithWings)) {
            // Wings
            yield return CustomizableElementImages.AbutmentNoSlopeWithWings();
          }
          else if (element.Categories.Contains(BElementCategory.Abutment.Type.NoWings)) {
            // No Wings
            yield return CustomizableElementImages.AbutmentNoSlopeNoWings();
          }
        }
      }
      // Piers yield one image for either no-slope or two-slope, and nothing otherwise.
      if (element is BPier) {
        // Pier
        if (element.Categories.Contains(BElementCategory.Slope.Sub.NoSlope)) {
          // No slopes
          yield return CustomizableElementImages.PierNoSlope();
        }
        else if (element.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes)) {
          // Slopes
          yield return CustomizableElementImages.PierTwoSlopes();
        }
      }
      // Barriers always yield exactly one image, sloped or not.
      if (element is BMassBarrier) {
        // Barrier
        if (element.Categories.Contains(BElementCategory.Barrier.Type.Sloped)) {
          yield return CustomizableElementImages.BarrierSloped();
        }
        else
        {
          yield return CustomizableElementImages.BarrierNotSloped();
        }        
      }
      // Decks with haunches add a further image.
      if (element is BDeckWithHaunches) {
        // Sloped deck with two slopes
        yield return CustomizableElementImages.DeckWithHaunches();
      }
    }

    /// <summary>
    /// Creatable elements from the flattened tree, with both kinds of bearing pedestal and haunches
    /// removed.
    /// </summary>
    public virtual IEnumerable<BElement> GetCustomizableElements()
    {
      foreach (BElement element in BEx.GetCreatable(BEx.GetAll(GetElements())))
      {
        // Do not return bearing pedestals and haunches:
        if ((element is BBearingPedestal) || (element is BBearingPedestal2) || (element is BHaunch))
          continue;
        yield return element;
      }
    }

    /// <summary>
    /// Effective start station: the override if set, otherwise the road's start. The road is
    /// queried on every read, even when an override exists.
    /// </summary>
    public virtual Double RoadStartStation
    {
        get
        {
            Double roadStartStation = RoadWrapper.GetRoadStartStation();
            if (_roadStartStation.HasValue) {
                roadStartStation = _roadStartStation.Value;
            }
            return roadStartStation;
        }
    }

    /// <summary>
    /// Effective end station, chosen the same way as the start.
    /// </summary>
    public virtual Double RoadEndStation
    {
        get
        {
            Double roadEndStation = RoadWrapper.GetRoadEndStation();
            if (_roadEndStation.HasValue){
                roadEndStation = _roadEndStation.Value;
            }
            return roadEndStation;
        }
    }

    /// <summary>
    /// Clears messages, then runs the counting overload; only when it finds no errors are both
    /// overrides dropped, so the bridge follows the road from then on.
    /// </summary>
    public virtual Boolean ValidateRoadStations()
    {
      Boolean valid = true;
      this.ElementMessages.Clear();
      if (ValidateRoadStations(this.ElementMessages) > 0)
      {
        valid = false;
      }
      else {
        _roadStartStation = null;
        _roadEndStation = null;
      }
      return valid;
    }

    /// <summary>
    /// Reports how the effective stations differ from the road's current ones, using exact
    /// comparisons with no station precision. Example: override start 10 with road start 15 gives
    /// 10 &lt; 15 and the moved-forward message.
    /// </summary>
    public virtual Int32 ValidateRoadStations(BElementMessages elementMessages)
    {
      Int32 errorCount = 0;
      Double roadStartStation = RoadWrapper.GetRoadStartStation();
      Double roadEndStation = RoadWrapper.GetRoadEndStation();
      if (RoadStartStation < roadStartStation)
      {
        elementMessages.Add(RoadWrapper, String.Format(RM.RoadStartStationMovedForward, this.Extension.UnitsBridge.FormatStation(RoadStartStation), this.Extension.UnitsBridge.FormatStation(roadStartStation)));
        errorCount++;
      }
      else if (RoadStartStation > roadStartStation)
      {
        elementMessages.Add(RoadWrapper, String.Format(RM.RoadStartStationMovedBackward, this.Extension.UnitsBridge.FormatStation(RoadStartStation), this.Extension.UnitsBridge.FormatStation(roadStartStation)));
        errorCount++;
      }
      // The end is tested in both directions in the same way, each with its own message.
      if (RoadEndStation > roadEndStation)
      {
        elementMessages.Add(RoadWrapper, String.Format(RM.RoadEndStationMovedBackward, this.Extension.UnitsBridge.FormatStation(RoadEndStation), this.Extension.UnitsBridge.FormatStation(roadEndStation)));
        errorCount++;
      }
      else if (RoadEndStation < roadEndStation)
      {
        elementMessages.Add(RoadWrapper, String.Format(RM.RoadEndStationMovedForward, this.Extension.UnitsBridge.FormatStation(RoadEndStation), this.Extension.UnitsBridge.FormatStation(roadEndStation)));
        errorCount++;
      }

      // Abutments and piers are checked only when the bridge implements the matching interface.
      IBridgeWithAbutments BridgeWithAbutments = (this as IBridgeWithAbutments);
      if (BridgeWithAbutments != null) {
        foreach (BAbutment abutment in BridgeWithAbutments.Abutments) {
          // Each abutment outside the road's current range adds one message and one error; a
          // station exactly on a bound passes.
          if (abutment.Station < roadStartStation)
          {
            elementMessages.Add(abutment, String.Format(RM.ElementStationLiesAheadTheStartStation, 
              this.Extension.UnitsBridge.FormatStation(abutment.Station), 
              this.Extension.UnitsBridge.FormatStation(roadStartStation)));
            errorCount++;
          }
          else if (abutment.Station > roadEndStation)
          {
            elementMessages.Add(abutment, String.Format(RM.ElementStationLiesBehindTheEndStation,
              this.Extension.UnitsBridge.FormatStation(abutment.Station), 
              this.Extension.UnitsBridge.FormatStation(roadEndStation)));
            errorCount++;
          }
        }
      }
      IBridgeWithPiers BridgeWithPiers = (this as IBridgeWithPiers);
      if (BridgeWithPiers != null)
      {
        // Piers follow the same in-range rule as abutments.
        foreach (BPier pier in BridgeWithPiers.Piers)
        {
          if (pier.Station < roadStartStation)
          {
            elementMessages.Add(pier,String.Format(RM.ElementStationLiesAheadTheStartStation, this.Extension.UnitsBridge.FormatStation(pier.Station), this.Extension.UnitsBridge.FormatStation(roadStartStation)));
            errorCount++;
          }
          else if (pier.Station > roadEndStation)
          {
            elementMessages.Add(pier, String.Format(RM.ElementStationLiesBehindTheEndStation, this.Extension.UnitsBridge.FormatStation(pier.Station), this.Extension.UnitsBridge.FormatStation(roadEndStation)));
            errorCount++;
          }
        }
      }
      return errorCount;
    }

    /// <summary>
    /// Rescales every abutment and pier station linearly from the bridge's effective station range
    /// onto the road's current range.
    /// </summary>
    public virtual void AdjustProportionally()
    {
      Double roadStartStation = RoadWrapper.GetRoadStartStation();
      Double roadEndStation = RoadWrapper.GetRoadEndStation();
      Double roadSpan = roadEndStation - roadStartStation;
      // Captured before any station changes, so every support is mapped with the same old range.
      Double bridgeStartStation = RoadStartStation;
      Double bridgeEndStation = RoadEndStation;
      Double bridgeSpan = bridgeEndStation - bridgeStartStation;
      // Runs only when either end differs from the road beyond station precision; otherwise
      // nothing changes.
      if (!BComparer.Equals(RoadStartStation, roadStartStation, this.Extension.UnitsBridge.PrecisionStation)
        || !BComparer.Equals(RoadEndStation, roadEndStation, this.Extension.UnitsBridge.PrecisionStation))
      {
        IBridgeWithAbutments BridgeWithAbutments = (this as IBridgeWithAbutments);
        if (BridgeWithAbutments != null) {
          foreach (BAbutment abutment in BridgeWithAbutments.Abutments) {
            // New station equals road start plus the relative position times roadSpan over
            // bridgeSpan. Example: bridge 100 to 200 and road 120 to 260 map a support at 150 to
            // 120 + 50 × 140 / 100 = 190.
            Double newStation = roadStartStation + (abutment.Station - bridgeStartStation) * roadSpan / bridgeSpan;
            abutment.Station = newStation;
          }
        }
        IBridgeWithPiers BridgeWithPiers = (this as IBridgeWithPiers);
        if (BridgeWithPiers != null)
        {
          foreach (BPier pier in BridgeWithPiers.Piers)
          {
            // Piers are mapped with the same formula.
            Double newStation = roadStartStation + (pier.Station - bridgeStartStation) * roadSpan / bridgeSpan;
            pier.Station = newStation;
          }
        }
        // Both overrides are dropped, so the effective stations now equal the road's.
        _roadEndStation = null;
        _roadStartStation = null;
      }
    }

    #region BridgeProduct
    public virtual BBridgeProduct BridgeProduct
    {
      get
      {
        // Created once through NewBridgeProduct and cached.
        if (_bridgeProduct == null)
        {
          _bridgeProduct = NewBridgeProduct();
        }
        return _bridgeProduct;
      }
    }
    
    /// <summary>
    /// Factory hook; subclasses override it to supply their own product object.
    /// </summary>
    protected virtual BBridgeProduct NewBridgeProduct()
    {
      BBridgeProduct bridgeProduct = new BBridgeProduct(this);
      return bridgeProduct;
    }
    #endregion BridgeProduct

    #region WithX

    /// <summary>
    /// These accessors return null when the subclass does not implement the interface, so callers
    /// test for null as GetSupports does.
    /// </summary>
    public virtual IBridgeWithAbutments WithAbutments
    {
      get
      {
        return (this as IBridgeWithAbutments);
      }
    }

    public virtual IBridgeWithBarriers WithBarriers
    {
      get
      {
        return (this as IBridgeWithBarriers);
      }
    }

    public virtual IBridgeWithDecks WithDecks
    {
      get
      {
        return (this as IBridgeWithDecks);
      }
    }

    public virtual IBridgeWithPiers WithPiers
    {
      get
      {
        return (this as IBridgeWithPiers);
      }
    }

    public virtual IBridgeWithRoadways WithRoadways
    {
      get
      {
        return (this as IBridgeWithRoadways);
      }
    }

    public virtual IBridgeWithHaunches WithHaunches
    {
      get
      {
        return (this as IBridgeWithHaunches);
      }
    }

    public virtual IBridgeWithGirders WithGirders
    {
      get
      {
        return (this as IBridgeWithGirders);
      }
    }

    #endregion WithX

    #region PresetName & NewNameCore
    /// <summary>
    /// Sets Name from NewNameCore, which is null when there is no road.
    /// </summary>
    public void PresetName()
    {
      this.Name = NewNameCore();
    }

    /// <summary>
    /// Builds the default name from the road's object name (followed by a space, or empty), the
    /// bridge type name, the road name and the formatted road start and end stations.
    /// </summary>
    protected virtual String NewNameCore()
    {
      String name = null;
      // Without road data the name stays null.
      if ((this.Extension.Data.Road != null) && (this.RoadWrapper != null))
      {
        String roadPartName = ((String.IsNullOrEmpty(this.Extension.Data.Road.ObjectName)) ? String.Empty : this.Extension.Data.Road.ObjectName + " ");
        name = String.Format(Strings.Formats.BBridge_Name, roadPartName, this.BridgeTypeName, this.Extension.Data.Road.Name, this.Extension.UnitsBridge.FormatStation(RoadWrapper.GetRoadStartStation()), this.Extension.UnitsBridge.FormatStation(RoadWrapper.GetRoadEndStation()));
      }
      return name;
    }
    #endregion PresetName & NewNameCore
    #region RevitIds
    /// <summary>
    /// REST API calculator API returns just ids of Revit elements. Those ids are copied here
    /// so that the bridge element dialogs can manage again the visibility of Revit elements
    /// (although the element hiding itself occurs in API).
    /// </summary>
    protected virtual List<Int32> RevitIdsCore
    {
      // Created empty on demand, so GetObjectData and RefreshRevitIds always have a list to use.
      get
      {
        if (_revitIds == null)
        {
          _revitIds = new List<Int32>();
        }
        return _revitIds;
      }
    }

    /// <summary>
    /// The read-only view is cached over the backing list, and changes to that list show through
    /// it.
    /// </summary>
    public virtual ReadOnlyCollection<Int32> RevitIds
    {
      get
      {
        if (_readOnlyRevitIds == null)
        {
          _readOnlyRevitIds = RevitIdsCore.AsReadOnly();
        }
        return _readOnlyRevitIds;
      }
    }

    /// <summary>
    /// Rebuilds the list from scratch from the elements that BEx.GetRevit selects in the flattened
    /// tree; repeated ids are kept.
    /// </summary>
    public virtual void RefreshRevitIds()
    {
      // Clearing first drops ids added earlier by AddUnusedRevitIds.
      this.RevitIdsCore.Clear();
      foreach (BElement element in BEx.GetRevit(BEx.GetAll(this.GetElements())))
      {
        this.RevitIdsCore.Add(element.RevitId);
      }
    }
    #endregion RevitIds

    #region NotifyParameterValueChanged
    /// <summary>
    /// Flag set by the second constructor or by this setter; this class only stores it.
    /// </summary>
    public virtual Boolean NotifyParameterValueChanged
    {
      get
      {
        return _notifyParameterValueChanged;
      }
      set
      {
        _notifyParameterValueChanged = value;
      }
    }
    #endregion NotifyParameterValueChanged

    #region Draw
    /// <summary>
    /// Draws every drawable element in the flattened tree, with a brush and a pen chosen by its
    /// type.
    /// </summary>
    public virtual void Draw(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight)
    {
      
      foreach (BElement element in BEx.GetDrawable(BEx.GetAll(this.GetElements())))
      {
        Brush brushCore = this.GetBrushCore(element);
        Pen penCore = this.GetPenCore(element);
        element.Draw(graphics, size, topLeft, bottomRight, brushCore, penCore);
      }
    }

    /// <summary>
    /// The first matching type test wins, so a type derived from two tested types takes the earlier
    /// colour. Each fill has alpha 40 of 255, so overlapping elements stay visible.
    /// </summary>
    protected virtual Brush GetBrushCore(BElement element)
    {
      if (element is BAbutment)
      {
        // A new brush is built on each call.
        SolidBrush AbutmentBrush = new SolidBrush(Color.FromArgb(40, 200, 0, 0));
        return AbutmentBrush;
      }
      if (element is BPier)
      {
        SolidBrush PierBrush = new SolidBrush(Color.FromArgb(40, 0, 200, 0));
        return PierBrush;
      }
      if (element is BBearing)
      {
        SolidBrush BearingBrush = new SolidBrush(Color.FromArgb(40, 0, 0, 200));
        return BearingBrush;
      }
      if (element is BBearingPedestal)
      {
        SolidBrush BearingPedestBrush = new SolidBrush(Color.FromArgb(40, 0, 200, 200));
        return BearingPedestBrush;
      }
      if (element is BMassBarrier)
      {
        SolidBrush BarrierBrush = new SolidBrush(Color.FromArgb(40, 200, 200, 0));
        return BarrierBrush;
      }
      if (element is BMassDeck)
      {
        SolidBrush DeckBrush = new SolidBrush(Color.FromArgb(40, 150, 100, 100));
        return DeckBrush;
      }
      if (element is BMassRoadway)
      {
        SolidBrush DeckBrush = new SolidBrush(Color.FromArgb(40, 180, 40, 150));
        return DeckBrush;
      }
      // Elements of any other type get no fill.
      return Brushes.Transparent;
    }

    /// <summary>
    /// Outline pens follow the same type order as the brushes, with shared system pens.
    /// </summary>
    protected virtual Pen GetPenCore(BElement element)
    {
      if (element is BAbutment)
      {
        return Pens.DarkRed;
      }
      if (element is BPier)
      {
        return Pens.DarkBlue;
      }
      if (element is BBearing)
      {
        return Pens.DarkCyan;
      }
      if (element is BBearingPedestal)
      {
        return Pens.DarkMagenta;
      }
      if (element is BMassBarrier)
      {
        return Pens.DarkGoldenrod;
      }
      if (element is BMassDeck)
      {
        return Pens.DarkGreen;
      }
      if (element is BMassRoadway)
      {
        return Pens.Purple;
      }
      // Elements of any other type get no outline.
      return Pens.Transparent;
    }

    /// <summary>
    /// Looks the raw parameter name up in the bridge resources, with no prefix, and returns null
    /// for an empty name or a missing key.
    /// </summary>
    protected virtual string GetSymbolForParameter(String bridgeParameterName)
    {
      String type = null;
      if (!String.IsNullOrEmpty(bridgeParameterName))
      {
        type = Strings.Bridge.ResourceManager.GetString(bridgeParameterName);
      }
      return type;
    }

    #endregion Draw
     #region Anlytical functions
    /// <summary>
    /// Base slope angle on the left of the cross section; for a deck under a roadway at this
    /// station the bottom angle is subtracted.
    /// </summary>
    public virtual double GetLeftAngle(BElement element, double station, double skewAngle, double sideOffset)
    {
      BCrossSection crossSection = RoadWrapper.GetCrossSection(station, skewAngle);
      double angle = crossSection.AngleLeft;
      if ((element is BMassDeck) && (WithRoadways != null))
      {
        BElements<BMassRoadway> roadways = WithRoadways.Roadways;
        if (roadways != null)
        {
          BMassRoadway roadway = roadways.GetAtStation(station, skewAngle);
          if (roadway != null)
          {
            angle -= crossSection.AngleBottom;
          }
        }
      }

      return angle;
    }

    /// <summary>
    /// Right-side counterpart: for a deck under a roadway the bottom angle is added.
    /// </summary>
    public virtual double GetRightAngle(BElement element, double station, double skewAngle, double sideOffset)
    {
      BCrossSection crossSection = RoadWrapper.GetCrossSection(station, skewAngle);
      double angle = crossSection.AngleRight;
      if ((element is BMassDeck) && (WithRoadways != null))
      {
        BElements<BMassRoadway> roadways = WithRoadways.Roadways;
        if (roadways != null)
        {
          BMassRoadway roadway = roadways.GetAtStation(station, skewAngle);
          if (roadway != null)
          {
            angle += crossSection.AngleBottom;
          }
        }
      }
      return angle;
    }

    /// <summary>
    /// Zero unless the element is a deck with a roadway at the station, in which case it is the
    /// cross section's bottom angle.
    /// </summary>
    public virtual double GetRotationAngle(BElement element, double station, double skewAngle, double sideOffset)
    {
      BCrossSection crossSection = RoadWrapper.GetCrossSection(station, skewAngle);
      double angle = 0;
      if ((element is BMassDeck) && (WithRoadways != null))
      {
        BElements<BMassRoadway> roadways = WithRoadways.Roadways;
        if (roadways != null)
        {
          BMassRoadway roadway = roadways.GetAtStation(station, skewAngle);
          if (roadway != null)
          {
            angle = crossSection.AngleBottom;
          }
        }
      }
      return angle;
    }

    /// <summary>
    /// Default top offset is zero for every element and station.
    /// </summary>
    public virtual double GetDefaultTopOffset(BElement element, double station)
    {
      return 0.0;
    }

    /// <summary>
    /// Offsets stack downward: a deck is lowered by the roadway's maximum height, a haunch by the
    /// deck's offset plus the deck height, and a girder by its haunch's offset plus the haunch
    /// height. Example: roadway 0.1, deck 0.25 and haunch 0.05 give deck -0.1, haunch -0.35 and
    /// girder -0.4.
    /// </summary>
    public virtual double GetTopOffset(BElement element, BCrossSection crossSection, double sideOffset)
    {
      double offset = 0;
      if ((element is BMassDeck) && (WithRoadways != null))
      {
        BElements<BMassRoadway> roadways = WithRoadways.Roadways;
        if (roadways != null)
        {
          BMassRoadway roadway = roadways.GetAtStation(crossSection.Station, crossSection.SkewAngle);
          if (roadway != null)
          {
            offset += -roadway.GetHeightMax(crossSection.Station);
          }
        }
      }

      if ((element is BGirder) && (WithHaunches != null))
      {
        BElements<BHaunchSet> haunchsets = WithHaunches.HaunchSets;
        if (haunchsets != null)
        {
          // Every haunch is scanned, and each one on the cross section overwrites the offset, so
          // the last matching haunch decides.
          foreach (BHaunchSet haunchset in haunchsets)
          {
            foreach (BHaunch haunch in haunchset.Elements)
            {
              if (haunch.IsOnCrossSection(crossSection, sideOffset))
              {
                // Recursion: the haunch's own offset in turn reaches the deck, and the deck
                // reaches the roadway.
                offset = GetTopOffset(haunch, crossSection, sideOffset);
                offset += -haunch.GetHeight(crossSection);
              }
            }
          }
        }
      }
      if ((element is BHaunch) && (WithDecks != null))
      {
        BElements<BMassDeck> decks = WithDecks.Decks;
        if (decks != null)
        {
          BMassDeck deck = decks.GetAtStation(crossSection.Station, crossSection.SkewAngle);
          if (deck != null)
          {
            // Replaces rather than adds to the offset, so the deck's full stacked offset is used.
            offset = GetTopOffset(deck, crossSection, sideOffset);
            offset += -deck.GetHeight(crossSection.Station);
          }
        }
      }

      return offset;
    }
    
    /// <summary>
    /// Builds the cross section from station and skew, then uses the cross-section overload.
    /// </summary>
    public virtual double GetTopOffset(BElement element, double station, double skewAngle, double sideOffset)
    {
      BCrossSection crossSection = RoadWrapper.GetCrossSection(station, skewAngle);
      double offset = GetTopOffset(element, crossSection, sideOffset);
      return offset;
    }

    /// <summary>
    /// Side offset defaults to zero.
    /// </summary>
    public virtual double GetTopOffset(BElement element, double station, double skewAngle)
    {
      double offset = GetTopOffset(element, station, skewAngle, 0.0);
      return offset;
    }

    /// <summary>
    /// Skew and side offset both default to zero.
    /// </summary>
    public virtual double GetTopOffset(BElement element, double station)
    {
      double offset = GetTopOffset(element, station, 0.0,0.0);
      return offset;
    }

    /// <summary>
    /// Default vertical offset is always zero; subclasses may override it.
    /// </summary>
    public virtual Double GetTopOffsetVertical(BElement element, Double station, Double skewAngle, Double sideOffset)
    {
      double offset = 0.0;
      return offset;
    }

    /// <summary>
    /// Calls the full overload with zero skew and side offset.
    /// </summary>
    public virtual double GetTopOffsetVertical(BElement element, double station)
    {
      double offset = GetTopOffsetVertical(element, station, 0.0, 0.0);
      return offset;
    }
    #endregion
    #region Properties

    public virtual Boolean IsImperial
    {
        get
        {
            // Value fixed at construction or load.
            return _isImperial;
        }
    }

    /// <summary>
    /// Station span defined by each concrete bridge type.
    /// </summary>
    public abstract Double StartStation
    {
        get;
    }

    public abstract Double EndStation
    {
        get;
    }

    /// <summary>
    /// Used in NewNameCore to build the default name.
    /// </summary>
    public abstract String BridgeTypeName
    {
        get;
    }

    public virtual String Name
    {
        get
        {
            return _name;
        }
        set
        {
            _name = value;
        }
    }

    public virtual String Id
    {
      get
      {
        return _id;
      }
    }

    public virtual String BridgeExtensionDescription
    {
      get
      {
        return _bridgeExtensionDescription;
      }
    }

    /// <summary>
    /// Element groups registered through Add&lt;T&gt;; subclasses may supply their own list.
    /// </summary>
    protected virtual List<IBElements> ElementsCore
    {
      get
      {
        return this._elements;
      }
    }

    /// <summary>
    /// A group already in the list is ignored, so its ListChanged handler is attached only once.
    /// </summary>
    protected virtual void Add<T>(BElements<T> elements) where T : BElement
    {
      if (!ElementsCore.Contains(elements))
      {
        ElementsCore.Add(elements);
        elements.ListChanged += this.OnElementsListChangedCore;
      }
    }

    /// <summary>
    /// The default handler takes no action for any change type; subclasses override it to react to
    /// changes in registered groups.
    /// </summary>
    protected virtual void OnElementsListChangedCore(Object sender, ListChangedEventArgs e)
    {
      switch (e.ListChangedType)
      {
         default:
          {
            break;
          }
      }
    }

    #endregion Properties
    #region AddUnusedRevitIds

    /// <summary>
    /// Appends the given ids without removing duplicates; the next RefreshRevitIds clears them, and
    /// a null argument makes AddRange throw.
    /// </summary>
    public virtual void AddUnusedRevitIds(IEnumerable<Int32> revitIds)
    {
      this.RevitIdsCore.AddRange(revitIds);
    }
    #endregion AddUnusedRevitIds
  }
}
