/*
 * Maintains a set of elements that span from a front support to a back support, and keeps each
 * end's station, skew, azimuth, element spacing and per-element side offsets in step with those
 * supports. Each value lives in a lazily built BParameter, and the typed properties read and write
 * through these. ValueChanged handlers on the parameters, and a PropertyChanged subscription on
 * both supports, chain the recalculations. A station or skew change recomputes the spacing on that
 * support and along the span. A change to a leftmost or rightmost offset also recomputes every
 * element's side offsets from the road cross sections. Derived classes supply ElementSetName and
 * can react to support changes through OnSupportPropertyChanged.
 */
using System;
using System.Collections.Generic;

using System.Text;
using REX.Bridges.Common;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Serializable abstract base for sets of BSpannedElement between two supports. Only the two
    /// support IDs are added on top of the base data, and the derived values are recomputed when
    /// the set is deserialized.
    /// </summary>
    [Serializable]
    public abstract class BSpannedElementSet<T> : BElementSet<T> where T : BSpannedElement
    {
        #region PRIVATE FIELDS
        /// <summary>
        /// Current front support. It is changed only through SetFrontSupport, which also moves the
        /// PropertyChanged subscription and pushes the support to every element.
        /// </summary>
        BSupport _frontSupport;
        /// <summary>
        /// Current back support, kept the same way as the front one by SetBackSupport.
        /// </summary>
        BSupport _backSupport;
        /// <summary>
        /// Stays false until the constructor has set the supports and element count, so
        /// OnNElementsChanged does not recompute spacing during construction.
        /// </summary>
        bool _initialized = false;
        /// <summary>
        /// One delegate shared by both supports. The handler tells them apart by sender, and the
        /// same instance is used for both subscribing and unsubscribing.
        /// </summary>
        System.ComponentModel.PropertyChangedEventHandler _supportPropertyChangedEventHandler;
        /// <summary>
        /// Backing fields for the parameter objects. Each one stays null until its ...ParameterCore
        /// getter first runs.
        /// </summary>
        BParameter<IBLength> m_FrontEndOffsetParameterCore;
        BParameter<IBLength> m_BackEndOffsetParameterCore;
        BParameter<IBLength> m_OffsetFromFrontSupportStationParameterCore;
        BParameter<IBAngle> _FrontAzimuthParameterCore;
        BParameter<IBAngle> _FrontSkewAngleParameterCore;
        BParameter<IBStation> _FrontStationParameterCore;
        BParameter<IBLength> m_OffsetFromBackSupportStationParameterCore;
        BParameter<IBAngle> _BackAzimuthParameterCore;
        BParameter<IBAngle> _BackSkewAngleParameterCore;
        BParameter<IBStation> _BackStationParameterCore;
        BParameter<IBLength> m_leftmostElementOffsetOnFrontSupportParameterCore;
        BParameter<IBLength> m_leftmostElementOffsetOnBackSupportParameterCore;
        BParameter<IBLength> m_rightmostElementOffsetOnFrontSupportParameterCore;
        BParameter<IBLength> m_rightmostElementOffsetOnBackSupportParameterCore;
        /// <summary>
        /// Spacing fields are outputs filled in by the Calculate... methods rather than values
        /// entered for the set.
        /// </summary>
        BParameter<IBLength> m_ElementDistanceOnFrontSupportParameterCore;
        BParameter<IBLength> m_ElementDistanceOnBackSupportParameterCore;
        BParameter<IBLength> m_ElementDistanceOnSpanParameterCore;
        #endregion

        #region CONSTRUCTION

        /// <summary>
        /// Builds a set on the two supports with initialNOfElements new elements. The base is
        /// constructed on the front support's bridge, so frontSupport must not be null.
        /// </summary>
        public BSpannedElementSet(BSupport frontSupport, BSupport backSupport, int initialNOfElements) : base(frontSupport.Bridge, 0)
        {
            // The supports are assigned before any element exists, so the loops in SetFrontSupport
            // and SetBackSupport find no elements yet. These calls still compute both stations and
            // copy skew and azimuth.
            FrontSupport = frontSupport;
            BackSupport = backSupport;

            // ElementsCore.AddNew is called once per requested element. A count of zero or less
            // adds nothing.
            for (int i = 0; i < initialNOfElements; i++)
                ElementsCore.AddNew();
            
            // Because _initialized is still false, the OnNElementsChanged override returns after
            // the base call and computes no spacing here.
            NOfElements = initialNOfElements;

            // From this point on, element count changes recompute the spacing on both supports and
            // along the span.
            _initialized = true;
        }

        /// <summary>
        /// Deserialization constructor. It restores the supports from the IDs written by
        /// GetObjectData and then rebuilds every derived spacing and side offset.
        /// </summary>
        public BSpannedElementSet(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base (info, context)
        {
            string frontSupportID = info.GetString("FrontSupportID");
            string backSupportID = info.GetString("BackSupportID");

            // The IDs are looked up on the bridge restored by the base constructor. An ID that
            // does not resolve to a BSupport yields null through the 'as' cast.
            BSupport frontSupport = this.Bridge.GetElementByID(frontSupportID) as BSupport;
            BSupport backSupport = this.Bridge.GetElementByID(backSupportID) as BSupport;

            // Going through the property setters re-subscribes to the supports and recomputes
            // stations, skew and azimuth, just as a fresh construction does.
            FrontSupport = frontSupport;
            BackSupport = backSupport ;
            _initialized = true;

            // The back support spacing is computed before the front one here, then the span
            // spacing. The side offsets come last because they read the offsets and cross sections
            // set up above.
            CalculateElementDistanceOnBackSupport();
            CalculateElementDistanceOnFrontSupport();
            CalculateElementDistanceOnSpan();
            CalculateElementsSideOffsets();
        }

        #endregion

        #region PUBLIC PROPERTIES

        /// <summary>
        /// Derived-class label for the kind of element, inserted into Name.
        /// </summary>
        protected abstract string ElementSetName
        {
            get;
        }

        /// <summary>
        /// Display name built from the span label, both support names, the set label and the side.
        /// With supports named A and B, a set label S and a left side, it reads span(A-B), S
        /// followed by the left-side text.
        /// </summary>
        public override string Name
        {
            get
            {
                string spanName = REX.Bridges.Common.Resources.Strings.Bridge.ElementName_Span;
                // A missing support shows as "[No support]" so the name can still be built while a
                // support is unassigned.
                string front = FrontSupport != null ? FrontSupport.Name : "[No support]";
                string back = BackSupport != null ? BackSupport.Name : "[No support]";
                string sideDescription = "";

                // Any side other than Left or Right leaves the side text empty, so the name ends
                // with the set label and a trailing space.
                if (this.Side == BElementSide.Left)
                    sideDescription = REX.Bridges.Common.Resources.Strings.Bridge.BElementSide_Left;
                if (this.Side == BElementSide.Right)
                    sideDescription = REX.Bridges.Common.Resources.Strings.Bridge.BElementSide_Right;

                return spanName + "(" + front + "-" + back + "), " + this.ElementSetName + " " + sideDescription;
            }
        }

        /// <summary>
        /// These six accessors expose the offset and spacing parameters through IBParameter. Each
        /// returns BParameter.Empty when the parameter is not in Parameters.
        /// </summary>
        public IBParameter FrontLeftElementOffsetParameter
        {
            get {
                return LeftmostElementOffsetOnFrontSupportParameter;
            }
        }

        public IBParameter FrontRightElementOffsetParameter
        {
            get {
                return RightmostElementOffsetOnFrontSupportParameter;
            }
        }

        public IBParameter BackLeftElementOffsetParameter
        {
            get {
                return LeftmostElementOffsetOnBackSupportParameter;
            }
        } 

        public IBParameter BackRightElementOffsetParameter
        {
            get {
                return RightmostElementOffsetOnBackSupportParameter;
            }
        }

        public IBParameter FrontElementDistanceParameter
        {
            get {
                return ElementDistanceOnFrontSupportParameter;
            }
        }

        public IBParameter BackElementDistanceParameter
        {
            get {
                return ElementDistanceOnBackSupportParameter;
            }
        }

        /// <summary>
        /// The end offsets are plain parameter values. Neither has a handler in this class that
        /// triggers a recalculation.
        /// </summary>
        public double FrontEndOffset
        {
            get { return FrontEndOffsetParameter.Value; }
            set { FrontEndOffsetParameter.Value = value; }
        }

        public double BackEndOffset
        {
            get { return BackEndOffsetParameter.Value; }
            set { BackEndOffsetParameter.Value = value; }
        }


        /// <summary>
        /// Assigning a support goes through SetFrontSupport, which updates subscriptions, elements,
        /// station, skew and azimuth and raises PropertyChanged.
        /// </summary>
        public BSupport FrontSupport
        {
            get { return _frontSupport; }
            set { SetFrontSupport(value); }
        }

        public BSupport BackSupport
        {
            get { return _backSupport; }
            set { SetBackSupport(value); }
        }

        /// <summary>
        /// Skew, azimuth and station are copied or derived from the supports, so their setters are
        /// protected. The ValueChanged handlers on skew and station then recompute the spacing.
        /// </summary>
        public double FrontSkewAngle
        {
            get { return FrontSkewAngleParameter.Value; }
            protected set { FrontSkewAngleParameter.Value = value; }
        }

        public double FrontAzimuth
        {
            get { return FrontAzimuthParameter.Value; }
            protected set { FrontAzimuthParameter.Value = value; }
        }

        public double FrontStation
        {
            get { return FrontStationParameter.Value; }
            protected set { FrontStationParameter.Value = value; }
        }

        public double BackSkewAngle
        {
            get { return BackSkewAngleParameter.Value; }
            protected set { BackSkewAngleParameter.Value = value; }
        }

        public double BackAzimuth
        {
            get { return BackAzimuthParameter.Value; }
            protected set { BackAzimuthParameter.Value = value; }
        }

        public double BackStation
        {
            get { return BackStationParameter.Value; }
            protected set { BackStationParameter.Value = value; }
        }

        /// <summary>
        /// Shift added to the support's station to give this set's station. A change reaches
        /// FrontStation through the parameter's ValueChanged handler.
        /// </summary>
        public double OffsetFromFrontSupportStation
        {
            get { return OffsetFromFrontSupportStationParameter.Value; }
            set { OffsetFromFrontSupportStationParameter.Value = value; }
        }

        public double OffsetFromBackSupportStation
        {
            get { return OffsetFromBackSupportStationParameter.Value; }
            set { OffsetFromBackSupportStationParameter.Value = value; }
        }

        /// <summary>
        /// Lateral offsets of the outermost elements on each support. Setting any of them
        /// recomputes that support's spacing, the span spacing and all side offsets.
        /// </summary>
        public double LeftmostElementOffsetOnFrontSupport
        {
            get { return LeftmostElementOffsetOnFrontSupportParameter.Value; }
            set { LeftmostElementOffsetOnFrontSupportParameter.Value = value; }
        }

        public double RightmostElementOffsetOnFrontSupport
        {
            get { return RightmostElementOffsetOnFrontSupportParameter.Value; }
            set { RightmostElementOffsetOnFrontSupportParameter.Value = value; }
        }

        public double LeftmostElementOffsetOnBackSupport
        {
            get { return LeftmostElementOffsetOnBackSupportParameter.Value; }
            set { LeftmostElementOffsetOnBackSupportParameter.Value = value; }
        }

        public double RightmostElementOffsetOnBackSupport
        {
            get { return RightmostElementOffsetOnBackSupportParameter.Value; }
            set { RightmostElementOffsetOnBackSupportParameter.Value = value; }
        }

        /// <summary>
        /// Computed spacings written by the Calculate... methods, hence protected setters.
        /// </summary>
        public double ElementDistanceOnFrontSupport
        {
            get { return ElementDistanceOnFrontSupportParameter.Value; }
            protected set { ElementDistanceOnFrontSupportParameter.Value = value; }
        }

        public double ElementDistanceOnBackSupport
        {
            get { return ElementDistanceOnBackSupportParameter.Value; }
            protected set { ElementDistanceOnBackSupportParameter.Value = value; }
        }

        public double ElementDistanceOnSpan
        {
            get { return ElementDistanceOnSpanParameter.Value; }
            protected set { ElementDistanceOnSpanParameter.Value = value; }
        }
	
	    #endregion

        #region OVERRIDDEN METHODS

        /// <summary>
        /// Adds the two support IDs to the base data. The deserialization constructor reads them
        /// back, and both supports must be set here because their ID is read.
        /// </summary>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("FrontSupportID", this.FrontSupport.ID);
            info.AddValue("BackSupportID", this.BackSupport.ID);
        }

        /// <summary>
        /// Runs when the element count changes. It lets the base handle the count first and then
        /// recomputes the spacing that depends on NOfElements.
        /// </summary>
        protected override void OnNElementsChanged(int newValue)
        {
            base.OnNElementsChanged(newValue);
            
            // Skipped during construction. The deserialization constructor runs the same
            // calculations itself once the supports are restored.
            if (!_initialized)
                return;

            // Side offsets are not recomputed here, so after a count change they keep their
            // earlier values until an outermost offset changes.
            CalculateElementDistanceOnFrontSupport();
            CalculateElementDistanceOnBackSupport();
            CalculateElementDistanceOnSpan();
        }

        /// <summary>
        /// Lists all seventeen parameters. Reading each ...Core property here creates it, with its
        /// handlers, on first enumeration.
        /// </summary>
        protected override IEnumerable<IBParameter> OnGetParameters()
        {
            yield return OffsetFromFrontSupportStationParameterCore;
            yield return FrontAzimuthParameterCore;
            yield return FrontSkewAngleParameterCore;
            yield return FrontStationParameterCore;
            yield return FrontEndOffsetParameterCore;
            yield return OffsetFromBackSupportStationParameterCore;
            yield return BackAzimuthParameterCore;
            yield return BackSkewAngleParameterCore;
            yield return BackStationParameterCore;
            yield return BackEndOffsetParameterCore;
            yield return LeftmostElementOffsetOnFrontSupportParameterCore;
            yield return RightmostElementOffsetOnFrontSupportParameterCore;
            yield return LeftmostElementOffsetOnBackSupportParameterCore;
            yield return RightmostElementOffsetOnBackSupportParameterCore;
            yield return ElementDistanceOnFrontSupportParameterCore;
            yield return ElementDistanceOnSpanParameterCore;
            yield return ElementDistanceOnBackSupportParameterCore;
        }

        /// <summary>
        /// Yields the elements typed as BElement so the base class can walk them without knowing T.
        /// </summary>
        public override IEnumerable<BElement> GetElements()
        {
            foreach (BSpannedElement element in Elements)
                yield return element;
        }

        #endregion

        #region NON-PUBLIC METHODS

        /// <summary>
        /// Replaces the front support. It moves the PropertyChanged subscription from the old
        /// support to the new one, then refreshes elements and derived values.
        /// </summary>
        void SetFrontSupport(BSupport s)
        {
            // The shared delegate is created on first use by whichever of the two setters runs
            // first.
            if (_supportPropertyChangedEventHandler == null)
                _supportPropertyChangedEventHandler = new System.ComponentModel.PropertyChangedEventHandler(_support_PropertyChanged);

            // Unsubscribing from the old support stops its later changes from reaching this set.
            if (_frontSupport != null)
                _frontSupport.PropertyChanged -= _supportPropertyChangedEventHandler;

            _frontSupport = s;

            if (_frontSupport != null)
                _frontSupport.PropertyChanged += _supportPropertyChangedEventHandler;

            // Every element is given the same front support as the set.
            foreach (T e in Elements)
                e.FrontSupport = _frontSupport;

            // CalculateFrontStation and the two reads below dereference the new support, so s must
            // not be null at this point.
            CalculateFrontStation();

            // Skew is set before azimuth. Its ValueChanged handler recomputes the front and span
            // spacing unless the base reports Initializing.
            FrontSkewAngle = this.FrontSupport.SkewAngle;
            FrontAzimuth = this.FrontSupport.Azimuth;

            // Raised last, after the elements and derived values already reflect the new support.
            NotifyPropertyChanged("FrontSupport");
        }

        /// <summary>
        /// Mirror of SetFrontSupport for the back end. It updates the subscription, the elements,
        /// BackStation, BackSkewAngle and BackAzimuth, in the same order.
        /// </summary>
        void SetBackSupport(BSupport s)
        {
            if (_supportPropertyChangedEventHandler == null)
                _supportPropertyChangedEventHandler = new System.ComponentModel.PropertyChangedEventHandler (_support_PropertyChanged);

            if (_backSupport != null)
                _backSupport.PropertyChanged -= _supportPropertyChangedEventHandler;

            _backSupport = s;

            if (_backSupport != null)
                _backSupport.PropertyChanged += _supportPropertyChangedEventHandler;

            foreach (T e in Elements)
                e.BackSupport = _backSupport;

            // Like the front case, s must be non-null because its station, skew and azimuth are
            // read.
            CalculateBackStation();

            BackSkewAngle = this.BackSupport.SkewAngle;
            BackAzimuth = this.BackSupport.Azimuth;

            NotifyPropertyChanged("BackSupport");
        }

        /// <summary>
        /// Keeps the copied support values current. A Station change recomputes this set's station,
        /// while a SkewAngle or Azimuth change is copied across. Other property names are only
        /// forwarded.
        /// </summary>
        void _support_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // When the same support is both front and back, only this branch runs because of the
            // else-if, and the back values are not refreshed.
            if (sender == _frontSupport)
            {
                if (e.PropertyName == "Station")
                    CalculateFrontStation();
                if (e.PropertyName == "SkewAngle")
                    FrontSkewAngle = this.FrontSupport.SkewAngle;
                if (e.PropertyName == "Azimuth")
                    FrontAzimuth = this.FrontSupport.Azimuth;
            } 
            else if (sender == _backSupport)
            {
                if (e.PropertyName == "Station")
                    CalculateBackStation();
                if (e.PropertyName == "SkewAngle")
                    BackSkewAngle = this.BackSupport.SkewAngle;
                if (e.PropertyName == "Azimuth")
                    BackAzimuth = this.BackSupport.Azimuth;
            }
            
            // Forwarded for every property name, after the built-in updates above have run.
            OnSupportPropertyChanged(sender, e);
        }

        /// <summary>
        /// Hook for derived classes. It is called after the station, skew and azimuth have already
        /// been refreshed.
        /// </summary>
        protected virtual void OnSupportPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Front station equals the support station plus the offset. With a support at 100.0 and an
        /// offset of 0.5 it becomes 100.5, and setting it fires the station handler that recomputes
        /// the spacing.
        /// </summary>
        void CalculateFrontStation()
        {
            double offset = this.OffsetFromFrontSupportStation;

            this.FrontStation = FrontSupport.Station + offset;
        }

        /// <summary>
        /// Back station equals the back support station plus its offset, the same way as the front
        /// one.
        /// </summary>
        void CalculateBackStation()
        {
            double offset = this.OffsetFromBackSupportStation;

            this.BackStation = BackSupport.Station + offset;
        }

        /// <summary>
        /// Spacing on the front support, from its outermost offsets, the element count and the
        /// side. The computation itself lives in BPositioningUtils.
        /// </summary>
        void CalculateElementDistanceOnFrontSupport()
        {
            double distance = BPositioningUtils.GetElementDistanceOnSupport (this.FrontSupport, 
                                                                             this.LeftmostElementOffsetOnFrontSupport, 
                                                                             this.RightmostElementOffsetOnFrontSupport, 
                                                                             this.NOfElements, this.Side);
            this.ElementDistanceOnFrontSupport = distance;
        }

        void CalculateElementDistanceOnBackSupport()
        {
            double distance = BPositioningUtils.GetElementDistanceOnSupport(this.BackSupport,
                                                                            this.LeftmostElementOffsetOnBackSupport,
                                                                            this.RightmostElementOffsetOnBackSupport,
                                                                            this.NOfElements, this.Side);
            this.ElementDistanceOnBackSupport = distance;
        }

        /// <summary>
        /// Spacing along the span, from both supports and all four outermost offsets.
        /// </summary>
        void CalculateElementDistanceOnSpan()
        {
            // Without both supports the calculation is skipped and the previous span spacing is
            // kept. The per-support versions have no such guard.
            if (this.FrontSupport == null || this.BackSupport == null)
                return;

            double distance = BPositioningUtils.GetElementDistanceOnSpan(this.FrontSupport, this.BackSupport,
                                                                         this.LeftmostElementOffsetOnFrontSupport,
                                                                         this.RightmostElementOffsetOnFrontSupport,
                                                                         this.LeftmostElementOffsetOnBackSupport,
                                                                         this.RightmostElementOffsetOnBackSupport,
                                                                         this.NOfElements, this.Side);
            this.ElementDistanceOnSpan = distance;
        }

        #endregion

        #region Parameters

        #region FrontEndOffset
        /// <summary>
        /// Every ...ParameterCore property follows the same pattern. The first read builds the
        /// BParameter with this set as its owner, a name, a symbol and a category, and adds any
        /// handlers. Later reads return that same instance.
        /// </summary>
        BParameter<IBLength> FrontEndOffsetParameterCore
        {
            get
            {
                if (this.m_FrontEndOffsetParameterCore == null) { m_FrontEndOffsetParameterCore = new BParameter<IBLength>(this, "FrontEndOffset", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontEndOffset, "Dimensions"); }
                return m_FrontEndOffsetParameterCore;
            }
        }

        /// <summary>
        /// Each non-Core accessor returns BParameter.Empty unless the Core parameter is in
        /// Parameters. Property reads and writes then go to the Empty instance instead of the real
        /// one.
        /// </summary>
        protected BParameter<IBLength> FrontEndOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.FrontEndOffsetParameterCore))
                    return BParameter<IBLength>.Empty;
                return FrontEndOffsetParameterCore;
            }
        }
        #endregion

        #region BackEndOffset
        /// <summary>
        /// The back end offset parameter is the only end offset that gets a ValueChanged handler.
        /// </summary>
        BParameter<IBLength> BackEndOffsetParameterCore
        {
            get
            {
                if (this.m_BackEndOffsetParameterCore == null)
                { 
                    this.m_BackEndOffsetParameterCore = new BParameter<IBLength>(this, "BackEndOffset", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackEndOffset, "Dimensions");
                    this.m_BackEndOffsetParameterCore.ValueChanged += new EventHandler(m_BackEndOffsetParameterCore_ValueChanged);
                }
                return m_BackEndOffsetParameterCore;
            }
        }

        /// <summary>
        /// Changing the back end offset runs this handler, which does nothing, so no recalculation
        /// follows.
        /// </summary>
        void m_BackEndOffsetParameterCore_ValueChanged(object sender, EventArgs e)
        {
            
        }

        protected BParameter<IBLength> BackEndOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.BackEndOffsetParameterCore))
                    return BParameter<IBLength>.Empty;
                return BackEndOffsetParameterCore;
            }
        }
        #endregion

        #region OffsetFromFrontSupportStation
        /// <summary>
        /// Offset of this set's front station from the support station. It is hidden, limited by a
        /// MaxLengthValue validation and tied to CalculateFrontStation.
        /// </summary>
        BParameter<IBLength> OffsetFromFrontSupportStationParameterCore
        {
            get
            {
                if (this.m_OffsetFromFrontSupportStationParameterCore == null)
                {
                    this.m_OffsetFromFrontSupportStationParameterCore = new BParameter<IBLength>(this, "FrontOffsetFromSupportStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontOffsetFromSupportStation, "Dimensions");
                    // Hidden from display. Its effect shows through FrontStation instead.
                    this.m_OffsetFromFrontSupportStationParameterCore.Visible = false;
                    this.m_OffsetFromFrontSupportStationParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.m_OffsetFromFrontSupportStationParameterCore));
                    this.m_OffsetFromFrontSupportStationParameterCore.ValueChanged += new EventHandler(m_OffsetFromFrontSupportStationParameterCore_ValueChanged);
                }
                return m_OffsetFromFrontSupportStationParameterCore;
            }
        }

        /// <summary>
        /// Recomputes FrontStation on change, except while the base reports Initializing.
        /// </summary>
        void m_OffsetFromFrontSupportStationParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            CalculateFrontStation();
        }

        protected BParameter<IBLength> OffsetFromFrontSupportStationParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.OffsetFromFrontSupportStationParameterCore))
                    return BParameter<IBLength>.Empty;
                return OffsetFromFrontSupportStationParameterCore;
            }
        }
        #endregion

        #region FrontAzimuth
        /// <summary>
        /// Front azimuth has no ValueChanged handler, so a change to it triggers no recalculation
        /// here.
        /// </summary>
        BParameter<IBAngle> FrontAzimuthParameterCore
        {
            get
            {
                if (this._FrontAzimuthParameterCore == null) { _FrontAzimuthParameterCore = new BParameter<IBAngle>(this, "FrontAzimuth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontAzimuth, "Dimensions"); }
                return _FrontAzimuthParameterCore;
            }
        }

        BParameter<IBAngle> FrontAzimuthParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.FrontAzimuthParameterCore))
                    return BParameter<IBAngle>.Empty;
                return FrontAzimuthParameterCore;
            }
        }
        #endregion

        #region FrontSkewAngle
        /// <summary>
        /// Front skew parameter. Its handler recomputes the front and span spacing, since both
        /// depend on the support's skew.
        /// </summary>
        BParameter<IBAngle> FrontSkewAngleParameterCore
        {
            get
            {
                if (this._FrontSkewAngleParameterCore == null)
                {
                    _FrontSkewAngleParameterCore = new BParameter<IBAngle>(this, "FrontSkewAngle", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontSkewAngle, "Dimensions");
                    _FrontSkewAngleParameterCore.ValueChanged += new EventHandler(_FrontSkewAngleParameterCore_ValueChanged);
                }
                return _FrontSkewAngleParameterCore;
            }
        }

        /// <summary>
        /// The span spacing is recomputed after the front spacing, so both are up to date after one
        /// skew change.
        /// </summary>
        void _FrontSkewAngleParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;

            this.CalculateElementDistanceOnFrontSupport();
            this.CalculateElementDistanceOnSpan();
        }

        BParameter<IBAngle> FrontSkewAngleParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.FrontSkewAngleParameterCore))
                    return BParameter<IBAngle>.Empty;
                return FrontSkewAngleParameterCore;
            }
        }
        #endregion

        #region FrontStation
        /// <summary>
        /// Front station parameter, which is usually set by CalculateFrontStation. Its handler
        /// recomputes the front and span spacing.
        /// </summary>
        BParameter<IBStation> FrontStationParameterCore
        {
            get
            {
                if (this._FrontStationParameterCore == null)
                {
                    _FrontStationParameterCore = new BParameter<IBStation>(this, "FrontStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontStation, "Dimensions");
                    _FrontStationParameterCore.ValueChanged += new EventHandler(_FrontStationParameterCore_ValueChanged);
                }
                return _FrontStationParameterCore;
            }
        }

        /// <summary>
        /// Reached from a support Station change through CalculateFrontStation, or from an offset
        /// change. In both cases the spacing follows the new station.
        /// </summary>
        void _FrontStationParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;

            this.CalculateElementDistanceOnFrontSupport();
            this.CalculateElementDistanceOnSpan();
        }

        BParameter<IBStation> FrontStationParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.FrontStationParameterCore))
                    return BParameter<IBStation>.Empty;
                return FrontStationParameterCore;
            }
        }
        #endregion

        #region OffsetFromBackSupportStation
        /// <summary>
        /// Hidden, validated offset of this set's back station from the back support station. It
        /// drives CalculateBackStation.
        /// </summary>
        BParameter<IBLength> OffsetFromBackSupportStationParameterCore
        {
            get
            {
                if (this.m_OffsetFromBackSupportStationParameterCore == null)
                {
                    this.m_OffsetFromBackSupportStationParameterCore = new BParameter<IBLength>(this, "BackOffsetFromSupportStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackOffsetFromSupportStation, "Dimensions");
                    this.m_OffsetFromBackSupportStationParameterCore.Visible = false;
                    this.m_OffsetFromBackSupportStationParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.m_OffsetFromBackSupportStationParameterCore));
                    this.m_OffsetFromBackSupportStationParameterCore.ValueChanged += new EventHandler(m_OffsetFromBackSupportStationParameterCore_ValueChanged);
                }
                return m_OffsetFromBackSupportStationParameterCore;
            }
        }

        /// <summary>
        /// Recomputes BackStation unless the base reports Initializing.
        /// </summary>
        void m_OffsetFromBackSupportStationParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            CalculateBackStation();
        }

        protected BParameter<IBLength> OffsetFromBackSupportStationParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.OffsetFromBackSupportStationParameterCore))
                    return BParameter<IBLength>.Empty;
                return OffsetFromBackSupportStationParameterCore;
            }
        }
        #endregion

        #region BackAzimuth
        /// <summary>
        /// Back azimuth is copied from the support and has no handler.
        /// </summary>
        BParameter<IBAngle> BackAzimuthParameterCore
        {
            get
            {
                if (this._BackAzimuthParameterCore == null) { _BackAzimuthParameterCore = new BParameter<IBAngle>(this, "BackAzimuth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackAzimuth, "Dimensions"); }
                return _BackAzimuthParameterCore;
            }
        }

        BParameter<IBAngle> BackAzimuthParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.BackAzimuthParameterCore))
                    return BParameter<IBAngle>.Empty;
                return BackAzimuthParameterCore;
            }
        }
        #endregion

        #region BackSkewAngle
        /// <summary>
        /// Back skew parameter. A change recomputes the back and span spacing.
        /// </summary>
        BParameter<IBAngle> BackSkewAngleParameterCore
        {
            get
            {
                if (this._BackSkewAngleParameterCore == null)
                {
                    _BackSkewAngleParameterCore = new BParameter<IBAngle>(this, "BackSkewAngle", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackSkewAngle, "Dimensions");
                    _BackSkewAngleParameterCore.ValueChanged += new EventHandler(_BackSkewAngleParameterCore_ValueChanged);
                }
                return _BackSkewAngleParameterCore;
            }
        }


        void _BackSkewAngleParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;

            this.CalculateElementDistanceOnBackSupport();
            this.CalculateElementDistanceOnSpan();
        }

        BParameter<IBAngle> BackSkewAngleParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.BackSkewAngleParameterCore))
                    return BParameter<IBAngle>.Empty;
                return BackSkewAngleParameterCore;
            }
        }
        #endregion

        #region BackStation
        /// <summary>
        /// Back station parameter. Its handler recomputes the back and span spacing.
        /// </summary>
        BParameter<IBStation> BackStationParameterCore
        {
            get
            {
                if (this._BackStationParameterCore == null)
                {
                    _BackStationParameterCore = new BParameter<IBStation>(this, "BackStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackStation, "Dimensions");
                    _BackStationParameterCore.ValueChanged += new EventHandler(_BackStationParameterCore_ValueChanged);
                }
                return _BackStationParameterCore;
            }
        }


        void _BackStationParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            this.CalculateElementDistanceOnBackSupport();
            this.CalculateElementDistanceOnSpan();
        }

        BParameter<IBStation> BackStationParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.BackStationParameterCore))
                    return BParameter<IBStation>.Empty;
                return BackStationParameterCore;
            }
        }
        #endregion

        #region LeftmostElementOffsetOnFrontSupport
        /// <summary>
        /// Leftmost element offset on the front support, grouped under "SpannedElementSet" rather
        /// than "Dimensions".
        /// </summary>
        BParameter<IBLength> LeftmostElementOffsetOnFrontSupportParameterCore
        {
            get
            {
                if (this.m_leftmostElementOffsetOnFrontSupportParameterCore == null)
                {
                    this.m_leftmostElementOffsetOnFrontSupportParameterCore = new BParameter<IBLength>(this, "LeftmostElementOffsetOnFrontSupport", REX.Bridges.Common.Resources.Strings.BParameterSymbol.LeftmostElementOffsetOnFrontSupport, "SpannedElementSet");
                    this.m_leftmostElementOffsetOnFrontSupportParameterCore.ValueChanged += new EventHandler(m_leftmostElementOffsetOnFrontSupportParameterCore_ValueChanged);
                }
                return m_leftmostElementOffsetOnFrontSupportParameterCore;
            }
        }

        /// <summary>
        /// An outermost offset moves the edge elements, so the spacing and every element's side
        /// offsets are all recomputed.
        /// </summary>
        void m_leftmostElementOffsetOnFrontSupportParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            CalculateElementDistanceOnFrontSupport();
            CalculateElementDistanceOnSpan();
            CalculateElementsSideOffsets();
        }

        BParameter<IBLength> LeftmostElementOffsetOnFrontSupportParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.LeftmostElementOffsetOnFrontSupportParameterCore))
                    return BParameter<IBLength>.Empty;
                return LeftmostElementOffsetOnFrontSupportParameterCore;
            }
        }
        #endregion

        #region LeftmostElementOffsetOnBackSupport
        /// <summary>
        /// Leftmost offset on the back support, handled the same way as the front one but
        /// recomputing the back spacing.
        /// </summary>
        BParameter<IBLength> LeftmostElementOffsetOnBackSupportParameterCore
        {
            get
            {
                if (this.m_leftmostElementOffsetOnBackSupportParameterCore == null)
                {
                    this.m_leftmostElementOffsetOnBackSupportParameterCore = new BParameter<IBLength>(this, "LeftmostElementOffsetOnBackSupport", REX.Bridges.Common.Resources.Strings.BParameterSymbol.LeftmostElementOffsetOnBackSupport, "SpannedElementSet");
                    this.m_leftmostElementOffsetOnBackSupportParameterCore.ValueChanged += new EventHandler(m_leftmostElementOffsetOnBackSupportParameterCore_ValueChanged);
                }
                return m_leftmostElementOffsetOnBackSupportParameterCore;
            }
        }

        /// <summary>
        /// Recomputes the back spacing, the span spacing and all side offsets.
        /// </summary>
        void m_leftmostElementOffsetOnBackSupportParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            CalculateElementDistanceOnBackSupport();
            CalculateElementDistanceOnSpan();
            CalculateElementsSideOffsets();
        }

        BParameter<IBLength> LeftmostElementOffsetOnBackSupportParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.LeftmostElementOffsetOnBackSupportParameterCore))
                    return BParameter<IBLength>.Empty;
                return LeftmostElementOffsetOnBackSupportParameterCore;
            }
        }
        #endregion

        #region RightmostElementOffsetOnFrontSupport
        /// <summary>
        /// Rightmost offset on the front support, which feeds the front and span spacing and the
        /// side offsets.
        /// </summary>
        BParameter<IBLength> RightmostElementOffsetOnFrontSupportParameterCore
        {
            get
            {
                if (this.m_rightmostElementOffsetOnFrontSupportParameterCore == null)
                {
                    this.m_rightmostElementOffsetOnFrontSupportParameterCore = new BParameter<IBLength>(this, "RightmostElementOffsetOnFrontSupport", REX.Bridges.Common.Resources.Strings.BParameterSymbol.RightmostElementOffsetOnFrontSupport, "SpannedElementSet");
                    this.m_rightmostElementOffsetOnFrontSupportParameterCore.ValueChanged += new EventHandler(m_rightmostElementOffsetOnFrontSupportParameterCore_ValueChanged);
                }
                return m_rightmostElementOffsetOnFrontSupportParameterCore;
            }
        }

        /// <summary>
        /// Recomputes the front spacing, the span spacing and all side offsets.
        /// </summary>
        void m_rightmostElementOffsetOnFrontSupportParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            CalculateElementDistanceOnFrontSupport();
            CalculateElementDistanceOnSpan();
            CalculateElementsSideOffsets();
        }

        BParameter<IBLength> RightmostElementOffsetOnFrontSupportParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.RightmostElementOffsetOnFrontSupportParameterCore))
                    return BParameter<IBLength>.Empty;
                return RightmostElementOffsetOnFrontSupportParameterCore;
            }
        }
        #endregion

        #region RightmostElementOffsetOnBackSupport
        /// <summary>
        /// Rightmost offset on the back support, the mirror of the front one.
        /// </summary>
        BParameter<IBLength> RightmostElementOffsetOnBackSupportParameterCore
        {
            get
            {
                if (this.m_rightmostElementOffsetOnBackSupportParameterCore == null)
                {
                    this.m_rightmostElementOffsetOnBackSupportParameterCore = new BParameter<IBLength>(this, "RightmostElementOffsetOnBackSupport", REX.Bridges.Common.Resources.Strings.BParameterSymbol.RightmostElementOffsetOnBackSupport, "SpannedElementSet");
                    this.m_rightmostElementOffsetOnBackSupportParameterCore.ValueChanged += new EventHandler(m_rightmostElementOffsetOnBackSupportParameterCore_ValueChanged);
                }
                return m_rightmostElementOffsetOnBackSupportParameterCore;
            }
        }

        /// <summary>
        /// Recomputes the back spacing, the span spacing and all side offsets.
        /// </summary>
        void m_rightmostElementOffsetOnBackSupportParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (this.Initializing)
                return;
            CalculateElementDistanceOnBackSupport();
            CalculateElementDistanceOnSpan();
            CalculateElementsSideOffsets();
        }

        BParameter<IBLength> RightmostElementOffsetOnBackSupportParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.RightmostElementOffsetOnBackSupportParameterCore))
                    return BParameter<IBLength>.Empty;
                return RightmostElementOffsetOnBackSupportParameterCore;
            }
        }
        #endregion

        #region ElementDistanceOnFrontSupport
        /// <summary>
        /// Output parameter filled by CalculateElementDistanceOnFrontSupport. It has no handler, so
        /// writing to it starts no further recalculation.
        /// </summary>
        BParameter<IBLength> ElementDistanceOnFrontSupportParameterCore
        {
            get
            {
                if (this.m_ElementDistanceOnFrontSupportParameterCore == null)
                {
                    this.m_ElementDistanceOnFrontSupportParameterCore = new BParameter<IBLength>(this, "ElementDistanceOnFrontSupport", REX.Bridges.Common.Resources.Strings.BParameterSymbol.ElementDistanceOnFrontSupport, "SpannedElementSet");
                }
                return m_ElementDistanceOnFrontSupportParameterCore;
            }
        }

        BParameter<IBLength> ElementDistanceOnFrontSupportParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.ElementDistanceOnFrontSupportParameterCore))
                    return BParameter<IBLength>.Empty;
                return ElementDistanceOnFrontSupportParameterCore;
            }
        }
        #endregion

        #region ElementDistanceOnBackSupport
        /// <summary>
        /// Output parameter filled by CalculateElementDistanceOnBackSupport, with no handler.
        /// </summary>
        BParameter<IBLength> ElementDistanceOnBackSupportParameterCore
        {
            get
            {
                if (this.m_ElementDistanceOnBackSupportParameterCore == null)
                {
                    this.m_ElementDistanceOnBackSupportParameterCore = new BParameter<IBLength>(this, "ElementDistanceOnBackSupport", REX.Bridges.Common.Resources.Strings.BParameterSymbol.ElementDistanceOnBackSupport, "SpannedElementSet");
                }
                return m_ElementDistanceOnBackSupportParameterCore;
            }
        }

        BParameter<IBLength> ElementDistanceOnBackSupportParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.ElementDistanceOnBackSupportParameterCore))
                    return BParameter<IBLength>.Empty;
                return ElementDistanceOnBackSupportParameterCore;
            }
        }
        #endregion

        #region ElementDistanceOnSpan
        /// <summary>
        /// Output parameter for the span spacing, marked ReadOnly below and written only through
        /// the protected setter.
        /// </summary>
        BParameter<IBLength> ElementDistanceOnSpanParameterCore
        {
            get
            {
                if (this.m_ElementDistanceOnSpanParameterCore == null)
                {
                    this.m_ElementDistanceOnSpanParameterCore = new BParameter<IBLength>(this, "ElementDistanceOnSpan", REX.Bridges.Common.Resources.Strings.BParameterSymbol.ElementDistanceOnSpan, "SpannedElementSet");
                    // ReadOnly is set only for this parameter. The two support spacings are not
                    // marked this way.
                    m_ElementDistanceOnSpanParameterCore.ReadOnly = true;
                }
                return m_ElementDistanceOnSpanParameterCore;
            }
        }

        BParameter<IBLength> ElementDistanceOnSpanParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.ElementDistanceOnSpanParameterCore))
                    return BParameter<IBLength>.Empty;
                return ElementDistanceOnSpanParameterCore;
            }
        }
        #endregion

        #endregion

        /// <summary>
        /// Spreads the elements evenly across each end's cross section. It sets BackSideOffset,
        /// then FrontSideOffset, on every element and returns the back values followed by the front
        /// values.
        /// </summary>
        public virtual List<double> CalculateElementsSideOffsets()
        {
            List<double> result = new List<double>();
            // Usable half-widths on the back end: the left and right cross-section distances minus
            // the outermost offsets. BackCrossSection is fetched anew on each read.
            double frontOffset = this.BackCrossSection.DistanceLeft - this.LeftmostElementOffsetOnBackSupport;
            double rearOffset = this.BackCrossSection.DistanceRight - this.RightmostElementOffsetOnBackSupport;
            int elementsNum = Elements.Count;
            // A single element sits at offset 0. Nothing is added to the result in that case.
            if (elementsNum == 1)
            {
                BSpannedElement element = (BSpannedElement)Elements[0];
                element.BackSideOffset = 0;
            }
            else
            {
                // With left 6 minus 1 = 5, right 6 minus 1 = 5 and three elements, the step is 10
                // / 2 = 5. The offsets come out as 5, 0 and -5. The last element always lands on
                // minus the right-hand value. With no elements the loop body never runs.
                double space = (frontOffset + rearOffset) / (elementsNum - 1);
                for (int i = 0; i < elementsNum; i++) 
                {
                    // Each back offset is stored both in the result and on the matching element,
                    // in element order from left to right.
                    result.Add(frontOffset);
                    BSpannedElement element = (BSpannedElement)Elements[i];
                    element.BackSideOffset = frontOffset;
                    frontOffset -= space;
                }
            }

            // Front end, computed the same way from the front cross section and the front
            // outermost offsets.
            double frontOffsetFwd = this.FrontCrossSection.DistanceLeft - this.LeftmostElementOffsetOnFrontSupport;
            double rearOffsetFwd = this.FrontCrossSection.DistanceRight - this.RightmostElementOffsetOnFrontSupport;
            int elementsNumFwd = Elements.Count;
            if (elementsNumFwd == 1)
            {
                BSpannedElement element = (BSpannedElement)Elements[0];
                element.FrontSideOffset = 0;
            }
            else
            {
                // Same stepping as at the back end. For n greater than 1, the result ends with n
                // back values followed by n front values.
                double space = (frontOffsetFwd + rearOffsetFwd) / (elementsNumFwd - 1);
                for (int i = 0; i < elementsNumFwd; i++)
                {
                    result.Add(frontOffsetFwd);
                    BSpannedElement element = (BSpannedElement)Elements[i];
                    element.FrontSideOffset = frontOffsetFwd;
                    frontOffsetFwd -= space;
                }
            }

            return result;
        }

        /// <summary>
        /// Looked up from the bridge's road at the current station and skew on every access, so
        /// callers that read it several times get several lookups.
        /// </summary>
        public virtual BCrossSection FrontCrossSection
        {
            get
            {
                BCrossSection cs = Bridge.RoadWrapper.GetCrossSection(this.FrontStation, this.FrontSkewAngle);
                return cs;
            }
        }

        public virtual BCrossSection BackCrossSection
        {
            get
            {
                BCrossSection cs = Bridge.RoadWrapper.GetCrossSection(this.BackStation, this.BackSkewAngle);
                return cs;
            }
        }

        /// <summary>
        /// The corner points come from the corresponding cross section on each read.
        /// </summary>
        public virtual BXyz FrontRightPoint
        {
            get
            {
                return this.FrontCrossSection.PointRight;
            }
        }

        public virtual BXyz FrontLeftPoint
        {
            get
            {
                return this.FrontCrossSection.PointLeft;
            }
        }

        public virtual BXyz BackRightPoint
        {
            get
            {
                return this.BackCrossSection.PointRight;
            }
        }

        public virtual BXyz BackLeftPoint
        {
            get
            {
                return this.BackCrossSection.PointLeft;
            }
        }

        /// <summary>
        /// Debug text. It appends spacing totals built from the base CrossSection.CrossSectionBack,
        /// then the outermost offsets and both supports.
        /// </summary>
        public override string DumpInformation()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(base.DumpInformation());

            // Total of the spacing times the element count. For a spacing of 2 and 3 elements this
            // is 6.
            double dist = ElementDistanceOnBackSupport * Elements.Count;

            // Usable width between the outermost offsets. With left 6, right 6 and offsets of 1
            // each, it is 10.
            double width = CrossSection.CrossSectionBack.DistanceLeft - LeftmostElementOffsetOnBackSupport +
                               CrossSection.CrossSectionBack.DistanceRight - RightmostElementOffsetOnBackSupport;

            // Half the width not covered by the spacing total. With the numbers above, (10 - 6) /
            // 2 = 2.
            double offset = (width - dist) / 2;

            sb.AppendLine("ElementDistanceOnBackSupport = " + ElementDistanceOnBackSupport);
            sb.AppendLine("Elements Count = " + Elements.Count);
            sb.AppendLine("Distance All Beams" + dist);
            sb.AppendLine("w = " + width);
            sb.AppendLine("offset = " + offset);

            sb.AppendLine("LeftmostElementOffsetOnBackSupport = " + LeftmostElementOffsetOnBackSupport);
            sb.AppendLine("RightmostElementOffsetOnBackSupport = " + RightmostElementOffsetOnBackSupport);
            sb.AppendLine("-------------------");
            sb.AppendLine("FrontSupport=" + FrontSupport);
            sb.AppendLine("BackSupport=" + BackSupport);
            return sb.ToString();
        }
    }
}
