namespace REX.Bridges.Common.Bridge
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization;
    using System.ComponentModel;
    using System.Windows.Forms;

    using REX.Bridges.Common;
    using REX.Bridges.Common.Geometry;
    using REX.Bridges.Common.Resources.Strings;
	
    using Autodesk.AutoCAD.Geometry;

    /// <summary>
    /// Base class that describes a BElement that is placed on
    /// a bridge support.
    /// </summary>
    [Serializable]
    public abstract class BOnSupportElement : BElement
    {
        /// <summary>
        /// Instantiates a new instance of the class.
        /// </summary>
        /// <param name="bridge">The Bridge to which this BElement belongs</param>
        /// <param name="support">The support on which this element is placed</param>
        /// <param name="offsetFromSupportStation">The offset between the element and the support station</param>
        public BOnSupportElement(BBridge bridge, BSupport support, double offsetFromSupportStation)
            : base(bridge)
        {
            // The support is attached before the offset is written, so the support's
            // property-change subscription exists from the start of the element's life.
            SetSupport(support);
            // The value only lands when the offset parameter is in Parameters; otherwise it goes
            // to BParameter<IBLength>.Empty.
            OffsetFromSupportStationParameter.Value = offsetFromSupportStation;
        }

        /// <summary>
        /// Creates a new instance of the class. Uses offset = 0.
        /// </summary>
        /// <param name="bridge">The Bridge to which this BElement belongs</param>
        /// <param name="support">The support on which this element is placed</param>
        public BOnSupportElement(BBridge bridge, BSupport support)
            : this(bridge, support, 0d)
        { }
        
        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<< Serialization >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>

        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info">Serialization info.</param>
        /// <param name="context">Stream context.</param>
        public BOnSupportElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Only the support ID is stored; the support object is looked up again from the bridge
            // when deserializing.
            String supportID = info.GetString("SupportID");
            // The "as" cast yields null when no element has that ID or it is not a BSupport, and
            // the element then has no support.
            BSupport support = Bridge.GetElementByID(supportID) as BSupport;
                     
            SetSupport(support);
        }

        #endregion <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< >>>>>>>>>>>>>>>>>>>>>>>>>
         
            
        /// <summary>
        /// Moves the single cached handler from the old support to the new one, so each support
        /// holds at most one subscription from this element.
        /// </summary>
        private void SetSupport(BSupport b)
        {
            // The handler is created once and reused, because unsubscribing needs the same
            // delegate that was added.
            if (_supportPropertyChangedEventHandler == null)
                _supportPropertyChangedEventHandler = new PropertyChangedEventHandler(support_PropertyChanged);

            // Detaches from the previous support so that its changes no longer reach this element.
            if (_support != null)
                _support.PropertyChanged -= _supportPropertyChangedEventHandler;

            _support = b;
            
            if (_support != null)
                _support.PropertyChanged += _supportPropertyChangedEventHandler;
        }
 

        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< Public Properties >>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        
        /// <summary>
        /// Gets or sets the support on which this element is placed.
        /// </summary>
        public BSupport Support
        {
            get { return _support; }
            set { SetSupport(value); }
        }

        /// <summary>
        /// Gets the station of this BElement.
        /// </summary>
        public override double Station
        {
            get
            {
                // Station follows the support: for example, a support at 120.0 with an offset of
                // 0.5 gives 120.5. Without a support, the offset alone is returned.
                if (_support != null)
                    return _support.Station + OffsetFromSupportStation;
                else
                    return OffsetFromSupportStation;
            }
            // Station is derived from the support, so assignments are ignored.
            set
            {}
        }
        /// <summary>
        /// Gets the skew angle of this BElement.
        /// </summary>
        public override double SkewAngle
        {
            get
            {
                // Without a support, the skew angle is taken as 0.
                if (_support != null)
                    return _support.SkewAngle;
                else
                    return 0d;
            }
            // Skew comes from the support, so assignments are ignored.
            set
            {
            }
        }

        /// <summary>
        /// Gets or sets the side offset of the BOnSupportElement object.
        /// </summary>
        /// <remarks>
        /// Use this property to set the side offset before the parameter is created.
        /// When the parameter is created, a value will be assigned to it.</remarks>
        public virtual  double SideOffset
        {
            // Reads and writes go to the Empty parameter when the side-offset parameter is not in
            // Parameters.
            get { return SideOffsetParameter.Value; }
            set { SideOffsetParameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets the offset of the element relative to its support.
        /// </summary>
        /// <remarks>
        /// A value greater than 0m will make the element stick out in front of the support, a value
        /// less than 0m will make the element retract behind the support.
        /// </remarks>
        public double OffsetFromSupportStation
        {
            get { return OffsetFromSupportStationParameter.Value; }
            set { OffsetFromSupportStationParameter.Value = value; }
        }
        

        /// <summary>
        /// Gets the azimuth of this BElement.
        /// </summary>
        public override double Azimuth
        {
            get
            {
                // Without a support, the azimuth is taken as 0, as with SkewAngle.
                if (_support != null)
                    return _support.Azimuth;
                else
                    return 0d;
            }
            // Azimuth comes from the support, so assignments are ignored.
            set 
            {
            }
        }

        public override double AzimuthCreateValue
        {
            get
            {
                return Azimuth;
            }
        }
        #endregion

        #region BElement members
        /// <summary>
        /// Indicates whether the BElement is a collection of other BElements (true), or a single BElement (false).
        /// </summary>
        public override bool IsCollection
        {
            get { return false; }
        }

        /// <summary>
        /// Overridden property. Gets whether the BElement can be created with the method when no existing BElements
        /// are present within the selected objects.
        /// </summary>
        /// <remarks>Returns "false".</remarks>
        public override bool EnableBElementWithFirstMechanism
        {
            get
            {
                return false;
            }
        }

        #endregion

        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< Seralization >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        /// <summary>
        /// Called before serialization starts.
        /// </summary>
        /// <param name="info">Serialization info.</param>
        /// <param name="context">Stream context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // Only the support's ID is written; the serialization constructor resolves it back to
            // the support. An element without a support writes no ID and is loaded without one.
            info.AddValue("SupportID", Support != null ? Support.ID : null);
        }
        #endregion


        #region Parameter Declarations
        /// <summary>
        /// Called by Find or CreateCollectionBuildSet.
        /// </summary>
        /// <returns>The parameters of the bridge.</returns>
        public override IEnumerable<IBParameter> GetParameters()
        {
            // The order here sets the order of the parameters: the station offset first, then the
            // subclass parameters, then the side offset, then the base ones.
            yield return OffsetFromSupportStationParameterCore;
            foreach (IBParameter bpm in OnGetParameters())
                yield return bpm;
            yield return SideOffsetParameterCore;
            foreach (IBParameter bpm in base.GetParameters())
                yield return bpm;
        }

        /// <summary>
        /// Gets parameter definitions for deriving classes.
        /// </summary>
        /// <returns>The parameters of the deriving class.</returns>
        protected virtual IEnumerable<IBParameter> OnGetParameters()
        {
            // Subclasses add their own parameters here; the default adds none.
            yield break;
        }
        #endregion

        private PropertyChangedEventHandler _supportPropertyChangedEventHandler;

        private  BParameter<IBLength> _offsetFromSupportStationParameter;
        /// <summary>
        /// Created lazily and kept, so every call returns the same instance, and the
        /// Parameters.Contains checks depend on that.
        /// </summary>
        private BParameter<IBLength> OffsetFromSupportStationParameterCore
        {
            get
            {
                if (_offsetFromSupportStationParameter == null)
                {
                    _offsetFromSupportStationParameter = new BParameter<IBLength>(this,
                        "OnSupportElement_OffsetFromSupportStation",
                        BParameterSymbol.OnSupportElement_OffsetFromSupportStation,
                        "Dimensions");
                    // The parameter is hidden, but it is still returned by GetParameters.
                    _offsetFromSupportStationParameter.Visible = false;
                    _offsetFromSupportStationParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_offsetFromSupportStationParameter));
                }
                return _offsetFromSupportStationParameter;
            }
        }
        /// <summary>
        /// Returns the real parameter only after it has been registered in Parameters; until then,
        /// reads and writes go to the Empty placeholder.
        /// </summary>
        private BParameter<IBLength> OffsetFromSupportStationParameter
        {
            get
            {
                return
                    Parameters.Contains(OffsetFromSupportStationParameterCore)
                    ? OffsetFromSupportStationParameterCore
                    : BParameter<IBLength>.Empty;
            }
        }

        /// <summary>
        /// Forwards support changes to the overridable hook, so subclasses never touch the
        /// subscription itself.
        /// </summary>
        private void support_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnSupportPropertyChanged(sender, e);
        }
        protected virtual void OnSupportPropertyChanged(object sender, PropertyChangedEventArgs e) { }
        
        private BSupport _support;

        private BParameter<IBLength> m_sideOffsetParameterCore;
        /// <summary>
        /// Virtual, so a subclass can supply its own side-offset parameter; the property and
        /// GetParameters both use the override.
        /// </summary>
        protected virtual BParameter<IBLength> SideOffsetParameterCore
        {
            get
            {
                if (m_sideOffsetParameterCore == null)
                {
                    m_sideOffsetParameterCore = new BParameter<IBLength>(this, "SideOffset", BParameterSymbol.OnSupportElementSideOffset, "Dimensions");
                    m_sideOffsetParameterCore.Visible = false;
                }
                return m_sideOffsetParameterCore;
            }
        }
        /// <summary>
        /// As with the station offset, this falls back to Empty when the parameter is not
        /// registered.
        /// </summary>
        protected virtual BParameter<IBLength> SideOffsetParameter
        {
            get
            {
                return
                    Parameters.Contains(SideOffsetParameterCore)
                    ? SideOffsetParameterCore
                    : BParameter<IBLength>.Empty;
            }
        }
    }
}
