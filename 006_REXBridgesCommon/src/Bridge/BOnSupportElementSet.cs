/*
 * Keeps a set of on-support elements placed on one BSupport and derives their spacing and side
 * offsets from that support's position. The constructors and SetSupport attach the set and each of
 * its elements to the support and subscribe to the support's PropertyChanged. When the element
 * count, Side, or the leftmost or rightmost offset changes, CalculateElementDistance and
 * CalculateElementSideOffsets rerun and push a new SideOffset into every element. Station and
 * SkewAngle come from the support, and serialization stores only the support's ID and resolves it
 * again on load.
 */
namespace REX.Bridges.Common.Bridge
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Runtime.Serialization;
    using System.ComponentModel;
    using System.Windows.Forms;

    using REX.Bridges.Common;
    using REX.Bridges.Common.Geometry;
    using REX.Bridges.Common.Resources.Strings;
    using REX.Bridges.Common.Utilities;
	
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.AutoCAD.DatabaseServices;

    /// <summary>
    /// Describes a set of BOnSupportElements that is placed on the same BSupport.
    /// </summary>
    [Serializable]
    public abstract class BOnSupportElementSet<T> : BElementSet<T> where T : BOnSupportElement
    {
        /// <summary>
        /// Initializes a new instance of the class.
        /// </summary>
        /// <param name="support">The support on which the elements are placed.</param>
        /// <param name="initialNumberOfElements">The initial number of elements.</param>
        public BOnSupportElementSet(BSupport support, int initialNumberOfElements, double offsetFromSupportStation)
            : base(support.Bridge, initialNumberOfElements)
        {
            // support must not be null here, because the base call already reads support.Bridge.
            // SetSupport also hands the support to every element that the base constructor has
            // already created.
            SetSupport(support);
            // The value goes through the accessor, so it reaches the real parameter only when
            // Parameters contains it; otherwise it lands on BParameter<IBLength>.Empty.
            OffsetFromSupportStationParameter.Value = offsetFromSupportStation;
        }

        
        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<< Serialization >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info">Serialization info.</param>
        /// <param name="context">Stream context.</param>
        public BOnSupportElementSet(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Reads the ID that GetObjectData wrote; it is null when the set was saved without a
            // support.
            String supportID = info.GetString("SupportID");
            // The "as" cast leaves support null when the ID matches no element or matches an
            // element that is not a BSupport, and the set then loads without a support.
            BSupport support = Bridge.GetElementByID(supportID) as BSupport;

            SetSupport(support);

            // Distance and side offsets are derived values, so they are recalculated after the
            // support is restored, and Station and SkewAngle already reflect it.
            CalculateElementDistance();
            CalculateElementSideOffsets();
        }
        #endregion <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< >>>>>>>>>>>>>>>>>>>>>>>>>

        /// <summary>
        /// Moves the set's PropertyChanged subscription from the old support to the new one and
        /// gives the same support to every element; passing null only detaches.
        /// </summary>
        private void SetSupport(BSupport s)
        {
            // The handler is created once and reused, so the same delegate that was added is the
            // one removed later.
            if (_supportPropertyChangedEventHandler == null)
                _supportPropertyChangedEventHandler = new PropertyChangedEventHandler(_support_PropertyChanged);

            if (_support != null)
                _support.PropertyChanged -= _supportPropertyChangedEventHandler;

            _support = s;

            if (_support != null)
                _support.PropertyChanged += _supportPropertyChangedEventHandler;

            // Each element's Support setter rewires that element's own subscription, so elements
            // and set always point at one support.
            foreach (T element in Elements)
                element.Support = _support;
        }
        

        #region BOnSupportElementSet Members
        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< Public Properties >>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        /// <summary>
        /// Supplied by each derived set, and inserted between the support name and the side text in
        /// Name.
        /// </summary>
        protected abstract String ElementSetName
        {
            get;
        }

        #endregion
        #endregion

        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< Seralization >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
        /// <summary>
        /// Called before serialization starts.
        /// </summary>
        /// <param name="info">Serialization info.</param>
        /// <param name="context">Stream context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data is written first, and the support is stored by ID only, not as an object
            // graph.
            base.GetObjectData(info, context);

            info.AddValue("SupportID", Support != null ? Support.ID : null);
        }
        #endregion

        /// <summary>
        /// Forwards support changes to the virtual hook; the default hook does nothing, so only
        /// derived sets react.
        /// </summary>
        private void _support_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnSupportPropertyChanged(sender, e);
        }
        protected virtual void OnSupportPropertyChanged(object sender, PropertyChangedEventArgs e) { }

        /// <summary>
        /// Yields exactly four parameters: station offset, element distance, leftmost offset and
        /// rightmost offset, in that order.
        /// </summary>
        protected override IEnumerable<IBParameter> OnGetParameters()
        /*
            The used UI order of the parameters is the one given below, this is despite the fact
            that it could result in a more OO design otherwise.
         */
        {
            yield return OffsetFromSupportStationParameterCore;
            
            yield return ElementDistanceParameterCore;

            yield return LeftmostElementOffsetParameterCore;

            yield return RightmostElementOffsetParameterCore;
        }
        /// <summary>
        /// A changed element count changes both the spacing and the number of side offsets, so both
        /// are recomputed.
        /// </summary>
        protected override void OnNElementsChanged(int newValue)
        {
            CalculateElementDistance();
            CalculateElementSideOffsets();
        }
        /// <summary>
        /// The base notification runs first, and a change named "Side" also triggers recalculation,
        /// because Side is an input to both calculations.
        /// </summary>
        protected override void NotifyPropertyChanged(string propertyName)
        {
            base.NotifyPropertyChanged(propertyName);

            if (propertyName == "Side")
            {
                CalculateElementDistance();
                CalculateElementSideOffsets();
            }
        }

        protected void CalculateElementDistance()
        {
            // Writes into the read-only ElementDistance parameter; it is set from code, not by the
            // user.
            ElementDistance = BPositioningUtils.GetElementDistanceOnSupportCrossSection(CrossSection, LeftmostElementOffset, RightmostElementOffset, NOfElements, Side);
        }
        public List<double> CalculateElementSideOffsets()
        {
            // The offsets are computed from the same inputs as the distance, with one value
            // expected per element.
            List<double> offsets = BPositioningUtils.GetElementSideOffsets(  CrossSection, LeftmostElementOffset, RightmostElementOffset, NOfElements, Side );

            // offsets[i] is read for every element, so the list must hold at least Elements.Count
            // values or indexing throws.
            for (int i = 0; i < Elements.Count; i++)
            {
                T ee = Elements[i];
                ee.SideOffset = offsets[i];
            }
            // The list is returned so that callers can use the offsets without reading them back
            // from the elements.
            return offsets;
        }
        /// <summary>
        /// Gets the available width for the elements in this set.
        /// </summary>
        public double GetWidth()
        {
            return GetWidth(LeftmostElementOffset, RightmostElementOffset);
        }
        /// <summary>
        /// Gets the available width for the elements in this set.
        /// </summary>
        /// <remarks>Uses the specified values instead of the leftmost and rightmost element offsets.</remarks>
        public double GetWidth(double leftmostbearingOffset, double rightmostBearingOffset)
        {
            // The cross section is taken at this set's Station and SkewAngle, so it depends on the
            // support's station plus the station offset.
            BCrossSection cs = Bridge.RoadWrapper.GetCrossSection(Station, SkewAngle);
            double distance = 0;
            // When several side checks hold, the last matching assignment wins: a right side
            // overrides a left one.
            if (BEx.IsLeft(Side))
                distance = cs.DistanceLeft;

            if (BEx.IsRight(Side))
                distance = cs.DistanceRight;

            // If Side is neither left nor right, the full width is used. For example, with
            // DistanceLeft 5, DistanceRight 4 and offsets 0.5 and 0.3, the result is 9 - 0.8 =
            // 8.2; with a left side it is 5 - 0.8 = 4.2.
            if (!BEx.IsLeftOrRight(Side))
                distance = cs.DistanceLeft + cs.DistanceRight;
            else
                return distance - leftmostbearingOffset - rightmostBearingOffset;

            return distance - leftmostbearingOffset - rightmostBearingOffset;
        }

        #region >>>>>>>>>>>>>>>>>>>>>>>>>>>> Parameter Declarations and Related Members <<<<<<<<<<<<<<<<<<<<<<<<<<<<
        private BParameter<IBLength> m_OffsetFromSupportStationParameterCore;
        private BParameter<IBLength> OffsetFromSupportStationParameterCore
        {
            get
            {
                // Created lazily on first access and cached, so every later call returns the same
                // instance.
                if (m_OffsetFromSupportStationParameterCore == null)
                {
                    m_OffsetFromSupportStationParameterCore = new BParameter<IBLength>(this, 
                        "OnSupportElement_OffsetFromSupportStation",
                        BParameterSymbol.OffsetFromSupportStation,
                        "Dimensions");
                    // Hidden, and validated against a maximum length value.
                    m_OffsetFromSupportStationParameterCore.Visible = false;
                    m_OffsetFromSupportStationParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(m_OffsetFromSupportStationParameterCore));
                }
                return m_OffsetFromSupportStationParameterCore;
            }
        }

        private BParameter<IBLength> OffsetFromSupportStationParameter
        {
            get
            {
                // Returns BParameter<IBLength>.Empty when the parameter is not part of Parameters,
                // so reads and writes then go to Empty instead of the real parameter.
                return
                    Parameters.Contains(OffsetFromSupportStationParameterCore)
                    ? OffsetFromSupportStationParameterCore
                    : BParameter<IBLength>.Empty;
            }
        }

        private BParameter<IBLength> m_ElementDistanceParameterCore;
        private BParameter<IBLength> ElementDistanceParameterCore
        {
            get
            {
                if (m_ElementDistanceParameterCore == null)
                {
                    m_ElementDistanceParameterCore = new BParameter<IBLength>(this, 
                        "ElementDistance",
                        BParameterSymbol.OnSupportElementSetElementDistance,
                        "Dimensions");   
                    // Read-only because CalculateElementDistance computes its value.
                    m_ElementDistanceParameterCore.ReadOnly = true;
                    m_ElementDistanceParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(m_ElementDistanceParameterCore));
                }
                return m_ElementDistanceParameterCore;
            }
        }
        private BParameter<IBLength> ElementDistanceParameter_
        {
            get
            {
                return
                    Parameters.Contains(ElementDistanceParameterCore)
                    ? ElementDistanceParameterCore
                    : BParameter<IBLength>.Empty;
            }
        }

        private BParameter<IBLength> m_leftmostElementOffsetParameterCore;
        private BParameter<IBLength> LeftmostElementOffsetParameterCore
        {
            get
            {
                if (m_leftmostElementOffsetParameterCore == null)
                {
                    m_leftmostElementOffsetParameterCore = new BParameter<IBLength>(this,
                        "LeftmostElementOffset",
                        BParameterSymbol.OnSupportElementSetLeftmostElementOffset,
                        "Dimensions");
                    // The handler is attached only at creation, so it is attached once per
                    // instance.
                    m_leftmostElementOffsetParameterCore.ValueChanged += new EventHandler(m_leftmostElementOffsetParameterCore_ValueChanged);
                    m_leftmostElementOffsetParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(m_leftmostElementOffsetParameterCore));
                }
                return m_leftmostElementOffsetParameterCore;
            }
        }

        /// <summary>
        /// Skipped while Initializing, so loading or construction does not recalculate from
        /// half-set values.
        /// </summary>
        void m_leftmostElementOffsetParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (Initializing)
                return;

            CalculateElementDistance();
            CalculateElementSideOffsets();
        }
        private BParameter<IBLength> LeftmostElementOffsetParameter
        {
            get
            {
                return
                    Parameters.Contains(LeftmostElementOffsetParameterCore)
                    ? LeftmostElementOffsetParameterCore
                    : BParameter<IBLength>.Empty;
            }
        }

        private BParameter<IBLength> m_rightmostElementOffsetParameterCore;
        private BParameter<IBLength> RightmostElementOffsetParameterCore
        {
            get
            {
                if (m_rightmostElementOffsetParameterCore == null)
                {
                    m_rightmostElementOffsetParameterCore = new BParameter<IBLength>(this, 
                        "RightmostElementOffset",
                        BParameterSymbol.OnSupportElementSetRightmostElementOffset,
                        "Dimensions");
                    m_rightmostElementOffsetParameterCore.ValueChanged += new EventHandler(m_rightmostElementOffsetParameterCore_ValueChanged);
                    m_rightmostElementOffsetParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(m_rightmostElementOffsetParameterCore));
                }
                return m_rightmostElementOffsetParameterCore;
            }
        }

        /// <summary>
        /// Mirrors the leftmost handler: outside initialization, a new rightmost offset recomputes
        /// the distance and side offsets.
        /// </summary>
        void m_rightmostElementOffsetParameterCore_ValueChanged(object sender, EventArgs e)
        {
            if (Initializing)
                return;

            CalculateElementDistance();
            CalculateElementSideOffsets();
        }
        private BParameter<IBLength> RightmostElementOffsetParameter
        {
            get
            {
                return
                    Parameters.Contains(RightmostElementOffsetParameterCore)
                    ? RightmostElementOffsetParameterCore
                    : BParameter<IBLength>.Empty;
            }
        }

        #endregion <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< Parameter Declarations >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>

        /// <summary>
        /// Bearing on front side.
        /// </summary>
        public bool IsFront
        {
            get
            {
                // True whenever Side includes Front, so a set on both front and back also reports
                // true.
                return BEx.Contains(Side, BElementSides.Front);
            }
            set
            {
                // True passes Front and false passes Back to BEx.Compact, and the result replaces
                // Side; a change named "Side" is what makes NotifyPropertyChanged recalculate.
                if (value)
                    Side = BEx.Compact(Side, BElementSides.Front);
                else
                    Side = BEx.Compact(Side, BElementSides.Back);
            }
        }

        #region <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<< Public Properties >>>>>>>>>>>>>>>>>>>>>>>>>>>

        public override string Name
        {
            get
            {
                // Falls back to a fixed placeholder text when no support is attached.
                string s = (Support != null ? Support.Name : "[No support]");

                String sideString = "";
                if (BEx.IsLeft(Side))
                    sideString = REX.Bridges.Common.Resources.Strings.Bridge.BElementSide_Left;

                if (BEx.IsRight(Side))
                    sideString = REX.Bridges.Common.Resources.Strings.Bridge.BElementSide_Right;

                // When both front and back are set, no front or back text is appended, so only the
                // left or right text remains.
                if (BEx.IsFront(Side) && BEx.IsBack(Side))
                {
                    // bearing on both sides, nothing special to do
                }
                else
                {
                    // The text is always prefixed with a comma, so a set that is front only, with
                    // neither left nor right, gets side text that starts with ",".
                    if (BEx.IsFront(Side))
                        sideString = sideString + "," + REX.Bridges.Common.Resources.Strings.Bridge.BElementSide_Front;

                    if (BEx.IsBack(Side))
                        sideString = sideString + "," + REX.Bridges.Common.Resources.Strings.Bridge.BElementSide_Back;
                }

                // Built as support name, comma, ElementSetName, then the side text.
                return s + ", " + ElementSetName + " " + sideString;
            }
        }

        /// <summary>
        /// Gets the parameter determining the offset from the support lines to the left-most element to be placed.
        /// </summary>
        public IBParameter LeftElementOffsetParameter
        {
            // May return BParameter<IBLength>.Empty when the leftmost parameter is not part of
            // Parameters.
            get { return LeftmostElementOffsetParameter; }
        }
        /// <summary>
        /// Gets the parameter determining the offset from the support lines to the right-most element to be placed.
        /// </summary>
        public IBParameter RightElementOffsetParameter
        {
            get { return RightmostElementOffsetParameter; }
        }
        /// <summary>
        /// Gets the parameter determining the distance between the elements.
        /// </summary>
        public IBParameter ElementDistanceParameter
        {
            get { return ElementDistanceParameter_; }
        }

        /// <summary>
        /// Gets or sets the offset from the support lines to the left-most element.
        /// </summary>
        public double LeftmostElementOffset
        {
            get { return LeftmostElementOffsetParameter.Value; }
            set { LeftmostElementOffsetParameter.Value = value; }
        }
        /// <summary>
        /// Gets or sets the offset from the support lines to the right-most element.
        /// </summary>
        public double RightmostElementOffset
        {
            get { return RightmostElementOffsetParameter.Value; }
            set { RightmostElementOffsetParameter.Value = value; }
        }
        /// <summary>
        /// Gets or sets the distance between elements.
        /// </summary>
        public double ElementDistance
        {
            // The trailing underscore marks the private accessor, which can yield Empty; the
            // public ElementDistanceParameter wraps it.
            get { return ElementDistanceParameter_.Value; }
            set { ElementDistanceParameter_.Value=value; }
        }

        /// <summary>
        /// Gets the support on which this element set is placed.
        /// </summary>
        public BSupport Support
        {
            // Read-only here; the support changes only through the constructors and SetSupport.
            get { return _support; }
        }

        /// <summary>
        /// Gets the station of this BElement.
        /// </summary>
        public override double Station
        {
            get
            {
                // The station is the support station plus the offset: a support at 120 with offset
                // -0.5 gives 119.5. Without a support, the offset alone is returned.
                if (_support != null)
                    return _support.Station + OffsetFromSupportStation;
                else
                    return OffsetFromSupportStation;
            }
            // Assignments are ignored; the station always follows the support.
            set
            {
            }
        }
        /// <summary>
        /// Gets the skew angle of this BElement.
        /// </summary>
        public override double SkewAngle
        {
            get
            {
                // The skew follows the support and is 0 without one; the setter below ignores
                // assignments.
                if (_support != null)
                    return _support.SkewAngle;
                else
                    return 0d;
            }
            set
            {
            }
        }

        /// <summary>
        /// Gets the offset of the element set relative to its support.
        /// </summary>
        /// <remarks>
        /// A value greater than 0m will make the element stick out in front of the support, a value
        /// less than 0m will make the element retract behind the support.
        /// </remarks>
        public double OffsetFromSupportStation
        {
            // There is no setter; only the constructor assigns this value, through the parameter.
            get { return OffsetFromSupportStationParameter.Value; }
        }
        #endregion

        /// <summary>
        /// Cached so that SetSupport can remove the same delegate it added.
        /// </summary>
        private PropertyChangedEventHandler _supportPropertyChangedEventHandler;

        /// <summary>
        /// The support whose PropertyChanged this set subscribes to; it is null when none is
        /// attached.
        /// </summary>
        private BSupport _support;
    }
}
