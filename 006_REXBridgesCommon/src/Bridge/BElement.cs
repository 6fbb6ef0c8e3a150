/*
 * Base class for bridge elements that keeps their identity, categories, parameters, location and
 * host sides together and reports every change through events. Both constructors run the
 * OnCreating and OnCreated hooks while Initializing is true; the stream constructor restores
 * categories before it applies the stored parameter values. Parameters are gathered lazily from
 * GetParameters and cached until ClearParameters, and every change of the category list clears
 * that cache. An element linked to a first element subscribes to the first element's
 * BrinoZaDataChanged event. While its mechanism is enabled and CopyFromFirst is set, it copies
 * that element's parameter values, categories and family names.
 */
namespace REX.Bridges.Common.Bridge
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using System.Runtime.Serialization;
    using System.Text;
    using Autodesk.REX.Common;
    using REX.Bridges.Common.Bridge.Analytical;
    using REX.Bridges.Common.Bridge.Civil;
    using REX.Bridges.Common.Bridge.ElementCategory;
    using REX.Bridges.Common.Bridge.Interfaces;
    using REX.Bridges.Common.Bridge.Revit;
    using REX.Bridges.Common.Bridge.Validation;
    using REX.Bridges.Common.Collections;
    using REX.Bridges.Common.Extension;
    using REX.Bridges.Common.Geometry;
    using REX.Bridges.Common.Utilities;
    using PropertyNames = REX.Bridges.Common.BPropertyName.Bridge.BElement;

    /// <summary>
    /// Base of every bridge element: identity, categories, parameters, location on the road, the
    /// host interfaces (Revit, Civil 3D), the analytical model, drawing and the "first element"
    /// mechanism that lets an element follow the data of another one.
    /// </summary>
    [Serializable]
    public abstract class BElement : BExtensionChildObject, ISerializable, IDeserializationCallback, INotifyPropertyChanged, IBElementWithFirst, IBElementAnalytical
    {
        #region Fields

        /// <summary>
        /// A new GUID string for each element built in code; the stream constructor reads it back,
        /// so an element keeps its ID across a save and load.
        /// </summary>
        private string _ID;
        private string _FamilyName;
        private string _FamilyTypeName;
        /// <summary>
        /// Name is derived from this zero-based index, so changing it also changes Name.
        /// </summary>
        private int _Index;
        /// <summary>
        /// Stored and serialized only; setting it raises no notification.
        /// </summary>
        private int _DisplayIndex;
        private BXyz _Location;
        private BElementSide _Side = BElementSide.Center;
        private double _Station = BDefaultValue.Bridge.BElement.StationPropertyDefault;
        private double _SkewAngle;
        private double _Azimuth;
        private BElementCategories _Categories;
        /// <summary>
        /// Cache of the gathered parameters; null means "not gathered yet", and the next read of
        /// Parameters rebuilds it.
        /// </summary>
        private BCollection<IBParameter> _Parameters;
        [NonSerialized]
        private BCollection<IBParameter> _GatheringParameters;
        /// <summary>
        /// GetObjectData writes neither host side, so both start null again after loading and are
        /// created lazily by their getters.
        /// </summary>
        private IBElementRevit _Revit;
        private IBElementCivil3D _Civil3D;
        private bool _IsFirst;
        private bool _CopyFromFirst;
        /// <summary>
        /// The link to the followed element is not written to the stream; only IsFirst and
        /// CopyFromFirst are, so after loading the link must be set again.
        /// </summary>
        private IBElementWithFirst _FirstElement;

        #endregion

        #region Events

        public event PropertyChangedEventHandler PropertyChanged;
        public event EventHandler<BElementParameterChangedEventArgs> ParameterChanged;
        public event ListChangedEventHandler CategoriesChanged;
        public event EventHandler NameChanged;
        public event EventHandler FamilyNameChanged;
        public event EventHandler FamilyTypeNameChanged;
        /// <summary>
        /// Raised for parameter, category and family name changes; elements that follow this one
        /// listen to it and copy the change.
        /// </summary>
        public event BrinoZaDataChangedEventHandler BrinoZaDataChanged;

        #endregion

        #region Constructors

        /// <summary>
        /// Every new element gets a fresh ID, and then the hooks run in the order creating,
        /// created, initialized. Initializing is true throughout, so overrides can tell
        /// construction apart from later edits.
        /// </summary>
        protected BElement(IBExtensionObject extensionParentObject)
            : base(extensionParentObject)
        {
            _ID = Guid.NewGuid().ToString();
            Initializing = true;
            OnCreating();
            OnCreated();
            OnInitialized();
            Initializing = false;
        }

        /// <summary>
        /// Stream constructor: the order of steps matters. Categories are restored through Update
        /// first, and each change clears the parameter cache. The stored values are applied next,
        /// to the parameters gathered for the restored categories. OnCreated runs last, when the
        /// element holds all its data.
        /// </summary>
        protected BElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            Initializing = true;
            OnCreating(info, context);
            _ID = info.GetString(PropertyNames.Id);
            _Index = info.GetInt32(PropertyNames.Index);
            _DisplayIndex = info.GetInt32(PropertyNames.DisplayIndex);
            // Goes through the Side property rather than the field, so an override of SetSideCore
            // also sees the restored side.
            Side = (BElementSide)info.GetValue(PropertyNames.Side, typeof(BElementSide));
            _Station = info.GetDouble(PropertyNames.Station);
            _SkewAngle = info.GetDouble(PropertyNames.SkewAngle);
            _Azimuth = info.GetDouble(PropertyNames.AzimuthPropertyName);
            _Location = (BXyz)info.GetValue(PropertyNames.Location, typeof(BXyz));
            _FamilyName = info.GetString(PropertyNames.FamilyName);
            _FamilyTypeName = info.GetString(PropertyNames.FamilyTypeName);
            _IsFirst = info.GetBoolean(PropertyNames.IsFirst);
            _CopyFromFirst = info.GetBoolean(PropertyNames.CopyFromFirst);
            // Each stored category type is resolved by its string through the bridge; a type the
            // bridge returns no category for is skipped.
            foreach (IBElementCategoryType type in BElementCategories.Deserialize(info.GetString(PropertyNames.CategoriesIds)))
            {
                BElementCategory category = Bridge.GetElementCategory(type.ToString());
                if (category != null)
                {
                    Update(category);
                }
            }
            // Kept as an array: a dictionary read here would still be empty (its entries are filled in after the whole stream is read).
            Dictionary<string, double> values = ((KeyValuePair<string, double>[])info.GetValue(PropertyNames.Parameters, typeof(KeyValuePair<string, double>[]))).ToDictionary(v => v.Key, v => v.Value);
            // Values are matched by BridgeName: a parameter without a stored value keeps its
            // default, and a stored name with no matching parameter is ignored.
            foreach (IBParameter parameter in Parameters)
            {
                double value;
                if (parameter.BridgeName != null && values.TryGetValue(parameter.BridgeName, out value))
                {
                    parameter.Value = value;
                }
            }
            OnCreated(info, context);
            Initializing = false;
        }

        #endregion

        #region Serialization

        /// <summary>
        /// Writes the fields that the stream constructor reads back, each under the same property
        /// name; event handlers, host sides and the first element link are not written.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(PropertyNames.Id, _ID);
            info.AddValue(PropertyNames.Index, _Index);
            info.AddValue(PropertyNames.DisplayIndex, _DisplayIndex);
            info.AddValue(PropertyNames.Side, Side);
            info.AddValue(PropertyNames.Station, _Station);
            info.AddValue(PropertyNames.SkewAngle, _SkewAngle);
            info.AddValue(PropertyNames.AzimuthPropertyName, _Azimuth);
            info.AddValue(PropertyNames.Location, _Location);
            info.AddValue(PropertyNames.FamilyName, _FamilyName);
            info.AddValue(PropertyNames.FamilyTypeName, _FamilyTypeName);
            info.AddValue(PropertyNames.IsFirst, _IsFirst);
            info.AddValue(PropertyNames.CopyFromFirst, _CopyFromFirst);
            // Categories are written as one string of their type ids; the stream constructor turns
            // it back into category types with BElementCategories.Deserialize.
            info.AddValue(PropertyNames.CategoriesIds, BElementCategories.Serialize(new List<IBElementCategoryType>(Categories.Select(c => c.ElementCategoryType))));
            Dictionary<string, double> values = new Dictionary<string, double>();
            foreach (IBParameter parameter in Parameters)
            {
                // Parameters with no BridgeName are skipped, and with a repeated name only the
                // first one counts: two parameters named "Width" with 2.0 and 3.0 store Width =
                // 2.0 only.
                if (parameter.BridgeName != null && !values.ContainsKey(parameter.BridgeName))
                {
                    values.Add(parameter.BridgeName, parameter.Value);
                }
            }
            // Written as a KeyValuePair array, the same type the stream constructor reads back.
            info.AddValue(PropertyNames.Parameters, values.ToArray());
        }

        public virtual void OnDeserialization(object sender)
        {
        }

        /// <summary>
        /// A context for the element's children (a support's bearings): the element is their parent.
        /// </summary>
        public override StreamingContext NewStreamingContext()
        {
            return UpdateStreamingContext(base.NewStreamingContext(), this);
        }

        #endregion

        #region Life cycle

        /// <summary>
        /// True only while a constructor runs its hooks; the setter is protected so subclasses may
        /// set it too.
        /// </summary>
        public bool Initializing { get; protected set; }

        protected virtual void OnCreating()
        {
        }

        /// <summary>
        /// The default forwards to the parameterless hook, so a subclass that needs no stream data
        /// overrides only that one.
        /// </summary>
        protected virtual void OnCreating(SerializationInfo info, StreamingContext context)
        {
            OnCreating();
        }

        protected virtual void OnCreated()
        {
        }

        /// <summary>
        /// Same forwarding as OnCreating: without an override, loading runs the same OnCreated code
        /// as creation.
        /// </summary>
        protected virtual void OnCreated(SerializationInfo info, StreamingContext context)
        {
            OnCreated();
        }

        protected virtual void OnInitialized()
        {
        }

        #endregion

        #region Identity

        /// <summary>
        /// Walks up the parents: a bridge parent is returned directly, an element parent is asked
        /// for its own Bridge recursively, and otherwise the extension's bridge is used.
        /// </summary>
        public virtual BBridge Bridge
        {
            get
            {
                IBExtensionObject parent = ExtensionParentObject;
                BBridge bridge = parent as BBridge;
                if (bridge != null)
                {
                    return bridge;
                }
                BElement element = parent as BElement;
                return element != null ? element.Bridge : Extension.Bridge;
            }
        }

        public virtual string ID
        {
            get { return _ID; }
        }

        public virtual string Name
        {
            // The type name followed by the one-based index: an element with Index 0 is named with
            // its type name and "1".
            get { return GetType().Name + " " + (Index + 1); }
        }

        public virtual int Index
        {
            get { return _Index; }
            set
            {
                // Only a real change notifies; Index is announced first, then Name through
                // OnNameChanged, because Name is built from Index.
                if (_Index != value)
                {
                    _Index = value;
                    NotifyPropertyChanged(PropertyNames.Index);
                    OnNameChanged();
                }
            }
        }

        public virtual int DisplayIndex
        {
            get { return _DisplayIndex; }
            set { _DisplayIndex = value; }
        }

        public virtual int RevitId
        {
            // -1 when the element has no Revit side.
            get { return Revit != null ? Revit.FamilyInstanceId : -1; }
        }

        public virtual bool IsCollection
        {
            get { return false; }
        }

        private bool _Drawable;

        public virtual bool Drawable
        {
            get { return _Drawable; }
            set { _Drawable = value; }
        }

        /// <summary>
        /// NameChanged fires before PropertyChanged for Name.
        /// </summary>
        protected virtual void OnNameChanged()
        {
            if (NameChanged != null)
            {
                NameChanged(this, EventArgs.Empty);
            }
            NotifyPropertyChanged(PropertyNames.Name);
        }

        protected virtual void NotifyPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Multi-line text for inspection: a heading line, the ID, the location values, the
        /// categories, then one "BridgeName = Value" line per gathered parameter.
        /// </summary>
        public virtual string DumpInformation()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(GetType().Name + " " + Name);
            sb.AppendLine("ID: " + ID);
            sb.AppendLine("Station: " + Station + " SkewAngle: " + SkewAngle + " Side: " + Side);
            sb.AppendLine("Categories: " + Categories);
            foreach (IBParameter parameter in Parameters)
            {
                sb.AppendLine(parameter.BridgeName + " = " + parameter.Value);
            }
            return sb.ToString();
        }

        #endregion

        #region Family

        public virtual string FamilyName
        {
            get { return _FamilyName; }
            set
            {
                // Only a real change notifies; OnFamilyNameChanged also raises BrinoZaDataChanged,
                // so following elements take over the new name.
                if (_FamilyName != value)
                {
                    _FamilyName = value;
                    OnFamilyNameChanged();
                }
            }
        }

        public virtual string FamilyTypeName
        {
            get { return _FamilyTypeName; }
            set
            {
                if (_FamilyTypeName != value)
                {
                    _FamilyTypeName = value;
                    OnFamilyTypeNameChanged();
                }
            }
        }

        protected virtual void OnFamilyNameChanged()
        {
            if (FamilyNameChanged != null)
            {
                FamilyNameChanged(this, EventArgs.Empty);
            }
            NotifyPropertyChanged(PropertyNames.FamilyName);
            // The event carries both family names, so a follower gets the current type name along
            // with the name.
            OnBrinoZaDataChanged(new BrinoZaDataChangedEventArgs(BrinoZaDataChangeType.FamilyName, null, null, FamilyName, FamilyTypeName));
        }

        protected virtual void OnFamilyTypeNameChanged()
        {
            if (FamilyTypeNameChanged != null)
            {
                FamilyTypeNameChanged(this, EventArgs.Empty);
            }
            NotifyPropertyChanged(PropertyNames.FamilyTypeName);
            OnBrinoZaDataChanged(new BrinoZaDataChangedEventArgs(BrinoZaDataChangeType.FamilyTypeName, null, null, FamilyName, FamilyTypeName));
        }

        #endregion

        #region Categories

        /// <summary>
        /// Created on first access, as a list that reports its changes back to this element.
        /// </summary>
        public virtual BElementCategories Categories
        {
            get
            {
                if (_Categories == null)
                {
                    _Categories = new BElementOwnCategories(this);
                }
                return _Categories;
            }
        }

        /// <summary>The element's categories; a change of them is a change of the element.</summary>
        private sealed class BElementOwnCategories : BElementCategories
        {
            private readonly BElement _Owner;

            public BElementOwnCategories(BElement owner)
            {
                _Owner = owner;
            }

            protected override void OnListChanged(ListChangedType listChangedType, int index, int oldIndex, BElementCategory item)
            {
                // The list's own notification runs first; the element then reacts to the change.
                base.OnListChanged(listChangedType, index, oldIndex, item);
                _Owner.OnCategoriesListChanged(new ListChangedEventArgs(listChangedType, index, oldIndex));
            }
        }

        /// <summary>
        /// Parameters depend on categories, so the cache is cleared before anything else. The
        /// subclass hook, CategoriesChanged and PropertyChanged run next, in that order.
        /// </summary>
        private void OnCategoriesListChanged(ListChangedEventArgs e)
        {
            ClearParameters();
            BElementCategoryChangedInternal(e);
            if (CategoriesChanged != null)
            {
                CategoriesChanged(this, e);
            }
            NotifyPropertyChanged(PropertyNames.Categories);
            // Only changes that point at an existing item reach followers. A deletion is not
            // forwarded, and neither is a change with NewIndex -1 or one past the list end.
            if (e.ListChangedType != ListChangedType.ItemDeleted && e.NewIndex >= 0 && e.NewIndex < Categories.Count)
            {
                OnBrinoZaDataChanged(new BrinoZaDataChangedEventArgs(BrinoZaDataChangeType.Category, null, Categories[e.NewIndex], FamilyName, FamilyTypeName));
            }
        }

        protected virtual void BElementCategoryChangedInternal(ListChangedEventArgs args)
        {
        }

        /// <summary>Puts the category in place of the one of the same kind, or adds it.</summary>
        public virtual void Update(BElementCategory category)
        {
            if (category == null)
            {
                return;
            }
            // Kinds are compared by the runtime type of ElementCategoryType, so categories added
            // through Update stay one per kind.
            for (int i = 0; i < Categories.Count; i++)
            {
                if (Categories[i].ElementCategoryType.GetType() == category.ElementCategoryType.GetType())
                {
                    // An equal category leaves the list untouched, so no change event fires and
                    // the parameter cache survives.
                    if (!Categories[i].Equals(category))
                    {
                        Categories[i] = category;
                    }
                    return;
                }
            }
            // No category of this kind yet: it is appended, which raises a list change and clears
            // the parameters.
            Categories.Add(category);
        }

        protected virtual void Preset(params BElementCategory[] categories)
        {
            // Each category goes through Update, so a later category of the same kind in the
            // arguments replaces an earlier one.
            foreach (BElementCategory category in categories)
            {
                Update(category);
            }
        }

        protected virtual void PresetVisibleTypes(params IBElementCategoryType[] types)
        {
            foreach (IBElementCategoryType type in types)
            {
                // A type already visible is not added a second time.
                if (!Categories.VisibleTypes.Contains(type))
                {
                    Categories.VisibleTypes.Add(type);
                }
            }
        }

        #endregion

        #region Parameters

        /// <summary>The parameters the element has now (GetParameters), gathered once until ClearParameters.</summary>
        public virtual BCollection<IBParameter> Parameters
        {
            get
            {
                if (_Parameters == null)
                {
                    // A getter GetParameters calls may ask again: it gets what is gathered so far.
                    if (_GatheringParameters != null)
                    {
                        return _GatheringParameters;
                    }
                    // The list becomes the cache only after the loop ends. If GetParameters
                    // throws, the finally block drops the partial list and _Parameters stays null,
                    // so the next read gathers again.
                    BCollection<IBParameter> parameters = new BCollection<IBParameter>();
                    _GatheringParameters = parameters;
                    try
                    {
                        foreach (IBParameter parameter in GetParameters())
                        {
                            // parameters compare by value: a parameter is left out only when it is there already itself
                            if (parameter != null && !parameters.Any(p => ReferenceEquals(p, parameter)))
                            {
                                parameters.Add(parameter);
                            }
                        }
                    }
                    finally
                    {
                        _GatheringParameters = null;
                    }
                    _Parameters = parameters;
                }
                return _Parameters;
            }
        }

        public virtual IEnumerable<IBParameter> GetParameters()
        {
            // The base element has no parameters; subclasses yield theirs.
            yield break;
        }

        protected virtual void ClearParameters()
        {
            // The next read of Parameters calls GetParameters again; category changes call this
            // before anything else.
            _Parameters = null;
        }

        /// <summary>
        /// Searches the gathered parameters first, then the host's extra parameters; returns null
        /// when neither has the name.
        /// </summary>
        public virtual IBParameter GetParameterByBridgeName(string bridgeName)
        {
            foreach (IBParameter parameter in Parameters)
            {
                if (parameter.BridgeName == bridgeName)
                {
                    return parameter;
                }
            }
            foreach (IBParameter parameter in GetMoreParameters())
            {
                if (parameter.BridgeName == bridgeName)
                {
                    return parameter;
                }
            }
            return null;
        }

        public virtual IEnumerable<IBParameter> GetMoreParameters()
        {
            // An element with no Revit side, or whose Revit side has no extra parameters, gets an
            // empty array rather than null.
            if (Revit != null && Revit.MoreParameters != null)
            {
                return Revit.MoreParameters;
            }
            return new IBParameter[0];
        }

        public virtual bool HasMoreParameters
        {
            // True when the host side offers at least one extra parameter.
            get { return GetMoreParameters().Any(); }
        }

        /// <summary>
        /// ParameterChanged fires first. BrinoZaDataChanged then passes the parameter to followers,
        /// which copy its value by BridgeName.
        /// </summary>
        public virtual void NotifyParameterChanged(IBParameter parameter)
        {
            if (ParameterChanged != null)
            {
                ParameterChanged(this, new BElementParameterChangedEventArgs(parameter));
            }
            OnBrinoZaDataChanged(new BrinoZaDataChangedEventArgs(BrinoZaDataChangeType.Parameter, parameter, null, FamilyName, FamilyTypeName));
        }

        /// <summary>The value the host gets for the parameter (the element may swap sides, e.g. a back abutment).</summary>
        public virtual double GetCreateValue(IBParameter parameter)
        {
            return parameter.Value;
        }

        public double GetCreateValue(string bridgeName)
        {
            return GetCreateValue(GetParameterByBridgeName(bridgeName));
        }

        public virtual void SetCreateValue(IBParameter parameter, double value)
        {
            parameter.Value = value;
        }

        /// <summary>The create value in the units of the host interface.</summary>
        public virtual double GetCreateInterfaceValue(IBParameter parameter)
        {
            // Converts the create value with the parameter's own unit type, so an override of
            // GetCreateValue also changes what the host gets here.
            return Extension.UnitsBridge.AsInterface(GetCreateValue(parameter), parameter.UnitType);
        }

        public double GetCreateInterfaceValue(string bridgeName)
        {
            return GetCreateInterfaceValue(GetParameterByBridgeName(bridgeName));
        }

        #endregion

        #region Location

        public virtual double Station
        {
            get { return _Station; }
            set
            {
                // Station, SkewAngle and Azimuth notify only on an exact change and raise no
                // BrinoZaDataChanged, so following elements never copy location data.
                if (_Station != value)
                {
                    _Station = value;
                    NotifyPropertyChanged(PropertyNames.Station);
                }
            }
        }

        public virtual double SkewAngle
        {
            get { return _SkewAngle; }
            set
            {
                if (_SkewAngle != value)
                {
                    _SkewAngle = value;
                    NotifyPropertyChanged(PropertyNames.SkewAngle);
                }
            }
        }

        public virtual double Azimuth
        {
            get { return _Azimuth; }
            set
            {
                if (_Azimuth != value)
                {
                    _Azimuth = value;
                    NotifyPropertyChanged(PropertyNames.AzimuthPropertyName);
                }
            }
        }

        /// <summary>The azimuth the host gets.</summary>
        public virtual double AzimuthCreateValue
        {
            get { return Azimuth; }
        }

        public virtual BXyz Location
        {
            get { return _Location; }
            set { SetSpaceLocation(value); }
        }

        protected virtual void SetSpaceLocation(BXyz newLocation)
        {
            // Notifies only when the new location differs from the current one.
            if (_Location != newLocation)
            {
                _Location = newLocation;
                NotifyPropertyChanged(PropertyNames.Location);
            }
        }

        public virtual BCurve LocationCurve
        {
            get { return null; }
        }

        /// <summary>
        /// Reads and writes go through the core virtuals, so a subclass can compute the side
        /// instead of storing it.
        /// </summary>
        public virtual BElementSide Side
        {
            get { return GetSideCore(); }
            set { SetSideCore(value); }
        }

        protected virtual BElementSide GetSideCore()
        {
            return _Side;
        }

        protected virtual void SetSideCore(BElementSide value)
        {
            if (_Side != value)
            {
                _Side = value;
                NotifyPropertyChanged(PropertyNames.Side);
            }
        }

        public virtual bool IsOnStation(double station, double skewAngle)
        {
            // The base compares only the station, with the length tolerance of BComparer;
            // skewAngle is not used here.
            return BComparer.Length.Default.Equals(Station, station);
        }

        /// <summary>The road cross-section at the element's station and skew.</summary>
        public virtual BCrossSection CrossSection
        {
            get { return Bridge.RoadWrapper.GetCrossSection(Station, SkewAngle); }
        }

        /// <summary>The cross-sections the host builds the element at.</summary>
        public virtual IEnumerable<BCrossSection> CrossSections
        {
            get { yield return CrossSection; }
        }

        /// <summary>Horizontal plane through the element's location.</summary>
        public virtual BPlane TangentHorizontalPlane
        {
            get { return new BPlane(Location, new BXyz(0, 0, 1), BElementSide.TangentHorizontal); }
        }

        /// <summary>Vertical plane through the location, across the road (the cross-section's plane).</summary>
        public virtual BPlane CrossVerticalPlane
        {
            // The cross-section's normal is projected onto the horizontal and normalized, so the
            // plane stays vertical even when that normal is not horizontal.
            get { return new BPlane(Location, CrossSection.Normal.Horizontal.Normalized, BElementSide.CrossVertical); }
        }

        /// <summary>Vertical plane through the location, along the road; its normal points to the left.</summary>
        public virtual BPlane PlaneVerticalPlane
        {
            get
            {
                // Up crossed with the horizontal normal gives a horizontal vector at right angles
                // to it: for a normal (1,0,0), (0,0,1)×(1,0,0) = (0,1,0).
                BXyz normal = new BXyz(0, 0, 1).Cross(CrossSection.Normal.Horizontal.Normalized);
                return new BPlane(Location, normal, BElementSide.PlaneVertical);
            }
        }

        public virtual IEnumerable<BPlane> GetPlanes()
        {
            yield break;
        }

        /// <summary>Whether the cross-section's line crosses the element in plan.</summary>
        public virtual bool IntersectsHorizontal(BCrossSection crossSection)
        {
            // The line runs from the cross-section's left point to its right point. The first
            // curve that crosses it returns true, and an element with no curves never intersects.
            BLine line = new BLine(crossSection.PointLeft, crossSection.PointRight);
            foreach (IList<BCurve> curves in GetCurvesHorizontal())
            {
                foreach (BCurve curve in curves)
                {
                    if (curve.IntersectsHorizontal(line))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        public virtual IList<IList<BCurve>> GetCurvesHorizontal()
        {
            return new List<IList<BCurve>>();
        }

        #endregion

        #region Children

        public virtual IEnumerable<BElement> GetElements()
        {
            yield break;
        }

        #endregion

        #region Host interfaces

        /// <summary>The element's Revit side, when the extension runs in Revit.</summary>
        public virtual IBElementRevit Revit
        {
            get
            {
                // Created only on first access inside Revit; NewRevit returns null in the base, so
                // such an element gets null every time it is asked.
                if (_Revit == null && Extension.ProductType == REXInterfaceType.Revit)
                {
                    _Revit = NewRevit();
                }
                return _Revit;
            }
        }

        protected virtual IBElementRevit NewRevit()
        {
            return null;
        }

        /// <summary>The element's Civil 3D side, when the extension runs in Civil 3D.</summary>
        public virtual IBElementCivil3D Civil3D
        {
            get
            {
                // Created the same way as the Revit side, but only when the product type is
                // TDASBridge.
                if (_Civil3D == null && Extension.ProductType == REXInterfaceType.TDASBridge)
                {
                    _Civil3D = NewCivil3D();
                }
                return _Civil3D;
            }
        }

        protected virtual IBElementCivil3D NewCivil3D()
        {
            return null;
        }

        #endregion

        #region Validation

        public virtual bool SupportsValidation2
        {
            // Validation support is decided by whether the runtime type implements
            // IBElementWithValidation2.
            get { return this is IBElementWithValidation2; }
        }

        public IBElementWithValidation2 AsIBElementWithValidation2
        {
            get { return this as IBElementWithValidation2; }
        }

        #endregion

        #region Analytical model

        public virtual BAnalyticalModel GetAnalyticalModel(BCrossSection crossSection)
        {
            // The model is built from three hooks, each called with the same cross-section; in the
            // base each returns an empty list.
            return new BAnalyticalModel(this, GetAnalyticalCurves(crossSection), GetOutline(crossSection), GetAnalyticalPoints(crossSection));
        }

        public virtual BAnalyticalModel GetAnalyticalModel(double station, double skewAngle)
        {
            // Builds the cross-section from the road at the given station and skew instead of the
            // element's own.
            return GetAnalyticalModel(Bridge.RoadWrapper.GetCrossSection(station, skewAngle));
        }

        public virtual BAnalyticalModel GetAnalyticalModel()
        {
            return GetAnalyticalModel(CrossSection);
        }

        protected virtual IList<BAnalyticalCurve> GetAnalyticalCurves(BCrossSection crossSection)
        {
            return new List<BAnalyticalCurve>();
        }

        protected virtual IList<BAnalyticalPoint> GetAnalyticalPoints(BCrossSection crossSection)
        {
            return new List<BAnalyticalPoint>();
        }

        protected virtual IList<BAnalyticalCurve> GetOutline(BCrossSection crossSection)
        {
            return new List<BAnalyticalCurve>();
        }

        #endregion

        #region Drawing

        public virtual void Draw(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Drawable is false until set, so an element draws nothing by default.
            if (Drawable)
            {
                DrawCore(graphics, size, topLeft, bottomRight, brush, pen);
            }
        }

        protected virtual void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
        }

        #endregion

        #region First element

        /// <summary>Whether the element may follow the data of a first element of its kind.</summary>
        public virtual bool EnableBElementWithFirstMechanism
        {
            // False in the base: copying from the first element and following its changes both do
            // nothing unless a subclass returns true.
            get { return false; }
        }

        public IBElementWithFirst AsIBElementWithFirst
        {
            get { return this; }
        }

        bool IBElementWithFirst.IsFirst
        {
            // Setting IsFirst raises no notification and changes no link.
            get { return _IsFirst; }
            set { _IsFirst = value; }
        }

        bool IBElementWithFirst.CopyFromFirst
        {
            get { return _CopyFromFirst; }
            set
            {
                if (_CopyFromFirst != value)
                {
                    // Turning copying on copies the first element's data at once; turning it off
                    // only stops following later changes.
                    _CopyFromFirst = value;
                    if (value)
                    {
                        AsIBElementWithFirst.CopyDataFromFirst();
                    }
                }
            }
        }

        IBElementWithFirst IBElementWithFirst.FirstElement
        {
            get { return _FirstElement; }
            set
            {
                // OnFirstElementSetting still sees the old link. The handler then moves from the
                // old element to the new one, so events are never received twice.
                // OnFirstElementSet runs once the link is in place; setting the link copies
                // nothing by itself.
                if (_FirstElement != value)
                {
                    OnFirstElementSetting(value);
                    if (_FirstElement != null)
                    {
                        _FirstElement.BrinoZaDataChanged -= OnFirstElementDataChanged;
                    }
                    _FirstElement = value;
                    if (_FirstElement != null)
                    {
                        _FirstElement.BrinoZaDataChanged += OnFirstElementDataChanged;
                    }
                    OnFirstElementSet();
                }
            }
        }

        BElement IBElementWithFirst.ThisElement
        {
            get { return this; }
        }

        void IBElementWithFirst.CopyDataFromFirst()
        {
            // Copies only when the mechanism is enabled and a first element other than this one is
            // linked.
            if (EnableBElementWithFirstMechanism && _FirstElement != null && _FirstElement != (IBElementWithFirst)this)
            {
                OnCopyingDataFromFirst();
            }
        }

        protected virtual void OnFirstElementSetting(IBElementWithFirst value)
        {
        }

        protected virtual void OnFirstElementSet()
        {
        }

        private void OnFirstElementDataChanged(object sender, BrinoZaDataChangedEventArgs e)
        {
            // Events from the first element are ignored unless the mechanism is enabled and
            // CopyFromFirst is set.
            if (EnableBElementWithFirstMechanism && _CopyFromFirst)
            {
                OnDataChangedOnFirstElement(e);
            }
        }

        /// <summary>Follows one change made on the first element.</summary>
        public virtual void OnDataChangedOnFirstElement(BrinoZaDataChangedEventArgs e)
        {
            switch (e.DataChangeType)
            {
                case BrinoZaDataChangeType.Parameter:
                    // Matched by BridgeName and skipped when this element lacks the name; unlike
                    // CopyParametersFromFirst, this path does not check ReadOnly.
                    IBParameter parameter = GetParameterByBridgeName(e.Parameter.BridgeName);
                    if (parameter != null)
                    {
                        parameter.Value = e.Parameter.Value;
                    }
                    break;
                case BrinoZaDataChangeType.Category:
                    // Update replaces the category of the same kind. This element's category
                    // change then raises its own BrinoZaDataChanged, so an element that follows
                    // this one receives the change as well.
                    Update(e.Category);
                    break;
                case BrinoZaDataChangeType.FamilyName:
                    FamilyName = e.FamilyName;
                    break;
                case BrinoZaDataChangeType.FamilyTypeName:
                    FamilyTypeName = e.FamilyTypeName;
                    break;
            }
        }

        protected virtual void OnCopyingDataFromFirst()
        {
            // Categories are copied first, because they clear and rebuild this element's
            // parameters; family names follow, and parameter values are copied last onto the
            // rebuilt set.
            foreach (BElementCategory category in _FirstElement.ThisElement.Categories)
            {
                Update(category);
            }
            CopyFamilyNameFromFirst();
            CopyParametersFromFirst();
        }

        protected virtual void CopyFamilyNameFromFirst()
        {
            FamilyName = _FirstElement.ThisElement.FamilyName;
            FamilyTypeName = _FirstElement.ThisElement.FamilyTypeName;
        }

        protected virtual void CopyParametersFromFirst()
        {
            foreach (IBParameter first in _FirstElement.ThisElement.Parameters)
            {
                IBParameter parameter = GetParameterByBridgeName(first.BridgeName);
                // Names this element does not have and read-only parameters keep their own values.
                if (parameter != null && !parameter.ReadOnly)
                {
                    parameter.Value = first.Value;
                }
            }
        }

        protected void OnBrinoZaDataChanged(BElementCategory category)
        {
            // Wraps a category in a Category change that carries the current family names.
            OnBrinoZaDataChanged(new BrinoZaDataChangedEventArgs(BrinoZaDataChangeType.Category, null, category, FamilyName, FamilyTypeName));
        }

        protected virtual void OnBrinoZaDataChanged(BrinoZaDataChangedEventArgs e)
        {
            if (BrinoZaDataChanged != null)
            {
                BrinoZaDataChanged(this, e);
            }
        }

        #endregion

        public override string ToString()
        {
            // Lists and bindings that show the element display its Name.
            return Name;
        }
    }
}
