/*
 * Models a bridge element that spans from a front support to a back support and takes its geometry
 * from them. Each dimension is a lazily created, hidden BParameter that is exposed only when the
 * element's Parameters collection holds it, and the double properties read and write through those
 * wrappers. Assigning a support unhooks the previous support's ParameterChanged, hooks the new one
 * and recomputes the end station as support station plus offset, so later edits to the support
 * flow into the span. End points come from road cross-sections at the end stations, raised by the
 * bridge's top offset, and the straight line between them yields side offsets, the location curve
 * and the end height.
 */
using System;
using System.Collections.Generic;
using System.Text;
using REX.Bridges.Common.Geometry;
using System.Runtime.Serialization;

namespace REX.Bridges.Common.Bridge
{
    [Serializable]
    public class BSpannedElement : BElement
    {
        /// <summary>
        /// Each support's Changing and Changed events fire after the matching virtual On...Changing
        /// or On...Changed hook has run, so subscribers see the element already unhooked from the
        /// old support or hooked to the new one.
        /// </summary>
        public event EventHandler FrontSupportChanged;
        public event EventHandler FrontSupportChanging;

        public event EventHandler BackSupportChanged;
        public event EventHandler BackSupportChanging;

        /// <summary>
        /// Both supports are assigned through their property setters, not the fields, so the change
        /// hooks run: the element subscribes to each support's ParameterChanged and syncs its end
        /// stations. The front support is handled first, then the back.
        /// </summary>
        public BSpannedElement(BBridge bridge, BSupport frontSupport, BSupport backSupport)
            : base(bridge)
        {
            FrontSupport = frontSupport;
            BackSupport = backSupport;
        }

        /// <summary>
        /// Rebuilds the support links from the IDs that GetObjectData saved, looking them up in the
        /// bridge that the base constructor restored. An ID that resolves to an element other than
        /// a BSupport leaves that side null because of the "as" cast.
        /// </summary>
        protected BSpannedElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            string frontSupportID = info.GetString("FrontSupportID");
            string backSupportID = info.GetString("BackSupportID");

            BSupport frontSupport = this.Bridge.GetElementByID(frontSupportID) as BSupport;
            BSupport backSupport = this.Bridge.GetElementByID(backSupportID) as BSupport;

            // The supports are assigned through the properties so the subscription and station
            // sync run here too, exactly as in the public constructor.
            this.FrontSupport = frontSupport;
            this.BackSupport = backSupport;
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // A support that is null (as after a load that did not find it) writes no ID, and the
            // element is loaded again without it.
            info.AddValue("FrontSupportID", this.FrontSupport != null ? this.FrontSupport.ID : null);
            info.AddValue("BackSupportID", this.BackSupport != null ? this.BackSupport.ID : null);
        }

        /// <summary>
        /// Backing fields for the twelve dimension parameters; each stays null until its ...Core
        /// property is first read, and then holds the one instance that is reused from then on.
        /// </summary>
        private BParameter<IBLength> frontEndOffsetParameter;
        private BParameter<IBLength> backEndOffsetParameter;
        private BParameter<IBAngle> backAzimuthParameter;
        private BParameter<IBLength> backOffsetFromSupportStationParameter;
        private BParameter<IBLength> backSideOffsetParameterCore;
        private BParameter<IBAngle> backSkewAngleParameterCore;
        private BParameter<IBStation> backStationParameterCore;
        private BParameter<IBAngle> frontAzimuthParameterCore;
        private BParameter<IBLength> frontOffsetFromSupportStationParameterCore;
        private BParameter<IBLength> frontSideOffsetParameterCore;
        private BParameter<IBAngle> frontSkewAngleParameterCore;
        private BParameter<IBStation> frontStationParameterCore;

        /// <summary>
        /// Keeps the front station equal to the front support's station plus the front offset. For
        /// example, a support at station 100 with offset 2.5 gives FrontStation 102.5. Nothing is
        /// written while Initializing is set.
        /// </summary>
        private void SyncFrontStationWithSupportAndOffsetFromSupportStation()
        {
            if (!this.Initializing)
            {
                // FrontSupport is read without a null check, so this line needs a support to be
                // assigned.
                this.FrontStation = this.FrontSupport.Station + this.FrontOffsetFromSupportStation;
            }
        }

        /// <summary>
        /// Mirror of the front sync for the back end: BackStation becomes BackSupport.Station +
        /// BackOffsetFromSupportStation, skipped while Initializing is set.
        /// </summary>
        private void SyncBackStationWithSupportAndOffsetFromSupportStation()
        {
            if (!this.Initializing)
            {
                this.BackStation = this.BackSupport.Station + this.BackOffsetFromSupportStation;
            }
        }

