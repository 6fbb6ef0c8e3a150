/*
 * Models the girder layout of a girder set as seen at one support, an abutment or a pier, with
 * each layout value held as a BParameter. The base class keeps the support and subscribes to its
 * NameChanged and PropertyChanged events in both constructors. It stores the support by ID so that
 * deserialization can look it up again through Bridge.GetElementByID. Each subclass builds its
 * parameters lazily with defaults and lists them in GetParameters. Its public numeric properties
 * go through "ParamId" accessors, which return BParameter.Empty when the parameter is not in
 * Parameters. The pier view also copies the pier's Depth into a read-only cap thickness parameter,
 * once at construction and again on each "Pier_Depth" change.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Collections;
using System.Linq;
using System.Text;
using REX.Bridges.Common.Geometry;
using System.ComponentModel;
using REX.Bridges.Common.Resources.Strings;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Base view tying a bridge element to one support; it has no parameters of its own and only
    /// forwards support events to the name-change and hook methods.
    /// </summary>
    [Serializable]
    public class BGirderGroupView : BElement
    {
        /// <summary>
        /// Support this view belongs to; it is assigned in both constructors, and the event
        /// subscriptions and GetObjectData dereference it.
        /// </summary>
        private BSupport _support;
		/// <summary>
		/// Normal constructor: ReadParametersFromSupport runs before the event handlers are
		/// attached, so the view takes its initial values from the support before any change
		/// notification can reach it. Because the call is made from this base constructor, a
		/// subclass override runs before the subclass constructor body, while that subclass's own
		/// fields are still unassigned.
		/// </summary>
		public BGirderGroupView(BBridge bridge, BSupport support) : base(bridge) 
        {
            _support = support;
            ReadParametersFromSupport();
            // The lambdas capture this, so the support keeps a reference to the view for as long
            // as these subscriptions remain; the handlers are never removed in this code.
            _support.NameChanged += (sender, e) =>
                {
                    this.OnNameChanged();
                };
            _support.PropertyChanged += (sender, e) =>
                {
                    OnSupportPropertyChanged(e);
                };
		}

		/// <summary>
		/// Deserialization constructor: it resolves the support from the ID stored under
		/// "SupportPropertyName". If the ID does not resolve to a BSupport, the as cast gives null
		/// and the following subscription throws NullReferenceException. Unlike the normal
		/// constructor, it does not call ReadParametersFromSupport.
		/// </summary>
		public BGirderGroupView(SerializationInfo info, StreamingContext context) : base(info, context) 
        {
            string supportID = info.GetString("SupportPropertyName");
            _support = Bridge.GetElementByID(supportID) as BSupport;
            _support.NameChanged += (sender, e) =>
                {
                    this.OnNameChanged();
                };
            _support.PropertyChanged += (sender, e) =>
            {
                OnSupportPropertyChanged(e);
            };
        }
        /// <summary>
        /// Hook for copying values from the support into this view's parameters; empty here, called
        /// once from the normal constructor.
        /// </summary>
        protected virtual void ReadParametersFromSupport()
        {

        }
        /// <summary>
        /// Hook that receives the PropertyChanged arguments for every property change the support
        /// raises; empty here, so only overrides react.
        /// </summary>
        protected virtual void OnSupportPropertyChanged(PropertyChangedEventArgs e)
        {

        }
        /// <summary>
        /// Writes the support's ID under the same key the deserialization constructor reads;
        /// renaming either key breaks loading of saved data.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
            info.AddValue("SupportPropertyName", _support.ID);
		}
		
		/// <summary>
		/// Exposes the support given at construction or resolved during deserialization; it is
		/// never reassigned afterwards.
		/// </summary>
		public BSupport Support
		{
			get
			{
				return _support;
			}
		}
		/// <summary>
		/// Reports that this element is a single item, not a collection of elements.
		/// </summary>
		public override bool IsCollection {
			get {
				return false;
			}
		}
		public override bool EnableBElementWithFirstMechanism {
			get {
				return false;
			}
		}
    }

    /// <summary>
    /// View of a girder set where one end rests on an abutment; it also records which end of the
    /// set the abutment is on.
    /// </summary>
    [Serializable]
    public class BGirderGroupViewOnAbutment : BGirderGroupView
    {
        BParameter<IBLength> _GirderEndOffset;
        BParameter<IBLength> _LeftmostGirderOffset;
        BParameter<IBLength> _RightmostGirderOffset;
        BParameter<IBLength> _GirderDistanceOnSupport;
        BParameter<IBNumber> _NGirders;
        BGirderSet _GirderSetOwner;
        BElementSide _AbutmentSide;

        /// <summary>
        /// Chooses the side by testing only the front support: if FrontSupport is a BAbutment the
        /// side is Front, otherwise Back. For example, a set with abutments at both ends always
        /// gets Front.
        /// </summary>
        public BGirderGroupViewOnAbutment(BBridge bridge, BGirderSet bs, BAbutment abutment)
            : base(bridge, abutment)
        {
            _GirderSetOwner = bs;
            if (_GirderSetOwner.FrontSupport is BAbutment)
                _AbutmentSide = BElementSide.Front;
            else
                _AbutmentSide = BElementSide.Back;
        }


        /// <summary>
        /// Restores the owning girder set by ID and the side enum, using the keys written in
        /// GetObjectData below; if the ID does not resolve to a BGirderSet, _GirderSetOwner is
        /// null.
        /// </summary>
        public BGirderGroupViewOnAbutment(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            string girderSetName = info.GetString("GirderSetPropertyName");

            _GirderSetOwner = this.Bridge.GetElementByID(girderSetName) as BGirderSet;

            _AbutmentSide = (BElementSide)info.GetValue("AbutmentSidePropertyName", typeof(BElementSide));
        }

        /// <summary>
        /// Created on first access with the default end offset under the "GirderDimensions" group;
        /// later accesses return the same instance, so values set afterwards are kept.
        /// </summary>
        BParameter<IBLength> GirderEndOffsetParameter
        {
            get
            {
                if (_GirderEndOffset == null)
                {
                    _GirderEndOffset = new BParameter<IBLength>(this, "GirderEndOffset", BParameterSymbol.GirderEndOffset, "GirderDimensions");
                    _GirderEndOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultGirderEndOffset;
                }
                return _GirderEndOffset;
            }
        }
        /// <summary>
        /// Returns the real parameter only while Parameters contains it; otherwise the
        /// GirderEndOffset property reads and writes BParameter.Empty instead.
        /// </summary>
        BParameter<IBLength> GirderEndOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(GirderEndOffsetParameter))
                    return BParameter<IBLength>.Empty;

                return GirderEndOffsetParameter;
            }
        }
        /// <summary>
        /// Lazily built on first access with the default leftmost offset in the "GirderSet" group.
        /// </summary>
        BParameter<IBLength> LeftmostGirderOffsetParameter
        {
            get
            {
                if (_LeftmostGirderOffset == null)
                {
                    _LeftmostGirderOffset = new BParameter<IBLength>(this, "LeftmostGirderOffset", BParameterSymbol.LeftmostGirderOffset, "GirderSet");
                    _LeftmostGirderOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultLeftmostGirderOffset;
                }
                return _LeftmostGirderOffset;
            }
        }
        BParameter<IBLength> LeftmostGirderOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(LeftmostGirderOffsetParameter))
                    return BParameter<IBLength>.Empty;

                return LeftmostGirderOffsetParameter;
            }
        }
        /// <summary>
        /// Lazily built on first access with the default rightmost offset in the "GirderSet" group.
        /// </summary>
        BParameter<IBLength> RightmostGirderOffsetParameter
        {
            get
            {
                if (_RightmostGirderOffset == null)
                {
                    _RightmostGirderOffset = new BParameter<IBLength>(this, "RightmostGirderOffset", BParameterSymbol.RightmostGirderOffset, "GirderSet");
                    _RightmostGirderOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultRightmostGirderOffset;
                }
                return _RightmostGirderOffset;
            }
        }
        BParameter<IBLength> RightmostGirderOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(RightmostGirderOffsetParameter))
                    return BParameter<IBLength>.Empty;

                return RightmostGirderOffsetParameter;
            }
        }
        /// <summary>
        /// Read-only and given no default, so its value is whatever is assigned through
        /// GirderDistanceOnSupport; it uses the ElementDistanceOnSupport symbol.
        /// </summary>
        BParameter<IBLength> GirderDistanceOnSupportParameter
        {
            get
            {
                if (_GirderDistanceOnSupport == null)
                {
                    _GirderDistanceOnSupport = new BParameter<IBLength>(this, "GirderDistanceOnSupport", 
                        BParameterSymbol.ElementDistanceOnSupport, "GirderSet");
                    _GirderDistanceOnSupport.ReadOnly = true;
                }
                return _GirderDistanceOnSupport;
            }
        }
        BParameter<IBLength> GirderDistanceOnSupportParamId
        {
            get
            {
                if (!Parameters.Contains(GirderDistanceOnSupportParameter))
                    return BParameter<IBLength>.Empty;

                return GirderDistanceOnSupportParameter;
            }
        }
        /// <summary>
        /// Built once with the default girder count and a validator that rejects any value below 1:
        /// 0 or -2 fail, while 1 passes. The inner return has the same result as the outer one.
        /// </summary>
        BParameter<IBNumber> NOfGirdersParameter
        {
            get
            {
                if (_NGirders == null)
                {
                    _NGirders = new BParameter<IBNumber>(this, "NGirders", BParameterSymbol.NGirders, "GirderSet");
                    _NGirders.Value = BDefaultValue.Bridge.BGirderSet.DefaultNumberOfGirders;
                    _NGirders.AddValidationFunction((sender, val) =>
                    {
                        if (val < 1)
                            return false;
                        return true;
                    });
                    return _NGirders;
                }
                return _NGirders;
            }
        }
        BParameter<IBNumber> NGirdersParamId
        {
            get
            {
                if (!Parameters.Contains(NOfGirdersParameter))
                    return BParameter<IBNumber>.Empty;

                return NOfGirdersParameter;
            }
        }
        BGirderSet GirderSetOwner
        {
            get
            {
                return _GirderSetOwner;
            }
        }

        public double GirderEndOffset
        {
            get
            {
                return GirderEndOffsetParamId.Value;
            }
            set
            {
                GirderEndOffsetParamId.Value = value;
            }
        }
        public double LeftmostGirderOffset
        {
            get
            {
                return LeftmostGirderOffsetParamId.Value;
            }
            set
            {
                LeftmostGirderOffsetParamId.Value = value;
            }
        }
        public double RightmostGirderOffset
        {
            get
            {
                return RightmostGirderOffsetParamId.Value;
            }
            set
            {
                RightmostGirderOffsetParamId.Value = value;
            }
        }
        public double GirderDistanceOnSupport
        {
            get
            {
                return GirderDistanceOnSupportParamId.Value;
            }
            set
            {
                GirderDistanceOnSupportParamId.Value = value;
            }
        }
        /// <summary>
        /// Casts the stored parameter value to int; both get and set go through NGirdersParamId, so
        /// they fall back to Empty when the parameter is not registered.
        /// </summary>
        public int NOfGirders
        {
            get
            {
                return (int)NGirdersParamId.Value;
            }
            set
            {
                NGirdersParamId.Value = value;
            }
        }

        #region serialization & deserialization
        /// <summary>
        /// Adds the owning girder set's ID and the abutment side after the base data; this throws
        /// if _GirderSetOwner is null.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("GirderSetPropertyName", _GirderSetOwner.ID);
            info.AddValue("AbutmentSidePropertyName", _AbutmentSide);
        }
        #endregion
        /// <summary>
        /// Yields the five parameters in a fixed order, and enumerating it triggers the lazy
        /// creation of each one. The Distance parameter comes last and is read-only.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            #region My parameters
            yield return GirderEndOffsetParameter;
            yield return NOfGirdersParameter;
            yield return LeftmostGirderOffsetParameter;
            yield return RightmostGirderOffsetParameter;
            yield return GirderDistanceOnSupportParameter;
            #endregion

            yield break;
        }
    }

    /// <summary>
    /// View of a girder set at a pier; besides the shared layout values, it carries a span
    /// distance, a cap thickness taken from the pier, and a bearing offset.
    /// </summary>
    [Serializable]
    public class BGirderGroupViewOnPier : BGirderGroupView
    {
        BParameter<IBLength> _GirderEndOffset;
        BParameter<IBLength> _LeftmostGirderOffset;
        BParameter<IBLength> _RightmostGirderOffset;
        BParameter<IBLength> _GirderDistanceOnSupport;
        BParameter<IBLength> _GirderDistanceOnSpan;
        BParameter<IBNumber> _NGirders;
        BParameter<IBLength> _PierCapThickness;
        BParameter<IBLength> _BearingOffset;
        BGirderSet _GirderSetOwner;

        /// <summary>
        /// By the time _GirderSetOwner is set here, the base constructor has already run the
        /// ReadParametersFromSupport override below, which reads the pier's Depth.
        /// </summary>
        public BGirderGroupViewOnPier(BBridge bridge, BGirderSet bs, BPier pier)
            : base(bridge, pier)
        {
            _GirderSetOwner = bs;
        }


        /// <summary>
        /// Restores only the owning girder set; unlike the abutment view there is no side to read.
        /// </summary>
        public BGirderGroupViewOnPier(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            string girderSetName = info.GetString("GirderSetPropertyName");

            _GirderSetOwner = this.Bridge.GetElementByID(girderSetName) as BGirderSet;
        }

        BParameter<IBLength> GirderEndOffsetParameter
        {
            get
            {
                if (_GirderEndOffset == null)
                {
                    _GirderEndOffset = new BParameter<IBLength>(this, "GirderEndOffset", BParameterSymbol.GirderEndOffset, "GirderDimensions");
                    _GirderEndOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultGirderEndOffset;
                }
                return _GirderEndOffset;
            }
        }
        BParameter<IBLength> GirderEndOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(GirderEndOffsetParameter))
                    return BParameter<IBLength>.Empty;

                return GirderEndOffsetParameter;
            }
        }
        BParameter<IBLength> LeftmostGirderOffsetParameter
        {
            get
            {
                if (_LeftmostGirderOffset == null)
                {
                    _LeftmostGirderOffset = new BParameter<IBLength>(this, "LeftmostGirderOffset", BParameterSymbol.LeftmostGirderOffset, "GirderSet");
                    _LeftmostGirderOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultLeftmostGirderOffset;
                }
                return _LeftmostGirderOffset;
            }
        }
        BParameter<IBLength> LeftmostGirderOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(LeftmostGirderOffsetParameter))
                    return BParameter<IBLength>.Empty;

                return LeftmostGirderOffsetParameter;
            }
        }
        BParameter<IBLength> RightmostGirderOffsetParameter
        {
            get
            {
                if (_RightmostGirderOffset == null)
                {
                    _RightmostGirderOffset = new BParameter<IBLength>(this, "RightmostGirderOffset", BParameterSymbol.RightmostGirderOffset, "GirderSet");
                    _RightmostGirderOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultRightmostGirderOffset;
                }
                return _RightmostGirderOffset;
            }
        }
        BParameter<IBLength> RightmostGirderOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(RightmostGirderOffsetParameter))
                    return BParameter<IBLength>.Empty;

                return RightmostGirderOffsetParameter;
            }
        }
        BParameter<IBLength> GirderDistanceOnSupportParameter
        {
            get
            {
                if (_GirderDistanceOnSupport == null)
                {
                    _GirderDistanceOnSupport = new BParameter<IBLength>(this, "GirderDistanceOnSupport", BParameterSymbol.ElementDistanceOnSupport,"GirderSet");
                    _GirderDistanceOnSupport.ReadOnly = true;
                }
                return _GirderDistanceOnSupport;
            }
        }
        BParameter<IBLength> GirderDistanceOnSupportParamId
        {
            get
            {
                if (!Parameters.Contains(GirderDistanceOnSupportParameter))
                    return BParameter<IBLength>.Empty;

                return GirderDistanceOnSupportParameter;
            }
        }
        /// <summary>
        /// Registered under the name "ElementDistanceOnSpan" and read-only, with its display Text
        /// taken from the localized string resources rather than from the name.
        /// </summary>
        BParameter<IBLength> GirderDistanceOnSpanParameter
        {
            get
            {
                if (_GirderDistanceOnSpan == null)
                {
                    _GirderDistanceOnSpan = new BParameter<IBLength>(this, "ElementDistanceOnSpan", BParameterSymbol.ElementDistanceOnSpan, "GirderSet");
                    _GirderDistanceOnSpan.ReadOnly = true;
                    _GirderDistanceOnSpan.Text = REX.Bridges.Common.Resources.Strings.Bridge.BParameterName_GirderDistanceOnSpan;
                }
                return _GirderDistanceOnSpan;
            }
        }
        BParameter<IBLength> GirderDistanceOnSpanParamId
        {
            get
            {
                if (!Parameters.Contains(GirderDistanceOnSpanParameter))
                    return BParameter<IBLength>.Empty;

                return GirderDistanceOnSpanParameter;
            }
        }
        BParameter<IBNumber> NOfGirdersParameter
        {
            get
            {
                if (_NGirders == null)
                {
                    _NGirders = new BParameter<IBNumber>(this, "NGirders", BParameterSymbol.NGirders, "GirderSet");
                    _NGirders.Value = BDefaultValue.Bridge.BGirderSet.DefaultNumberOfGirders;
                    _NGirders.AddValidationFunction((sender, val) =>
                    {
                        if (val < 1)
                            return false;
                        return true;
                    });
                    return _NGirders;
                }
                return _NGirders;
            }
        }
        BParameter<IBNumber> NGirdersParamId
        {
            get
            {
                if (!Parameters.Contains(NOfGirdersParameter))
                    return BParameter<IBNumber>.Empty;

                return NOfGirdersParameter;
            }
        }
        /// <summary>
        /// Read-only and given no default; its value comes only from the pier's Depth, through
        /// ReadParametersFromSupport and OnSupportPropertyChanged.
        /// </summary>
        BParameter<IBLength> PierCapThicknessParameter
        {
            get
            {
                if (_PierCapThickness == null)
                {
                    _PierCapThickness = new BParameter<IBLength>(this, "PierCapThickness", BParameterSymbol.PierCapThickness, "GirderSet");
                    _PierCapThickness.ReadOnly = true;
                    return _PierCapThickness;
                }
                return _PierCapThickness;
            }
        }
        BParameter<IBLength> PierCapThicknessParamId
        {
            get
            {
                if (!Parameters.Contains(PierCapThicknessParameter))
                    return BParameter<IBLength>.Empty;

                return PierCapThicknessParameter;
            }
        }
        /// <summary>
        /// Lazily built on first access with the default bearing offset from the support centre
        /// line.
        /// </summary>
        BParameter<IBLength> BearingOffsetFromSupportCLParameter
        {
            get
            {
                if (_BearingOffset == null)
                {
                    _BearingOffset = new BParameter<IBLength>(this, "BearingOffsetFromSupportCL", BParameterSymbol.BearingOffsetFromSupportCL, "GirderSet");
                    _BearingOffset.Value = BDefaultValue.Bridge.BGirderSet.DefaultBearingOffsetFromSupportCL;
                }
                return _BearingOffset;
            }
        }
        /// <summary>
        /// The public BearingOffsetFromSupportCL property goes through this accessor, so when the
        /// parameter is not in Parameters, both get and set fall back to Empty.
        /// </summary>
        BParameter<IBLength> BearingOffsetParamId
        {
            get
            {
                if (!Parameters.Contains(BearingOffsetFromSupportCLParameter))
                    return BParameter<IBLength>.Empty;

                return BearingOffsetFromSupportCLParameter;
            }
        }
        BGirderSet GirderSetOwner
        {
            get
            {
                return _GirderSetOwner;
            }
        }

        public double GirderEndOffset
        {
            get
            {
                return GirderEndOffsetParamId.Value;
            }
            set
            {
                GirderEndOffsetParamId.Value = value;
            }
        }
        public double LeftmostGirderOffset
        {
            get
            {
                return LeftmostGirderOffsetParamId.Value;
            }
            set
            {
                LeftmostGirderOffsetParamId.Value = value;
            }
        }
        public double RightmostGirderOffset
        {
            get
            {
                return RightmostGirderOffsetParamId.Value;
            }
            set
            {
                RightmostGirderOffsetParamId.Value = value;
            }
        }
        public double GirderDistanceOnSupport
        {
            get
            {
                return GirderDistanceOnSupportParamId.Value;
            }
            set
            {
                GirderDistanceOnSupportParamId.Value = value;
            }
        }
        public double GirderDistanceOnSpan
        {
            get
            {
                return GirderDistanceOnSpanParamId.Value;
            }
            set
            {
                GirderDistanceOnSpanParamId.Value = value;
            }
        }
        public double BearingOffsetFromSupportCL
        {
            get
            {
                return BearingOffsetParamId.Value;
            }
            set
            {
                BearingOffsetParamId.Value = value;
            }
        }
        /// <summary>
        /// Same cast-to-int access as in the abutment view, backed by the validated NGirders
        /// parameter.
        /// </summary>
        public int NOfGirders
        {
            get
            {
                return (int)NGirdersParamId.Value;
            }
            set
            {
                NGirdersParamId.Value = value;
            }
        }
        
        /// <summary>
        /// Reacts only to a property name of "Pier_Depth" and copies the pier's current Depth into
        /// the cap thickness; every other change is ignored. The as BPier cast gives null if the
        /// support is not a pier.
        /// </summary>
        protected override void OnSupportPropertyChanged(PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "Pier_Depth")
            {
                this.PierCapThicknessParamId.Value = ((this.Support as BPier).Depth);
            }
        }

        /// <summary>
        /// Seeds the cap thickness from the pier's Depth when the view is created; if the parameter
        /// is not yet in Parameters, the write goes to Empty rather than to _PierCapThickness.
        /// </summary>
        protected override void ReadParametersFromSupport()
        {
            base.ReadParametersFromSupport();
            this.PierCapThicknessParamId.Value = ((this.Support as BPier).Depth);
        }

        
        

        #region serialization & deserialization
        /// <summary>
        /// Adds only the owning girder set's ID on top of the base data; the matching key is read
        /// in the deserialization constructor.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("GirderSetPropertyName", _GirderSetOwner.ID);
        }
        #endregion
        /// <summary>
        /// Yields the eight parameters in a fixed order; enumerating them creates any that do not
        /// yet exist.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            #region My parameters
            yield return GirderEndOffsetParameter;
            yield return NOfGirdersParameter;
            yield return LeftmostGirderOffsetParameter;
            yield return RightmostGirderOffsetParameter;
            yield return GirderDistanceOnSupportParameter;
            yield return GirderDistanceOnSpanParameter;
            yield return PierCapThicknessParameter;
            yield return BearingOffsetFromSupportCLParameter;
            #endregion

            yield break;
        }
    }
}