        /// <summary>
        /// Yields the twelve dimension parameters in a fixed order (front azimuth, skew, station,
        /// side offset, the same four for the back, then both offsets from the support station and
        /// both end offsets), followed by whatever a subclass adds. It reads the ...Core
        /// properties, so enumerating creates every parameter.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            yield return this.FrontAzimuthParameterCore;
            yield return this.FrontSkewAngleParameterCore;
            yield return this.FrontStationParameterCore;
            yield return this.FrontSideOffsetParameterCore;
            yield return this.BackAzimuthParameterCore;
            yield return this.BackSkewAngleParameterCore;
            yield return this.BackStationParameterCore;
            yield return this.BackSideOffsetParameterCore;
            yield return this.FrontOffsetFromSupportStationParameterCore;
            yield return this.BackOffsetFromSupportStationParameterCore;
            yield return this.FrontEndOffsetParameterCore;
            yield return this.BackEndOffsetParameterCore;

            // Subclass parameters always come after the twelve shared ones, so a derived type can
            // only append and cannot reorder them.
            foreach (IBParameter item in this.OnGetParameters())
            {
                yield return item;
            }
        }

        /// <summary>
        /// Extension point for subclasses to add their own parameters; the default adds none.
        /// </summary>
        protected virtual IEnumerable<IBParameter> OnGetParameters()
        {
            yield break;
        }

        /// <summary>
        /// Runs the virtual hook first, so the old support is unsubscribed before any
        /// FrontSupportChanging handler runs; the event is raised only when raiseEvent is true.
        /// </summary>
        private void FrontSupport_ChangingMethod(bool raiseEvent)
        {
            this.OnFrontSupportChanging();
            if (raiseEvent)
            {
                EventHandler handler = this.FrontSupportChanging;
                if (handler != null)
                {
                    handler(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Called while the field still holds the old support, so the unsubscribe targets the
        /// support being replaced. Removing a newly built delegate works because delegate equality
        /// compares target and method.
        /// </summary>
        protected virtual void OnFrontSupportChanging()
        {
            if (this.FrontSupport != null)
            {
                this.FrontSupport.ParameterChanged -= new EventHandler<BElementParameterChangedEventArgs>(FrontSupport_ParameterChanged);
            }
        }

        /// <summary>
        /// Called after the field holds the new support: the hook runs first, then
        /// FrontSupportChanged is raised if raiseEvent is true.
        /// </summary>
        private void FrontSupport_ChangedMethod(bool raiseEvent)
        {
            this.OnFrontSupportChanged();
            if (raiseEvent)
            {
                EventHandler handler = this.FrontSupportChanged;
                if (handler != null)
                {
                    handler(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// When the new support is null nothing happens, so the span keeps its last station and is
        /// not tied to any support.
        /// </summary>
        protected virtual void OnFrontSupportChanged()
        {
            if (this.FrontSupport != null)
            {
                this.Station = this.FrontSupport.Station;
                this.FrontSkewAngle = this.FrontSupport.SkewAngle;
                // Subscribing before the sync means later Station or SkewAngle edits on the
                // support reach FrontSupport_ParameterChanged; the property setter's equality
                // check stops the same support from being subscribed twice.
                this.FrontSupport.ParameterChanged += new EventHandler<BElementParameterChangedEventArgs>(FrontSupport_ParameterChanged);
                // Overrides the plain support station with support station plus offset; see the
                // sync method for the arithmetic.
                this.SyncFrontStationWithSupportAndOffsetFromSupportStation();
            }
        }

        /// <summary>
        /// Routes support changes by parameter name: "SkewAngle" goes to the FrontSkewAngle setter
        /// and "Station" re-runs the front station sync. Any other parameter name is ignored.
        /// </summary>
        private void FrontSupport_ParameterChanged(object sender, BElementParameterChangedEventArgs e)
        {
            if (e.Parameter.BridgeName == "SkewAngle")
            {
                this.FrontSkewAngle = this.FrontSupport.SkewAngle;
            }
            else if (e.Parameter.BridgeName == "Station")
            {
                this.SyncFrontStationWithSupportAndOffsetFromSupportStation();
            }
        }

        /// <summary>
        /// Back-end counterpart of FrontSupport_ChangingMethod: the hook unsubscribes the old back
        /// support, then BackSupportChanging is raised if raiseEvent is true.
        /// </summary>
        private void BackSupport_ChangingMethod(bool raiseEvent)
        {
            this.OnBackSupportChanging();
            if (raiseEvent)
            {
                EventHandler handler = this.BackSupportChanging;
                if (handler != null)
                {
                    handler(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Runs before the field is replaced, so the old back support is the one unsubscribed.
        /// </summary>
        protected virtual void OnBackSupportChanging()
        {
            if (this.BackSupport != null)
            {
                this.BackSupport.ParameterChanged -= new EventHandler<BElementParameterChangedEventArgs>(BackSupport_ParameterChanged);
            }
        }

        /// <summary>
        /// Back-end counterpart of FrontSupport_ChangedMethod: the hook hooks the new back support,
        /// then BackSupportChanged is raised if raiseEvent is true.
        /// </summary>
        private void BackSupport_ChangedMethod(bool raiseEvent)
        {
            this.OnBackSupportChanged();
            if (raiseEvent)
            {
                EventHandler handler = this.BackSupportChanged;
                if (handler != null)
                {
                    handler(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Copies the support station and skew, subscribes, then syncs, so BackStation ends up as
        /// support station plus BackOffsetFromSupportStation.
        /// </summary>
        protected virtual void OnBackSupportChanged()
        {
            if (this.BackSupport != null)
            {
                this.BackStation = this.BackSupport.Station;
                this.BackSkewAngle = this.BackSupport.SkewAngle;
                this.BackSupport.ParameterChanged += new EventHandler<BElementParameterChangedEventArgs>(BackSupport_ParameterChanged);
                this.SyncBackStationWithSupportAndOffsetFromSupportStation();
            }
        }

        /// <summary>
        /// Same name-based routing as the front handler, applied to the back skew angle and the
        /// back station sync.
        /// </summary>
        private void BackSupport_ParameterChanged(object sender, BElementParameterChangedEventArgs e)
        {
            if (e.Parameter.BridgeName == "SkewAngle")
            {
                this.BackSkewAngle = this.BackSupport.SkewAngle;
            }
            else if (e.Parameter.BridgeName == "Station")
            {
                this.SyncBackStationWithSupportAndOffsetFromSupportStation();
            }
        }

        /// <summary>
        /// Builds a multi-line text report: the base element's dump, the support names, the end
        /// stations and points, the skew and the front support's right alignment offset. Every
        /// point is recomputed from the current geometry as it is printed.
        /// </summary>
        public override string DumpInformation()
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendLine(base.DumpInformation());
            sb.AppendLine("Front support = " + this.FrontSupport.Name);
            sb.AppendLine("Back support = " + this.BackSupport.Name);
            sb.AppendLine("--------------");
            sb.AppendLine("Front station = " + this.FrontStation);
            sb.AppendLine("Front point = " + this.FrontPoint);
            sb.AppendLine("Front end point = " + this.FrontEndPoint);
            sb.AppendLine("Back station  = " + this.BackStation);
            sb.AppendLine("Back point = " + this.BackPoint);
            sb.AppendLine("Back end point = " + this.BackEndPoint);
            sb.AppendLine("SkewAngle = " + this.SkewAngle);
            sb.AppendLine("Right Aligment Offset = " + this.FrontSupport.RightAlignmentOffset);

            return sb.ToString();
        }

        /// <summary>
        /// Looks up the road cross-section at the given station and skew, then defers to the
        /// cross-section overload, so overriding that overload changes both.
        /// </summary>
        public virtual double GetSideOffset(double station, double skewAngle)
        {
            BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(station, skewAngle);
            double result = this.GetSideOffset(crossSection);
            return result;
        }

        /// <summary>
        /// Finds where the span's front-to-back line crosses the cross-section plane, maps that
        /// point back into the cross-section's local frame, and returns its Y, the sideways
        /// position across the road.
        /// </summary>
        public virtual double GetSideOffset(BCrossSection crossSection)
        {
            BXyz linePoint = this.GetPoint(crossSection);
            return crossSection.TransformBack(linePoint).Y;
        }

        /// <summary>
        /// Convenience overload that builds the cross-section from the station and skew before
        /// delegating.
        /// </summary>
        public virtual BXyz GetPoint(double station, double skewAngle)
        {
            BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(station, skewAngle);
            BXyz result = this.GetPoint(crossSection);
            return result;
        }

        /// <summary>
        /// Defaults to the front-to-back line intersection; subclasses can override this without
        /// changing GetLinePoint.
        /// </summary>
        public virtual BXyz GetPoint(BCrossSection crossSection)
        {
            BXyz result = this.GetLinePoint(crossSection);
            return result;
        }

        /// <summary>
        /// The span covers its stations widened by the end offsets. For example, front 100 with
        /// FrontEndOffset 0.5 and back 130 with BackEndOffset 0.5 covers 99.5 to 130.5 inclusive.
        /// Stations outside that range fall back to the base test. The range assumes FrontStation
        /// is not greater than BackStation.
        /// </summary>
        public override bool IsOnStation(double station, double skewAngle)
        {
            if (station >= this.FrontStation - this.FrontEndOffset && station <= this.BackStation + this.BackEndOffset)
            {
                return true;
            }

            return base.IsOnStation(station, skewAngle);
        }

        /// <summary>
        /// True only when the cross-section's station lies on the span and the given side offset
        /// matches the span's own offset at that section within 0.1, as BComparer.Equals measures
        /// it.
        /// </summary>
        public virtual bool IsOnCrossSection(BCrossSection crossSection, double sideOffset)
        {
            // The side offset is computed before the station test, so the line intersection runs
            // even for sections off the span.
            double cSSideOffset = this.GetSideOffset(crossSection);
            if (this.IsOnStation(crossSection.Station, crossSection.SkewAngle)
                && BComparer.Equals(sideOffset, cSSideOffset, 0.1))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Returns BParameter&lt;IBLength&gt;.Empty unless the Parameters collection contains the
        /// real parameter, so FrontEndOffset reads and writes go through that placeholder on
        /// elements that do not expose it. The other non-Core parameter properties below follow the
        /// same pattern.
        /// </summary>
        protected BParameter<IBLength> FrontEndOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.FrontEndOffsetParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.FrontEndOffsetParameterCore;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "FrontEndOffset" length parameter in the "Dimensions" group
        /// the first time it is read.
        /// </summary>
        private BParameter<IBLength> FrontEndOffsetParameterCore
        {
            get
            {
                if (this.frontEndOffsetParameter == null)
                {
                    this.frontEndOffsetParameter = new BParameter<IBLength>(this, "FrontEndOffset", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontEndOffset, "Dimensions");
                    this.frontEndOffsetParameter.Visible = false;
                }

                return this.frontEndOffsetParameter;
            }
        }

        /// <summary>
        /// Exposes the back end offset parameter only when Parameters contains it, otherwise
        /// BParameter&lt;IBLength&gt;.Empty.
        /// </summary>
        protected BParameter<IBLength> BackEndOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.BackEndOffsetParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.BackEndOffsetParameterCore;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "BackEndOffset" length parameter.
        /// </summary>
        private BParameter<IBLength> BackEndOffsetParameterCore
        {
            get
            {
                if (this.backEndOffsetParameter == null)
                {
                    this.backEndOffsetParameter = new BParameter<IBLength>(this, "BackEndOffset", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackEndOffset, "Dimensions");
                    this.backEndOffsetParameter.Visible = false;
                }

                return this.backEndOffsetParameter;
            }
        }

        /// <summary>
        /// Same contains-or-Empty gate as above, written with the branches the other way round.
        /// </summary>
        protected BParameter<IBAngle> BackAzimuthParameter
        {
            get
            {
                if (this.Parameters.Contains(this.BackAzimuthParameterCore))
                {
                    return this.BackAzimuthParameterCore;
                }
                else
                {
                    return BParameter<IBAngle>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "BackAzimuth" angle parameter.
        /// </summary>
        private BParameter<IBAngle> BackAzimuthParameterCore
        {
            get
            {
                if (this.backAzimuthParameter == null)
                {
                    this.backAzimuthParameter = new BParameter<IBAngle>(this, "BackAzimuth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackAzimuth, "Dimensions");
                    this.backAzimuthParameter.Visible = false;
                }

                return this.backAzimuthParameter;
            }
        }

        /// <summary>
        /// Gate for the back offset from the support station; when the parameter is absent,
        /// BackOffsetFromSupportStation resolves through BParameter&lt;IBLength&gt;.Empty.
        /// </summary>
        protected BParameter<IBLength> BackOffsetFromSupportStationParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.BackOffsetFromSupportStationParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.BackOffsetFromSupportStationParameterCore;
                }
            }
        }

        /// <summary>
        /// Besides creating the parameter, this wiring makes it drive BackStation: it adds a
        /// maximum-length validation and re-syncs the back station on each value change. The wiring
        /// is done once, on first access.
        /// </summary>
        private BParameter<IBLength> BackOffsetFromSupportStationParameterCore
        {
            get
            {
                if (this.backOffsetFromSupportStationParameter == null)
                {
                    this.backOffsetFromSupportStationParameter = new BParameter<IBLength>(this, "BackOffsetFromSupportStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackOffsetFromSupportStation, "Dimensions");
                    this.backOffsetFromSupportStationParameter.Visible = false;
                    this.backOffsetFromSupportStationParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(backOffsetFromSupportStationParameter));
                    // Writing BackOffsetFromSupportStation through the real parameter therefore
                    // moves BackStation at once, as long as Initializing is not set.
                    this.backOffsetFromSupportStationParameter.ValueChanged += delegate { this.SyncBackStationWithSupportAndOffsetFromSupportStation(); };
                }

                return this.backOffsetFromSupportStationParameter;
            }
        }

        /// <summary>
        /// Virtual so a subclass can replace how the back side offset parameter is exposed; the
        /// default uses the contains-or-Empty gate.
        /// </summary>
        protected virtual BParameter<IBLength> BackSideOffsetParameter
        {
            get
            {
                if (this.Parameters.Contains(this.BackSideOffsetParameterCore))
                {
                    return this.BackSideOffsetParameterCore;
                }
                else
                {
                    return BParameter<IBLength>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "BackSideOffset" length parameter; virtual so subclasses can
        /// supply their own.
        /// </summary>
        protected virtual BParameter<IBLength> BackSideOffsetParameterCore
        {
            get
            {
                if (this.backSideOffsetParameterCore == null)
                {
                    this.backSideOffsetParameterCore = new BParameter<IBLength>(this, "BackSideOffset", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackSideOffset, "Dimensions");
                    this.backSideOffsetParameterCore.Visible = false;
                }

                return this.backSideOffsetParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the back skew angle parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> BackSkewAngleParameter
        {
            get
            {
                if (this.Parameters.Contains(this.BackSkewAngleParameterCore))
                {
                    return this.BackSkewAngleParameterCore;
                }
                else
                {
                    return BParameter<IBAngle>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "BackSkewAngle" angle parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> BackSkewAngleParameterCore
        {
            get
            {
                if (this.backSkewAngleParameterCore == null)
                {
                    this.backSkewAngleParameterCore = new BParameter<IBAngle>(this, "BackSkewAngle", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackSkewAngle, "Dimensions");
                    this.backSkewAngleParameterCore.Visible = false;
                }

                return this.backSkewAngleParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the back station parameter, which backs BackStation.
        /// </summary>
        protected virtual BParameter<IBStation> BackStationParameter
        {
            get
            {
                if (this.Parameters.Contains(this.BackStationParameterCore))
                {
                    return this.BackStationParameterCore;
                }
                else
                {
                    return BParameter<IBStation>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "BackStation" station parameter.
        /// </summary>
        protected virtual BParameter<IBStation> BackStationParameterCore
        {
            get
            {
                if (this.backStationParameterCore == null)
                {
                    this.backStationParameterCore = new BParameter<IBStation>(this, "BackStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementBackStation, "Dimensions");
                    this.backStationParameterCore.ValueChanged += delegate { };
                    this.backStationParameterCore.Visible = false;
                }

                return this.backStationParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the front azimuth parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> FrontAzimuthParameter
        {
            get
            {
                if (this.Parameters.Contains(this.FrontAzimuthParameterCore))
                {
                    return this.FrontAzimuthParameterCore;
                }
                else
                {
                    return BParameter<IBAngle>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "FrontAzimuth" angle parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> FrontAzimuthParameterCore
        {
            get
            {
                if (this.frontAzimuthParameterCore == null)
                {
                    this.frontAzimuthParameterCore = new BParameter<IBAngle>(this, "FrontAzimuth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontAzimuth, "Dimensions");
                    this.frontAzimuthParameterCore.Visible = false;
                }

                return this.frontAzimuthParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the front offset from the support station.
        /// </summary>
        protected virtual BParameter<IBLength> FrontOffsetFromSupportStationParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.FrontOffsetFromSupportStationParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.FrontOffsetFromSupportStationParameterCore;
                }
            }
        }

        /// <summary>
        /// Like its back counterpart, it adds a maximum-length validation and re-syncs FrontStation
        /// on each value change, so a new offset moves the front end relative to the front support.
        /// </summary>
        protected virtual BParameter<IBLength> FrontOffsetFromSupportStationParameterCore
        {
            get
            {
                if (this.frontOffsetFromSupportStationParameterCore == null)
                {
                    this.frontOffsetFromSupportStationParameterCore = new BParameter<IBLength>(this, "FrontOffsetFromSupportStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontOffsetFromSupportStation, "Dimensions");
                    this.frontOffsetFromSupportStationParameterCore.Visible = false;
                    this.frontOffsetFromSupportStationParameterCore.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(frontOffsetFromSupportStationParameterCore));
                    this.frontOffsetFromSupportStationParameterCore.ValueChanged += delegate { this.SyncFrontStationWithSupportAndOffsetFromSupportStation(); };
                }

                return this.frontOffsetFromSupportStationParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the front side offset parameter.
        /// </summary>
        protected virtual BParameter<IBLength> FrontSideOffsetParameter
        {
            get
            {
                if (this.Parameters.Contains(this.FrontSideOffsetParameterCore))
                {
                    return this.FrontSideOffsetParameterCore;
                }
                else
                {
                    return BParameter<IBLength>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "FrontSideOffset" length parameter.
        /// </summary>
        protected virtual BParameter<IBLength> FrontSideOffsetParameterCore
        {
            get
            {
                if (this.frontSideOffsetParameterCore == null)
                {
                    this.frontSideOffsetParameterCore = new BParameter<IBLength>(this, "FrontSideOffset", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontSideOffset, "Dimensions");
                    this.frontSideOffsetParameterCore.Visible = false;
                }

                return this.frontSideOffsetParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the front skew angle parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> FrontSkewAngleParameter
        {
            get
            {
                if (this.Parameters.Contains(this.FrontSkewAngleParameterCore))
                {
                    return this.FrontSkewAngleParameterCore;
                }
                else
                {
                    return BParameter<IBAngle>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "FrontSkewAngle" angle parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> FrontSkewAngleParameterCore
        {
            get
            {
                if (this.frontSkewAngleParameterCore == null)
                {
                    this.frontSkewAngleParameterCore = new BParameter<IBAngle>(this, "FrontSkewAngle", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontSkewAngle, "Dimensions");
                    this.frontSkewAngleParameterCore.Visible = false;
                }

                return this.frontSkewAngleParameterCore;
            }
        }

        /// <summary>
        /// Contains-or-Empty gate for the front station parameter; it also backs the Station
        /// override.
        /// </summary>
        protected virtual BParameter<IBStation> FrontStationParameter
        {
            get
            {
                if (this.Parameters.Contains(this.FrontStationParameterCore))
                {
                    return this.FrontStationParameterCore;
                }
                else
                {
                    return BParameter<IBStation>.Empty;
                }
            }
        }

        /// <summary>
        /// Lazily creates the hidden "FrontStation" station parameter.
        /// </summary>
        protected virtual BParameter<IBStation> FrontStationParameterCore
        {
            get
            {
                if (this.frontStationParameterCore == null)
                {
                    this.frontStationParameterCore = new BParameter<IBStation>(this, "FrontStation", REX.Bridges.Common.Resources.Strings.BParameterSymbol.SpannedElementFrontStation, "Dimensions");
                    this.frontStationParameterCore.Visible = false;
                }

                return this.frontStationParameterCore;
            }
        }

        /// <summary>
        /// Composes the display name from the span label, the two support names (or "[No support]"
        /// when a support is null), the element type name and a one-based index. For example, Index
        /// 2 between supports named A and B gives "&lt;span label&gt;(A-B), &lt;type&gt; 3".
        /// </summary>
        public override string Name
        {
            get
            {
                string name = REX.Bridges.Common.Resources.Strings.Bridge.ElementName_Span;
                string frontSupportName = this.FrontSupport != null ? this.FrontSupport.Name : "[No support]";
                string backSupportName = this.BackSupport != null ? this.BackSupport.Name : "[No support]";
                return name + "(" + frontSupportName + "-" + backSupportName + "), " + this.ElementTypeName + " " + (this.Index + 1);
            }
        }

        /// <summary>
        /// Empty by default, so the base name ends with the label, a space and the number;
        /// subclasses override this to name their kind.
        /// </summary>
        public virtual string ElementTypeName
        {
            get
            {
                return "";
            }
        }

        /// <summary>
        /// A span always reports false here, and subclasses may override it.
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Sealed as false: a span is always a single element and no subclass can make it a
        /// collection.
        /// </summary>
        public sealed override bool IsCollection
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// The attributes hide Station from property grids and code completion; reading it returns
        /// the front station.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public override double Station
        {
            get
            {
                return this.FrontStationParameter.Value;
            }
            set
            {
            }
        }

        public double BackAzimuth
        {
            get
            {
                return this.BackAzimuthParameter.Value;
            }
            set
            {
            }
        }

        /// <summary>
        /// Writes go through the parameter, whose ValueChanged handler re-syncs BackStation.
        /// </summary>
        public double BackOffsetFromSupportStation
        {
            get
            {
                return this.BackOffsetFromSupportStationParameter.Value;
            }
            set
            {
                this.BackOffsetFromSupportStationParameter.Value = value;
            }
        }

        /// <summary>
        /// Widens the span past its front point: it extends FrontEndPoint and lowers the start of
        /// the IsOnStation range.
        /// </summary>
        public double FrontEndOffset
        {
            get
            {
                return this.FrontEndOffsetParameter.Value;
            }
            set
            {
                this.FrontEndOffsetParameter.Value = value;
            }
        }

        /// <summary>
        /// Widens the span past its back point: it extends BackEndPoint and raises the end of the
        /// IsOnStation range.
        /// </summary>
        public double BackEndOffset
        {
            get
            {
                return this.BackEndOffsetParameter.Value;
            }
            set
            {
                this.BackEndOffsetParameter.Value = value;
            }
        }

        public double BackSkewAngle
        {
            get
            {
                return this.BackSkewAngleParameter.Value;
            }
            set
            {
            }
        }

        /// <summary>
        /// The setter is protected; from outside, BackStation is meant to change through the back
        /// support or BackOffsetFromSupportStation.
        /// </summary>
        public double BackStation
        {
            get
            {
                return this.BackStationParameter.Value;
            }
            protected set
            {
                this.BackStationParameter.Value = value;
            }
        }

        private BSupport backSupport;

        /// <summary>
        /// Assigning a different support runs Changing while the field still holds the old one,
        /// then Changed with the new one. Assigning the same reference does nothing, so the support
        /// is not subscribed twice.
        /// </summary>
        public BSupport BackSupport
        {
            get
            {
                return this.backSupport;
            }
            set
            {
                if (this.backSupport != value)
                {
                    this.BackSupport_ChangingMethod(true);

                    this.backSupport = value;

                    this.BackSupport_ChangedMethod(true);
                }
            }
        }

        public double FrontAzimuth
        {
            get
            {
                return this.FrontAzimuthParameter.Value;
            }
            set
            {
            }
        }

        /// <summary>
        /// Writes go through the parameter, whose ValueChanged handler re-syncs FrontStation.
        /// </summary>
        public double FrontOffsetFromSupportStation
        {
            get
            {
                return this.FrontOffsetFromSupportStationParameter.Value;
            }
            set
            {
                this.FrontOffsetFromSupportStationParameter.Value = value;
            }
        }

        public double FrontSkewAngle
        {
            get
            {
                return this.FrontSkewAngleParameter.Value;
            }
            set
            {
            }
        }

        /// <summary>
        /// Protected setter, used by the front station sync; from outside, FrontStation follows the
        /// front support and FrontOffsetFromSupportStation.
        /// </summary>
        public double FrontStation
        {
            get
            {
                return this.FrontStationParameter.Value;
            }
            protected set
            {
                this.FrontStationParameter.Value = value;
            }
        }

        private BSupport frontSupport;

        /// <summary>
        /// Same guarded Changing, assign, Changed sequence as BackSupport, applied to the front
        /// end.
        /// </summary>
        public BSupport FrontSupport
        {
            get
            {
                return this.frontSupport;
            }
            set
            {
                if (this.frontSupport != value)
                {
                    this.FrontSupport_ChangingMethod(true);

                    this.frontSupport = value;

                    this.FrontSupport_ChangedMethod(true);
                }
            }
        }

        /// <summary>
        /// A new cross-section is fetched from the road on every read, so it always reflects the
        /// current station and skew.
        /// </summary>
        public virtual BCrossSection FrontCrossSection
        {
            get
            {
                BCrossSection result = this.Bridge.RoadWrapper.GetCrossSection(this.FrontStation, this.FrontSkewAngle);
                return result;
            }
        }

        public virtual BCrossSection BackCrossSection
        {
            get
            {
                BCrossSection result = this.Bridge.RoadWrapper.GetCrossSection(this.BackStation, this.BackSkewAngle);
                return result;
            }
        }

        /// <summary>
        /// Virtual so subclasses can compute the side offset instead of storing it in the
        /// parameter.
        /// </summary>
        public virtual double FrontSideOffset
        {
            get
            {
                return this.FrontSideOffsetParameter.Value;
            }
            set
            {
                this.FrontSideOffsetParameter.Value = value;
            }
        }

        public virtual double BackSideOffset
        {
            get
            {
                return this.BackSideOffsetParameter.Value;
            }
            set
            {
                this.BackSideOffsetParameter.Value = value;
            }
        }

        /// <summary>
        /// The road surface point at the front cross-section's side offset, lifted vertically by
        /// FrontTopOffset. It is recomputed on every read.
        /// </summary>
        public virtual BXyz FrontPoint
        {
            get
            {
                BXyz result = this.FrontCrossSection.GetPoint(this.FrontSideOffset);
                result = result.Add(new BXyz(0, 0, this.FrontTopOffset));
                return result;
            }
        }

        /// <summary>
        /// The back counterpart of FrontPoint: the back cross-section point lifted by
        /// BackTopOffset.
        /// </summary>
        public virtual BXyz BackPoint
        {
            get
            {
                BXyz result = this.BackCrossSection.GetPoint(this.BackSideOffset);
                result = result.Add(new BXyz(0, 0, this.BackTopOffset));
                return result;
            }
        }

        /// <summary>
        /// Moves BackEndOffset beyond BackPoint, away from the front. For example, FrontPoint
        /// (10,0,0), BackPoint (0,0,0) and BackEndOffset 2 give unit direction (1,0,0) scaled by
        /// -2, so (-2,0,0).
        /// </summary>
        public virtual BXyz BackEndPoint
        {
            get
            {
                BXyz result;
                result = this.FrontPoint.Subtract(this.BackPoint).Normalized.Multiply(-this.BackEndOffset);
                result = result.Add(this.BackPoint);
                return result;
            }
        }

        /// <summary>
        /// Moves FrontEndOffset beyond FrontPoint along the back-to-front direction. With the same
        /// points and FrontEndOffset 1, the result is (11,0,0).
        /// </summary>
        public virtual BXyz FrontEndPoint
        {
            get
            {
                BXyz result;
                result = this.FrontPoint.Subtract(this.BackPoint).Normalized.Multiply(this.FrontEndOffset);
                result = result.Add(this.FrontPoint);
                return result;
            }
        }

        /// <summary>
        /// The element's placement line runs from the front end point to the back end point, so it
        /// includes both end offsets; a new line is built on each read.
        /// </summary>
        public override BCurve LocationCurve
        {
            get
            {
                BCurve result = new BLine(this.FrontEndPoint, this.BackEndPoint);
                return result;
            }
        }

        /// <summary>
        /// The vertical lift comes from the bridge, which is given this element, the front station,
        /// skew and side offset.
        /// </summary>
        public virtual double FrontTopOffset
        {
            get
            {
                double result = this.Bridge.GetTopOffset(this, this.FrontStation, this.FrontSkewAngle, this.FrontSideOffset);
                return result;
            }
        }

        public virtual double BackTopOffset
        {
            get
            {
                double result = this.Bridge.GetTopOffset(this, this.BackStation, this.BackSkewAngle, this.BackSideOffset);
                return result;
            }
        }

        /// <summary>
        /// Intersects the cross-section, taken as a plane, with the infinite line through
        /// FrontPoint and BackPoint. The end points and end offsets play no part here, so sections
        /// beyond the ends still return a point on the extended line.
        /// </summary>
        public virtual BXyz GetLinePoint(BCrossSection crossSection)
        {
            BXyz p0 = this.FrontPoint;
            BXyz p1 = this.BackPoint;
            BLine line = new BLine(p0, p1);
            BPlane csPlane = crossSection;
            BXyz result = csPlane.GetIntersection(line);
            return result;
        }

        /// <summary>
        /// Builds a new BCrossSections for this element on every read, passing 4 to its
        /// constructor.
        /// </summary>
        public virtual BCrossSections CrossSections
        {
            get
            {
                BCrossSections result = new BCrossSections(this, 4);
                return result;
            }
        }

        public virtual double GetEndHeight(double minHeight)
        {
            /* 
             * The method calculates the "EndHeight" or height of the support points.
             * The points along the element are rotated by the slope between
             * the front and the back point, and the lowest drop below the first
             * rotated point is added to the minimal height.
             */

            List<BXyz> rotatedPoints = new List<BXyz>();
            // The side offsets come from the line intersection, not from FrontSideOffset or
            // BackSideOffset, so both chord ends lie on the span's own line at each end section.
            List<BXyz> points = new List<BXyz>();

            // get frontal and back cross-section
            BCrossSection frontCrossSection = this.Bridge.RoadWrapper.GetCrossSection(this.FrontStation, this.FrontSkewAngle);
            BCrossSection backCrossSection = this.Bridge.RoadWrapper.GetCrossSection(this.BackStation, this.BackSkewAngle);

            // define frontal and back side offset
            double sideOffsetFront = this.GetSideOffset(frontCrossSection);
            double sideOffsetBack = this.GetSideOffset(backCrossSection);

            // get front most and back most support points
            BXyz frontPoint = frontCrossSection.GetPoint(sideOffsetFront);
            BXyz backPoint = backCrossSection.GetPoint(sideOffsetBack);

            // get support (plane) vector
            BXyz vector = frontPoint.Subtract(backPoint);

            // determine the slope angle of the support
            double hypotenuseXY = Math.Sqrt(vector.X * vector.X + vector.Y * vector.Y);
            double extrudedHeight = vector.Z;

            // The chord's elevation angle, negated. For example, a chord of (30, 40, 5) has a
            // horizontal length of 50, so the angle is -atan2(5, 50), about -0.0997 rad.
            double rotateByY = -Math.Atan2(extrudedHeight, hypotenuseXY);

            // Samples at whole station steps starting at FrontStation (100, 101, ... for a span
            // from 100 to 103.5), always at skew 0. When FrontStation is not below BackStation no
            // samples are taken, and the back point alone becomes the first point.
            for (double i = this.FrontStation; i < this.BackStation; i++)
            {
                BCrossSection frontCs = this.Bridge.RoadWrapper.GetCrossSection(i, 0d);
                double sideOffsetCrossSection = this.GetSideOffset(frontCs);
                var point = frontCs.GetPoint(sideOffsetCrossSection);
                points.Add(point);
                rotatedPoints.Add(point.RotateY(rotateByY));
            }

            //get point for the back cross section
            BCrossSection lastCrossSection = this.BackCrossSection;
            double lastSideOffset = this.GetSideOffset(lastCrossSection);
            BXyz backCrossSectionPoint = lastCrossSection.GetPoint(lastSideOffset);
            points.Add(backCrossSectionPoint);
            rotatedPoints.Add(backCrossSectionPoint.RotateY(rotateByY));

            double extHeight = minHeight;
            // Every drop is measured against the first rotated point, the front end whenever the
            // loop ran.
            double firstPointZ = rotatedPoints[0].Z;

            double heightChange = 0, solradex = 0;
            // heightChange starts at 0 and keeps the most negative drop. For example, relative Z
            // values of 0, -0.1 and -0.3 leave -0.3.
            foreach (BXyz tmpPoint in rotatedPoints)
            {
                solradex = tmpPoint.Z - firstPointZ;
                if (solradex < heightChange)
                {
                    heightChange = solradex;
                }
            }
            // Only a drop increases the result: with minHeight 1.2 and a drop of -0.3, the method
            // returns 1.5. If no point lies below the first one, minHeight is returned unchanged.
            if (heightChange < 0)
            {
                extHeight = extHeight - heightChange;
            }

            return extHeight;
        }
    }
}
