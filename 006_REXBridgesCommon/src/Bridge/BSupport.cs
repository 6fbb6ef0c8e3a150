/*
 * Models a bridge support placed on a road alignment. It keeps station, skew angle, azimuth,
 * widths, ground level, height and slopes as lazily created parameters whose change events
 * recompute the dependent values. A station change re-derives azimuth, widths, ground level,
 * cached top and bottom levels and slopes from the road wrapper's cross sections and terrain. Skew
 * angle and azimuth update each other through guarded handlers until they agree within tolerance.
 * Ground level is serialized as a difference from sampled terrain and rebuilt from it on load,
 * while derived classes supply height, slope hooks and extra validation.
 */
using System;
using System.Collections.Generic;
using RoadDataModel.Common;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Bridge.ElementCategory;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using REX.Bridges.Common.Bridge.Validation;
using REX.Bridges.Common.Resources;
using System.ComponentModel;
using BridgeStrings = REX.Bridges.Common.Resources.Strings.Bridge;
using ValidationStrings = REX.Bridges.Common.Resources.Strings.Validation;
namespace REX.Bridges.Common.Bridge
{	
	/// <summary>
	/// Abstract base for supports. Every public value property reads and writes through an
	/// Active…Parameter accessor, which substitutes the shared Empty parameter when the real one
	/// isn't in this element's Parameters collection, so values for unlisted parameters go to that
	/// placeholder instead of the lazily created parameter.
	/// </summary>
	public abstract class BSupport : BElement, IBElementWithValidation2 
	{
		#region Constructors 

		/// <summary>
		/// Initializes a new instance of the <see cref="BSupport"/> class.
		/// </summary>
		/// <param name="bridge">The bridge.</param>
		public BSupport(BBridge bridge)
			: base(bridge)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BSupport"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		 public BSupport(SerializationInfo info, StreamingContext context) : base(info, context)
		 {
			// Terrain height is sampled first because the stored value is only a difference from
			// it.
			double tmpgroundLevel = GetGroundLevelForStation(this.StationInLandXMLUnits);
			double groundLevelDifference = 0;

			// When the stored difference is absent or can't be read as a double, it stays 0, so
			// the ground level falls back to the sampled terrain height.
			try
			{
				groundLevelDifference = info.GetDouble("GroundLevelDifference");
			}
			catch (Exception ex)
			{
			}

			
			// Inverse of GetObjectData: terrain 100.0 with a stored difference of 2.5 gives a
			// ground level of 97.5, keeping the same offset below terrain even if the terrain
			// changed since saving.
			this.GroundLevel = tmpgroundLevel - groundLevelDifference;
			
			// Widths and, for two-slope supports, the slopes are rebuilt from the road cross
			// section; each slope is computed before its angle because the angle is the arctangent
			// of the slope.
			CalculateWidth();
			if (this.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				CalculateRightSlope();
				CalculateRightSlopeAngle();
				CalculateLeftSlope();
				CalculateLeftSlopeAngle();
			}
		}

		#endregion 

		#region Override methods 
		/// <summary>
		/// Yields the base parameters followed by this support's own. The two slope groups are
		/// tested separately, so a support carrying both slope categories yields both groups and
		/// one carrying neither yields none.
		/// </summary>
		public override IEnumerable<IBParameter> GetParameters()
		{
			foreach (IBParameter parameter in base.GetParameters())
				yield return parameter;
			yield return this.StationParameter;
			yield return this.SkewAngleParameter;
		    yield return this.LeftWidthParameter;
			yield return this.RightWidthParameter;
			yield return this.HeightParameter;
			yield return this.GroundLevelOffsetParameter;
			yield return this.GroundLevelParameter; 
			yield return this.DisplayGroundLevelParameter;
			yield return this.LeftAbutmentWidthParameter;
			yield return this.RightAbutmentWidthParameter;
			yield return this.LeftRightComboWidthLengthParameter;
			yield return this.AzimuthParameter;
			if (this.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				yield return this.LeftSlopeParameter;
				yield return this.RightSlopeParameter;
				yield return this.LeftSlopeAngleParameter;
				yield return this.RightSlopeAngleParameter;
			}
			if (this.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
			{
				yield return this.SlopeParameter;
				yield return this.SlopeAngleParameter;
			}
		}

		/// <summary>
		/// Stores ground level as terrain height minus GroundLevel, e.g. terrain 100.0 and ground
		/// level 97.5 store 2.5, which the deserialization constructor subtracts from the terrain
		/// height sampled at load time.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			double groundLevelDifference;
			double tmpStation = this.GetGroundLevelForStation(this.StationInLandXMLUnits);
			groundLevelDifference = tmpStation - this.GroundLevel;

			info.AddValue("GroundLevelDifference", groundLevelDifference);
		}
		#endregion Override methods 


		/// <summary>
		/// Maps a skew angle to the angle passed to GetCrossSection; as written, the value returned
		/// equals the skew angle passed in.
		/// </summary>
		public static double GetCrossSectionAngleRad(double skewAngle)
		{
			double angle = (270 * Math.PI / 180.0 + skewAngle) % Math.PI;
			angle = skewAngle;

			return angle;
		}


		#region Internal Methods 

		/// <summary>
		/// Samples the alignment 0.01 station units ahead of the given station, giving the second
		/// point for the azimuth direction.
		/// </summary>
		private BXyz GetAlignmentPointForAzimuth(double station)
		{
			BXyz point = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(station + 0.01);

			return point;
		}

		#endregion 

		#region Protected and Public Methods 
		/// <summary>
		/// Azimuth of the alignment at this support's current station.
		/// </summary>
		private double _getAzimuth()
		{
            return this.GetAzimuthFromCrossSection(this.StationInLandXMLUnits);
        }

		/// <summary>
		/// Takes the alignment point at the station and the one just ahead of it, and lets the road
		/// wrapper derive the azimuth from that pair of points.
		/// </summary>
		public double GetAzimuthFromCrossSection(double stationInLandXMLUnits)
		{
			BXyz xyz = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(stationInLandXMLUnits);
			BXyz xyz2 = this.GetAlignmentPointForAzimuth(stationInLandXMLUnits);
			
			double azimuth = this.Bridge.RoadWrapper.GetAzimuthFromCrossSection(xyz, xyz2);

			return azimuth;
		}

		/// <summary>
		/// Gets the skew angle value.
		/// </summary>
		/// <param name="azimuth">The azimuth.</param>
		/// <returns></returns>
		public double GetSkewAngleValue(double azimuth)
		{
			// Uses the cross section with zero skew, so the result is measured from the unskewed
			// section: azimuth 1.2 with a section azimuth of 1.0 gives a skew angle of 0.2.
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(this.Station, 0);
			double angle = azimuth - crossSection.Azimuth;

			return angle;
		}

		/// <summary>
		/// Only one-slope supports get a slope angle, computed as the arctangent of Slope; a slope
		/// of 1.0 gives an angle of π/4.
		/// </summary>
		protected virtual void CalculateSlopeAngle()
		{
			if (this.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
			{
				this.SlopeAngle = Math.Atan(Slope);
			}
		}

		/// <summary>
		/// Two-slope supports only; the left angle is the arctangent of LeftSlope, so LeftSlope 0.5
		/// gives about 0.4636.
		/// </summary>
		protected virtual void CalculateLeftSlopeAngle()
		{
			if (this.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				this.LeftSlopeAngle = Math.Atan(LeftSlope);
			}
		}

		/// <summary>
		/// Right-hand counterpart of CalculateLeftSlopeAngle, under the same two-slope condition.
		/// </summary>
		protected virtual void CalculateRightSlopeAngle()
		{
			if (this.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				this.RightSlopeAngle = Math.Atan(RightSlope);
			}
		}

		/// <summary>
		/// Reads the azimuth of the skewed cross section at the current station.
		/// </summary>
		protected virtual void CalculateAzimuth()
		{
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(Station, SkewAngle);
			double tmpAzimuth = crossSection.Azimuth;
			// Assigning only when the angles differ within the comparer's tolerance ends the
			// exchange between this method, azimuthParameterValueChanged and OnSkewAngleChanged:
			// once azimuth and skew agree, neither guarded write runs again.
			if (!BComparer.Angle.Default.Equals(tmpAzimuth, Azimuth))
			{
				this.Azimuth = tmpAzimuth;
			}
		}

		/// <summary>
		/// Each side width is the cross-section distance plus the user offset on that side, and
		/// Width is their sum: distance left 5.0 with offset 0.5 and distance right 4.0 with offset
		/// 0.5 give 5.5, 4.5 and 10.0.
		/// </summary>
		protected virtual void CalculateWidth()
		{
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(this.Station, this.SkewAngleForCrossSection);
			double leftDistance = crossSection.DistanceLeft;
			LeftWidth = crossSection.DistanceLeft + LeftAlignmentOffset;

			double rightDistance = crossSection.DistanceRight;
			RightWidth = crossSection.DistanceRight + RightAlignmentOffset;

			Width = LeftWidth + RightWidth;
		}

		/// <summary>
		/// Sets GroundLevel from terrain, then derives the displayed level by removing the
		/// project's vertical movement, if any.
		/// </summary>
		protected virtual void CalculateGroundLevel()
		{

			this.GroundLevel = GetGroundLevelForStation(this.StationInLandXMLUnits);

			LandXMLProject project = Bridge.RoadWrapper.Road.ParentAlignment.ParentAlignment.ParentRoad.ParentProject;

			double deltaZ = 0;

			if (project.MovementInformation != null)
			{
				// Only the Z component of the project movement vector is used for levels.
				deltaZ = ((TemporaryXYZ)project.MovementInformation.GetMovementVector()).Z.Value;
			}

			// Ground level 100.0 with movement Z 20.0 gives a display value of 80.0;
			// OnDisplayGroundLevelChanged adds deltaZ back, so the round trip yields 100.0 and its
			// guard leaves GroundLevel unchanged.
			this.DisplayGroundLevel = GroundLevel - deltaZ;
		}

		/// <summary>
		/// Returns terrain height at the support's current station when the road wrapper's topology
		/// is valid and yields a point. Otherwise it takes the alignment height and subtracts the
		/// default topology offset, so a support still gets a ground level when no terrain is
		/// available.
		/// </summary>
		private double GetGroundLevelForStation(double stationValue)
		{
			double groundLevel = 0;

			BXyz groundLevelXyz = this.Bridge.RoadWrapper.GetTopologyPointAtStation(this.StationInLandXMLUnits);

			if (this.Bridge.RoadWrapper.IsTopologyValid && groundLevelXyz != null)
			{
				groundLevel = groundLevelXyz.Z;
			}
			else
			{
				BXyz tmpXYZ = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(this.StationInLandXMLUnits);
				groundLevel = tmpXYZ.Z - BDefaultValue.Bridge.BSupport.DefaultTopologyPointOffset;
			}
		
			return groundLevel;
		}

		/// <summary>
		/// Caches the top level from the element's location Z and the bottom level as ground level
		/// minus offset; ground 100.0 and offset 2.0 give a bottom of 98.0. TopLevel and
		/// BottomLevel return these cached values, so they reflect the last call here.
		/// </summary>
		protected virtual void CalculateLevels()
		{
			oldTopLevel = this.Location.Z;
			oldBottomLevel = this.GroundLevel - this.GroundLevelOffset;
		}

		/// <summary>
		/// Height from the cached top level down to a candidate ground level shifted by the offset:
		/// top 110.0, ground 100.0 and offset 2.0 give 12.0.
		/// </summary>
		protected double GetHeightForGroundLevel(double groundLevel, double groundLevelOffset)
		{
			double height = this.TopLevel - groundLevel + groundLevelOffset;	
			return height;
		}

		/// <summary>
		/// For two-slope supports, LeftSlope is the arctangent of the skewed cross section's left
		/// angle. Other categories leave LeftSlope as it is, and the derived hook runs in every
		/// case.
		/// </summary>
		protected void CalculateLeftSlope()
		{
			// The cross section is requested with the skew-derived angle, so a skew change alters
			// the result.
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(Station, CrossSectionAngleRad);
			if (this.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				this.LeftSlope = Math.Atan(crossSection.AngleLeft);
			}
			else if (this.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
			{
			}
            
			this.OnCalculateLeftSlope();
		}

		/// <summary>
		/// Mirror of CalculateLeftSlope for the right side, ending in the OnCalculateRightSlope
		/// hook.
		/// </summary>
		protected void CalculateRightSlope()
		{
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(Station, CrossSectionAngleRad);

			if (this.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				this.RightSlope = Math.Atan(crossSection.AngleRight);
			}
			else if(this.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
			{
			}

			OnCalculateRightSlope();
		}

		/// <summary>
		/// Derived classes compute Height; it runs right after CalculateLevels when the location,
		/// ground level or ground level offset changes.
		/// </summary>
		protected abstract void CalculateHeight();

		/// <summary>
		/// Hooks that run after each left or right slope recalculation, whatever the slope
		/// category.
		/// </summary>
		protected abstract void OnCalculateLeftSlope();

		protected abstract void OnCalculateRightSlope();
		#endregion 

		#region Properties 

		/// <summary>
		/// Gets the top level.
		/// </summary>
		/// <value>
		/// The top level.
		/// </value>
		public double TopLevel
		{
			// Cached by CalculateLevels from the location Z rather than read live.
			get
			{
				return oldTopLevel;
			}
		}

		/// <summary>
		/// Gets the bottom level.
		/// </summary>
		/// <value>
		/// The bottom level.
		/// </value>
		public double BottomLevel
		{
			// Cached by CalculateLevels as ground level minus offset.
			get
			{
				return oldBottomLevel;
			}
		}
		
		public override bool EnableBElementWithFirstMechanism
		{
			get { return true; }
		}

		public override bool IsCollection
		{
			get { return false; }
		}

		public override double Station
		{
			// When the station parameter is active, setting the station fires
			// OnStationValueChanged, which recomputes azimuth, widths, levels and slopes.
			get { return ActiveStationParameter.Value; } set { this.ActiveStationParameter.Value = value; }
		}

		/// <summary>
		/// Gets or sets the skew angle.
		/// </summary>
		/// <value>The skew angle.</value>
		public override double SkewAngle
		{
			// Writing the skew angle on the active parameter fires OnSkewAngleChanged, which may
			// in turn update Azimuth.
			get { return ActiveSkewAngleParameter.Value; }
			set { ActiveSkewAngleParameter.Value = value; }
		}

		/// <summary>
		/// Gets or sets the skew angle value for cross section.
		/// </summary>
		/// <value>
		/// The skew angle value for cross section.
		/// </value>
		public double SkewAngleForCrossSection
		{
			get
			{
				// Same value as CrossSectionAngleRad; CalculateWidth uses this one.
				return GetCrossSectionAngleRad(this.SkewAngle);
			}
		}

		/// <summary>
		/// Gets the station in land XML units.
		/// </summary>
		/// <value>
		/// The station in land XML units.
		/// </value>
		public double StationInLandXMLUnits
		{
			// Returns Station unchanged; road wrapper calls that take LandXML stations go through
			// this property.
			get { return this.Station; }
		}

		/// <summary>
		/// Gets or sets the length of the left alignment offset.
		/// </summary>
		/// <value>
		/// The length of the left alignment offset.
		/// </value>
		public double LeftAlignmentOffset
		{
			get
			{
				// Stored in the parameter named LeftAlignmentOffset; a change recomputes widths
				// through its handler.
				return this.ActiveLeftAbutmentWidthParameter.Value;
			}
			set
			{
				this.ActiveLeftAbutmentWidthParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the right alignment offset.
		/// </summary>
		/// <value>
		/// The right alignment offset.
		/// </value>
		public double RightAlignmentOffset
		{
			get { return this.ActiveRightAbutmentWidthParameter.Value; }
			set { this.ActiveRightAbutmentWidthParameter.Value = value; }
		}

		/// <summary>
		/// Gets or sets the ground level offset.
		/// </summary>
		/// <value>The ground level offset.</value>
		public double GroundLevelOffset
		{
			// Changing the offset refreshes cached levels and then height through its change
			// handler.
			get { return this.ActiveGroundLevelOffsetParameter.Value; }
			set
			{
				this.ActiveGroundLevelOffsetParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the left width.
		/// </summary>
		/// <value>The left width.</value>
		public double LeftWidth
		{
			 // Only CalculateWidth and derived classes write widths, and validation requires each
			 // to be greater than zero.
			 get { return this.ActiveLeftWidthParameter.Value; } protected set { ActiveLeftWidthParameter.Value = value; }
		}

		/// <summary>
		/// Gets or sets the right width.
		/// </summary>
		/// <value>The right width.</value>
		public double RightWidth
		{
			get
			{
				return this.ActiveRightWidthParameter.Value;
			}
			protected set
			{
				ActiveRightWidthParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the width.
		/// </summary>
		/// <value>The width.</value>
		public double Width
		{
			get
			{
				return this.ActiveWidthParameter.Value;
			}
			protected set
			{
				ActiveWidthParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the height.
		/// </summary>
		/// <value>The height.</value>
		public double Height
		{
			// Written by derived CalculateHeight; validation requires it to be greater than zero.
			get { return this.ActiveHeightParameter.Value; }
			protected set
			{
				ActiveHeightParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the azimuth.
		/// </summary>
		/// <value>The azimuth.</value>
		public override double Azimuth
		{
			// A change is converted into a skew angle relative to the unskewed cross section and
			// written to SkewAngle.
			get { return this.ActiveAzimuthParameter.Value; }
			set { ActiveAzimuthParameter.Value = value; }
		}

		public override double AzimuthCreateValue
		{
			get { return GetCreateValue(this.ActiveAzimuthParameter); }
		}

		/// <summary>
		/// Gets or sets ground level.
		/// </summary>
		/// <value>The ground level.</value>
		public double GroundLevel
		{
			// Writing it fires groundLevelParameter_ValueChanged, which refreshes levels and
			// height.
			get { return this.ActiveGroundLevelParameter.Value; }
			set { this.ActiveGroundLevelParameter.Value = value; }
		}

		/// <summary>
		/// Gets or sets the display ground level.
		/// </summary>
		/// <value>
		/// The display ground level.
		/// </value>
		public double DisplayGroundLevel
		{
			// Ground level with the project's vertical movement removed; writing it converts back
			// and updates GroundLevel.
			get { return this.ActiveDisplayGroundLevelParameter.Value; }
			set { this.ActiveDisplayGroundLevelParameter.Value = value; }
		}

		/// <summary>
		/// Gets the distance from the profile grade line to the ground.
		/// </summary>
		/// <returns></returns>
		public double PGLToGroundDistance
		{
			get
			{
				// Alignment height minus ground level: profile Z 105.0 over ground 100.0 gives
				// 5.0.
				double plg = this.Bridge.RoadWrapper.GetAlignmentPointAtStation(this.StationInLandXMLUnits).Z -
						this.GroundLevel;
				return plg;
			}
		}

		/// <summary>
		/// Gets or sets the slope.
		/// </summary>
		/// <value>The slope.</value>
		public double Slope
		{
			// Used only by one-slope supports; a change recomputes SlopeAngle.
			get { return this.ActiveSlopeParameter.Value; }
			protected set
			{
				ActiveSlopeParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the slope angle.
		/// </summary>
		/// <value>The slope angle.</value>
		public double SlopeAngle
		{
			get { return this.ActiveSlopeAngleParameter.Value; }
			protected set
			{
				ActiveSlopeAngleParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the left slope.
		/// </summary>
		/// <value>The left slope.</value>
		public double LeftSlope
		{
			// Left and right slopes apply to two-slope supports and are written by
			// CalculateLeftSlope and CalculateRightSlope; a change recomputes the matching angle.
			get { return this.ActiveLeftSlopeParameter.Value; }
			protected set
			{
				ActiveLeftSlopeParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the right slope.
		/// </summary>
		/// <value>The right slope.</value>
		public double RightSlope
		{
			get { return this.ActiveRightSlopeParameter.Value; }
			protected set
			{
				ActiveRightSlopeParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the right slope angle.
		/// </summary>
		/// <value>The right slope angle.</value>
		public double RightSlopeAngle
		{
			get { return this.ActiveRightSlopeAngleParameter.Value; }
			protected set
			{
				ActiveRightSlopeAngleParameter.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the left slope angle.
		/// </summary>
		/// <value>The left slope angle.</value>
		public double LeftSlopeAngle
		{
			get { return this.ActiveLeftSlopeAngleParameter.Value; }
			protected set
			{
				ActiveLeftSlopeAngleParameter.Value = value;
			}
		}
		#endregion 

		protected override void SetSpaceLocation(BXyz newLocation)
		{
			// After the base moves the element, levels are cached first so TopLevel and
			// BottomLevel already reflect the new location when CalculateHeight runs.
			base.SetSpaceLocation(newLocation);
			CalculateLevels();
			CalculateHeight();
		}

		#region private fields 

		/// <summary>
		/// Backing fields for the lazily built parameters; each is created on first access of its
		/// private property, which also wires its validation and change handler.
		/// </summary>
		private BParameter<IBStation> stationParameter;
		private BParameter<IBAngle> skewAngleParameter;
		
		private BParameter<IBLength> widthParameter;
		private BParameter<IBLength> leftWidthParameter;
		private BParameter<IBLength> rightWidthParameter;
		private BParameter<IBLength> heightParameter;
		private BParameter<IBLength> leftAbutmentWidthParameter;
		private BParameter<IBLength> rightAbutmentWidthParameter;
		private BParameter<IBLength> groundLevelParameter;
		private BParameter<IBLength> displayGroundLevelParameter;
		private BParameter<IBLength> groundLevelOffsetParameter;
		private BParameter<IBAngle> azimuthParameter;

		private BParameter<IBSlope> leftSlopeParameter;
		private BParameter<IBSlope> rightSlopeParameter;
		
		private BParameter<IBAngle> slopeAngleParameter;
		private BParameter<IBAngle> leftSlopeAngleParameter;
		private BParameter<IBAngle> rightSlopeAngleParameter;

		private BParameter<IBSlope> slopeParameter;

		/// <summary>
		/// Level cache written by CalculateLevels and read by TopLevel, BottomLevel and the
		/// validation checks.
		/// </summary>
		private double oldTopLevel;
		private double oldBottomLevel;

		/// <summary>
		/// Created on first access of Validator.
		/// </summary>
		private BElementValidator2 validator;

		#endregion 

		#region Parameter Handler

		/// <summary>
		/// Created once, with the combo box preset to the station of every full cross section of
		/// the road. New values are validated against the road's start and end stations.
		/// </summary>
		private BParameter<IBStation> StationParameter
		{
			get
			{
				if (this.stationParameter == null)
				{
					this.stationParameter = new BParameter<IBStation>(this, "Station", BParameterSymbol.Station, "Dimensions");
					this.stationParameter.AddValidationFunction(this.StationParameterValidation);
					this.stationParameter.ValueChanged += OnStationValueChanged;
					this.stationParameter.Visible = false;

					RoadDataModel.Road.CrossSectionCollection crossSecs = this.Bridge.RoadWrapper.Road.FullCrossSections;

					List<double> stations = new List<double>();

					foreach (RoadDataModel.Road.CrossSection cs in crossSecs)
					{
						stations.Add(cs.Sta);
					}

					this.stationParameter.ComboBoxItem.Preset(stations.ToArray(), -1);
				}

				return this.stationParameter;
			}
		}

		/// <summary>
		/// Returns the shared Empty parameter when the station parameter isn't in Parameters; every
		/// other Active accessor below follows the same rule.
		/// </summary>
		private BParameter<IBStation> ActiveStationParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.StationParameter))
				{
					return BParameter<IBStation>.Empty;
				}

				return this.StationParameter;
			}
		}

		/// <summary>
		/// Handles the ComboBoxItem property of loaded element 
		/// </summary>
		public IBComboBoxItem StationComboBoxItem
		{
			get { return this.ActiveStationParameter.ComboBoxItem; }
			set { this.ActiveStationParameter.ComboBoxItem = value; }
		}

		/// <summary>
		/// Rejects stations outside the road's start and end stations, adding an error to the
		/// parameter; both ends are inclusive, so a road from 0 to 500 accepts 500 and rejects
		/// 500.1.
		/// </summary>
		private bool StationParameterValidation(IBParameter parameter, double stationValue)
		{
			BElement senderElement = parameter.Element;

			//check if station within road bounds
			if (stationValue > this.Bridge.RoadWrapper.GetRoadEndStation() || stationValue < this.Bridge.RoadWrapper.GetRoadStartStation())
			{
				parameter.AddErrorText(BridgeStrings.BParameter_ValidationError_StationOutsideRoadBounds);
				return false;
			}

			return true;
		}
		
		/// <summary>
		/// Order matters: azimuth and widths come from the new cross section, ground level from
		/// terrain at the new station, cached levels from that ground level, then slopes, and
		/// finally the name is refreshed.
		/// </summary>
		void OnStationValueChanged(object sender, EventArgs e)
		{
			this.CalculateAzimuth();
		    this.CalculateWidth();
			this.CalculateGroundLevel();
			this.CalculateLevels();
			this.CalculateLeftSlope();
			this.CalculateRightSlope();
			this.OnNameChanged();
		}

		private BParameter<IBAngle> SkewAngleParameter
		{
			get
			{
				if (this.skewAngleParameter == null)
				{
					// Hidden skew angle parameter; values outside the default minimum and maximum
					// fail validation.
					this.skewAngleParameter = new BParameter<IBAngle>(this, "SkewAngle", BParameterSymbol.SkewAngle, "Dimensions");
					this.skewAngleParameter.RevitXml = true;
					this.skewAngleParameter.ValueChanged += this.OnSkewAngleChanged;
					this.skewAngleParameter.Visible = false;
					this.skewAngleParameter.AddValidationFunction(this.SkewAngleValidation);
					this.skewAngleParameter.RefreshFromContext = false;
				}
				return this.skewAngleParameter;
			}
		}

		private bool SkewAngleValidation(IBParameter parameter, double value)
		{
			return this.SkewAngleValidation(value, true);
		}

		/// <summary>
		/// Compares with the angle comparer, so values within tolerance of a bound pass. addError
		/// false lets AzimuthValidation reuse the range check without writing an error to the skew
		/// parameter.
		/// </summary>
		private bool SkewAngleValidation(double value, bool addError)
		{
			double minSkewAngle = BDefaultValue.Bridge.BSupport.SKEWANGLE_MINVALUE;
			double maxSkewAngle = BDefaultValue.Bridge.BSupport.SKEWANGLE_MAXVALUE;

			if (BComparer.CompareAngle(value, minSkewAngle) < 0 || BComparer.CompareAngle(value, maxSkewAngle) > 0)
			{
				if (addError)
				{
					// The message shows both bounds formatted through DisplayFormatValue.
					this.skewAngleParameter.AddErrorText(
						string.Format(
							BridgeStrings.BParameter_ValidationError_SkewAngleMinMax, 
							BParameter<IBAngle>.DisplayFormatValue(this.Extension, minSkewAngle), 
							BParameter<IBAngle>.DisplayFormatValue(this.Extension, maxSkewAngle)));
				}
				
				return false;
			}
			
			return true;
		}

		/// <summary>
		/// Handles the ValueChanged event of the skew angle parameter.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void OnSkewAngleChanged(object sender, EventArgs e)
		{
			// Skew affects the cross-section angle, so azimuth, widths and both slopes are
			// recomputed before the virtual hook runs.
			this.CalculateAzimuth();
			this.CalculateWidth();
			this.CalculateLeftSlope();
			this.CalculateRightSlope();

			this.OnSkewAngleChanged();
		}

		/// <summary>
		/// Extension point for derived classes, called after the base recalculation.
		/// </summary>
		protected virtual void OnSkewAngleChanged()
		{
		}

		private BParameter<IBAngle> ActiveSkewAngleParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.SkewAngleParameter))
				{
					return BParameter<IBAngle>.Empty;
				}

				return this.SkewAngleParameter;
			}
		}

		/// <summary>
		/// Handles the SkewAngle property of loaded element 
		/// </summary>
		public IBEditBoxItem SkewAngleEditBoxItem
		{
			get
			{
				return this.ActiveSkewAngleParameter.EditBoxItem;
			}
			set
			{
				this.ActiveSkewAngleParameter.EditBoxItem = value;
			}
		}

		private BParameter<IBLength> LeftAbutmentWidthParameter
		{
			get
			{
				// Backs LeftAlignmentOffset; its validations are one that always passes plus the
				// shared maximum-length check, and a change recomputes widths.
				if (this.leftAbutmentWidthParameter == null)
				{
					this.leftAbutmentWidthParameter = new BParameter<IBLength>(this, "LeftAlignmentOffset", BParameterSymbol.LeftAlignmentOffset, "Dimensions");
					this.leftAbutmentWidthParameter.ValueChanged += new EventHandler(leftWidthParameter_ValueChanged);
					this.leftAbutmentWidthParameter.AddValidationFunction(LeftAbutmentWidthParameter_Validation);
					this.leftAbutmentWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(leftAbutmentWidthParameter));
				}
				return this.leftAbutmentWidthParameter;
			}
		}


		private bool LeftAbutmentWidthParameter_Validation(IBParameter parameter, double value)
		{
			return true;
		}

		private void leftWidthParameter_ValueChanged(object sender, EventArgs e)
		{
			this.CalculateWidth();
		}

		private BParameter<IBLength> ActiveLeftAbutmentWidthParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.LeftAbutmentWidthParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.LeftAbutmentWidthParameter;
			}
		}

		private BParameter<IBLength> RightAbutmentWidthParameter
		{
			get
			{
				// Right-hand counterpart of LeftAbutmentWidthParameter, backing
				// RightAlignmentOffset.
				if (this.rightAbutmentWidthParameter == null)
				{
					this.rightAbutmentWidthParameter = new BParameter<IBLength>(this, "RightAlignmentOffset", BParameterSymbol.RightAlignmentOffset, "Dimensions");
					this.rightAbutmentWidthParameter.ValueChanged += new EventHandler(rightWidthParameter_ValueChanged);
					this.rightAbutmentWidthParameter.AddValidationFunction(RightAbutmentWidthParameter_Validation);
					this.rightAbutmentWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(rightAbutmentWidthParameter));
				}
				return this.rightAbutmentWidthParameter;
			}
		}

		private bool RightAbutmentWidthParameter_Validation(IBParameter parameter, double value)
		{
			return true;
		}

		private void rightWidthParameter_ValueChanged(object sender, EventArgs e)
		{
			this.CalculateWidth();
		}

		private BParameter<IBLength> ActiveRightAbutmentWidthParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.RightAbutmentWidthParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.RightAbutmentWidthParameter;
			}
		}

		private BParameter<IBLength> LeftRightComboWidthLengthParameter
		{
			get
			{
				// Total width, read-only to the user and filled by CalculateWidth.
				if (this.widthParameter == null)
				{
					this.widthParameter = new BParameter<IBLength>(this, "Width", BParameterSymbol.Width, "Dimensions");
					this.widthParameter.RevitXml = false;
					this.widthParameter.ReadOnly = true;
					this.widthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(widthParameter));	
					this.widthParameter.RefreshFromContext = false;
				}

				return this.widthParameter;
			}
		}

		private BParameter<IBLength> ActiveWidthParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.LeftRightComboWidthLengthParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.LeftRightComboWidthLengthParameter;
			}
		}

		private BParameter<IBLength> HeightParameter
		{
			get
			{
				// Read-only height filled by derived CalculateHeight.
				if (this.heightParameter == null)
				{
					this.heightParameter = new BParameter<IBLength>(this, "Height", BParameterSymbol.Height, "Dimensions");
					this.heightParameter.RevitXml = false;
					this.heightParameter.ReadOnly = true;
					this.heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(heightParameter));
					this.heightParameter.RefreshFromContext = false;
				}
				return this.heightParameter;
			}
		}

		private BParameter<IBLength> ActiveHeightParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.HeightParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.HeightParameter;
			}
		}

		private BParameter<IBLength> GroundLevelOffsetParameter
		{
			get
			{
				// Visible offset between ground level and the support's bottom, checked against
				// the maximum length.
				if (this.groundLevelOffsetParameter == null)
				{
					this.groundLevelOffsetParameter = new BParameter<IBLength>(this, "GroundLevelOffset", BParameterSymbol.GroundLevelOffset, "Dimensions");
					this.groundLevelOffsetParameter.ValueChanged += new EventHandler(groundLevelOffsetParameter_ValueChanged);
					this.groundLevelOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(groundLevelOffsetParameter));
				}

				return this.groundLevelOffsetParameter;
			}
		}

		private void groundLevelOffsetParameter_ValueChanged(object sender, EventArgs e)
		{
			// Levels first, so CalculateHeight reads the new bottom level.
			CalculateLevels();
			CalculateHeight();
		}

		private BParameter<IBLength> ActiveGroundLevelOffsetParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.GroundLevelOffsetParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.GroundLevelOffsetParameter;
			}
		}

		private BParameter<IBLength> GroundLevelParameter
		{
			get
			{
				// Hidden model-space ground level; DisplayGroundLevel is the user-facing form.
				if (this.groundLevelParameter == null)
				{
					this.groundLevelParameter = new BParameter<IBLength>(this, "GroundLevel", BParameterSymbol.GroundLevel, "Dimensions");
					this.groundLevelParameter.ValueChanged += new EventHandler(groundLevelParameter_ValueChanged);
					this.groundLevelParameter.Visible = false;
				}
				return this.groundLevelParameter;
			}
		}

		private void groundLevelParameter_ValueChanged(object sender, EventArgs e)
		{
			// Same order as groundLevelOffsetParameter_ValueChanged: levels, then height.
			CalculateLevels();
			CalculateHeight();
		}

		private BParameter<IBLength> ActiveGroundLevelParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.GroundLevelParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.GroundLevelParameter;
			}
		}

		private BParameter<IBLength> DisplayGroundLevelParameter
		{
			get
			{
				if (this.displayGroundLevelParameter == null)
				{
					// Shares the GroundLevel symbol with the hidden ground level parameter.
					this.displayGroundLevelParameter = new BParameter<IBLength>(this, "DisplayGroundLevel", BParameterSymbol.GroundLevel, "Dimensions");
					this.displayGroundLevelParameter.ValueChanged += new EventHandler(OnDisplayGroundLevelChanged);
					this.displayGroundLevelParameter.Visible = false;
				}
				return this.displayGroundLevelParameter;
			}
		}

		void OnDisplayGroundLevelChanged(object sender, EventArgs e)
		{
			// Converts a displayed level back into model space by adding the movement Z: display
			// 80.0 with movement Z 20.0 gives 100.0.
			LandXMLProject project = Bridge.RoadWrapper.Road.ParentAlignment.ParentAlignment.ParentRoad.ParentProject;

			double deltaZ = 0;

			if (project.MovementInformation != null)
			{
				deltaZ = ((TemporaryXYZ)project.MovementInformation.GetMovementVector()).Z.Value;
			}

			double groundLevel = DisplayGroundLevelParameter.Value + deltaZ;

			// The length-tolerance guard keeps a round trip from CalculateGroundLevel from
			// rewriting GroundLevel and re-firing its handler.
			if (BComparer.UnequalsLength(this.GroundLevel, groundLevel))
			{
				this.GroundLevel = groundLevel;
			}
		}

		private BParameter<IBLength> ActiveDisplayGroundLevelParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.DisplayGroundLevelParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.DisplayGroundLevelParameter;
			}
		}


		/// <summary>
		/// Handles the GroundLevel of loaded element 
		/// </summary>
		public virtual IBEditBoxItem DisplayGroundLevelEditBoxItem
		{
			get
			{
				// Uses the parameter directly rather than the Active form, so the edit box comes
				// back even when the parameter isn't in Parameters.
				return this.DisplayGroundLevelParameter.EditBoxItem;
			}
			set
			{
				this.DisplayGroundLevelParameter.EditBoxItem = value;
			}
		}

		private BParameter<IBLength> LeftWidthParameter
		{
			get
			{
				if (this.leftWidthParameter == null)
				{
					// Hidden left width, written by CalculateWidth and limited by the
					// maximum-length check.
					this.leftWidthParameter = new BParameter<IBLength>(this, "LeftWidth", BParameterSymbol.LeftWidth, "Dimensions");
					this.leftWidthParameter.RevitXml = true;
					this.leftWidthParameter.Visible = false;
					this.leftWidthParameter.RefreshFromContext = false;
					this.leftWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(leftWidthParameter));
				}

				return this.leftWidthParameter;

			}
		}

		private BParameter<IBLength> ActiveLeftWidthParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.LeftWidthParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.LeftWidthParameter;
			}
		}

		private BParameter<IBLength> RightWidthParameter
		{
			get
			{
				if (this.rightWidthParameter == null)
				{
					// Hidden right width, written by CalculateWidth and limited by the
					// maximum-length check.
					this.rightWidthParameter = new BParameter<IBLength>(this, "RightWidth", BParameterSymbol.RightWidth, "Dimensions");
					this.rightWidthParameter.RevitXml = true;
					this.rightWidthParameter.Visible = false;
					this.rightWidthParameter.RefreshFromContext = false;
					this.rightWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(rightWidthParameter));
				}

				return this.rightWidthParameter;
			}
		}

		private BParameter<IBLength> ActiveRightWidthParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.RightWidthParameter))
				{
					return BParameter<IBLength>.Empty;
				}

				return this.RightWidthParameter;
			}
		}

		private BParameter<IBAngle> AzimuthParameter
		{
			get
			{
				if (this.azimuthParameter == null)
				{
					// Hidden azimuth; validation checks the implied skew angle, and a change
					// writes that skew angle back.
					this.azimuthParameter = new BParameter<IBAngle>(this, "Azimuth", BParameterSymbol.Azimuth, "Dimensions");
					this.azimuthParameter.Visible = false;
					this.azimuthParameter.AddValidationFunction(this.AzimuthValidation);
					this.azimuthParameter.ValueChanged += this.azimuthParameterValueChanged;
				}
				return this.azimuthParameter;
			}
		}

		private bool AzimuthValidation(IBParameter parameter, double value)
		{
			// Converts the candidate azimuth to a skew angle and checks it against the skew range,
			// reporting an azimuth-specific message with the same bounds.
			double newValue = value;
			double skewAngle = this.GetSkewAngleValue(newValue);
			bool result = this.SkewAngleValidation(skewAngle, false);

			if (!result)
			{
				this.azimuthParameter.AddErrorText(
					string.Format(
					BridgeStrings.BParameter_ValidationError_InvalidStationAzimuth, 
					BParameter<IBAngle>.DisplayFormatValue(this.Extension, BDefaultValue.Bridge.BSupport.SKEWANGLE_MINVALUE),
					BParameter<IBAngle>.DisplayFormatValue(this.Extension, BDefaultValue.Bridge.BSupport.SKEWANGLE_MAXVALUE)));

				return false;
			}

			return true;
		}

		/// <summary>
		/// Handles the ValueChanged event of the azimuth parameter.
		/// </summary>
		private void azimuthParameterValueChanged(object sender, EventArgs e)
		{
			double skewAngle = this.GetSkewAngleValue(this.Azimuth);

			// Skew is written only when it differs within tolerance, which ends the azimuth and
			// skew exchange.
			if (!BComparer.Angle.Default.Equals(skewAngle, this.SkewAngle))
			{
				this.SkewAngle = skewAngle;
			}
		}

		private BParameter<IBAngle> ActiveAzimuthParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.AzimuthParameter))
				{
					return BParameter<IBAngle>.Empty;
				}

				return this.AzimuthParameter;
			}
		}

		/// <summary>
		/// Handles the Azimuth property of loaded element 
		/// </summary>
		public IBEditBoxItem AzimuthEditBoxItem
		{
			get { return this.ActiveAzimuthParameter.EditBoxItem; }
			set { this.ActiveAzimuthParameter.EditBoxItem = value; }
		}

		private BParameter<IBSlope> SlopeParameter
		{
			get
			{
				if (this.slopeParameter == null)
				{
					// One-slope parameter stored under the name Abutment_Slope.
					this.slopeParameter = new BParameter<IBSlope>(this, "Abutment_Slope", BParameterSymbol.Slope, "Dimensions");
					this.slopeParameter.RevitXml = true;
					this.slopeParameter.Visible = false;
					this.slopeParameter.ValueChanged += this.SlopeParameterValueChanged;
					this.slopeParameter.RefreshFromContext = false;
				}
				return this.slopeParameter;
			}
		}
		
		/// <summary>
		/// Handles the Slope of loaded element 
		/// </summary>
		private void SlopeParameterValueChanged(object sender, EventArgs e)
		{
			this.CalculateSlopeAngle();
		}

		private BParameter<IBSlope> ActiveSlopeParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.SlopeParameter))
				{
					return BParameter<IBSlope>.Empty;
				}

				return this.SlopeParameter;
			}
		}

		private BParameter<IBAngle> SlopeAngleParameter
		{
			get
			{
				if (this.slopeAngleParameter == null)
				{
					// Hidden slope angle holder created without a name or symbol and filled by
					// CalculateSlopeAngle.
					this.slopeAngleParameter = new BParameter<IBAngle>(this, null, null);
					this.slopeAngleParameter.Visible = false;
					this.slopeAngleParameter.RefreshFromContext = false;
				}

				return this.slopeAngleParameter;
			}
		}

		private BParameter<IBAngle> ActiveSlopeAngleParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.SlopeAngleParameter))
				{
					return BParameter<IBAngle>.Empty;
				}

				return this.SlopeAngleParameter;
			}
		}

		private BParameter<IBSlope> LeftSlopeParameter
		{
			get
			{
				if (this.leftSlopeParameter == null)
				{
					// A change recomputes LeftSlopeAngle.
					this.leftSlopeParameter = new BParameter<IBSlope>(this, "LeftSlope", BParameterSymbol.LeftSlope, "Dimensions");
					this.leftSlopeParameter.RevitXml = false;
					this.leftSlopeParameter.Visible = false;
					this.leftSlopeParameter.ValueChanged += this.LeftSlopeParameterValueChanged;
					this.leftSlopeParameter.RefreshFromContext = false;
				}

				return this.leftSlopeParameter;
			}
		}

		/// <summary>
		/// Handles the LeftSlope of loaded element 
		/// </summary>
		private void LeftSlopeParameterValueChanged(object sender, EventArgs e)
		{
			this.CalculateLeftSlopeAngle();
		}

		private BParameter<IBSlope> ActiveLeftSlopeParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.LeftSlopeParameter))
				{
					return BParameter<IBSlope>.Empty;
				}

				return this.LeftSlopeParameter;
			}
		}

		private BParameter<IBSlope> RightSlopeParameter
		{
			get
			{
				if (this.rightSlopeParameter == null)
				{
					// A change recomputes RightSlopeAngle.
					this.rightSlopeParameter = new BParameter<IBSlope>(this, "RightSlope", BParameterSymbol.RightSlope, "Dimensions");
					this.rightSlopeParameter.RevitXml = false;
					this.rightSlopeParameter.Visible = false;
					this.rightSlopeParameter.ValueChanged += this.RightSlopeParameterValueChanged;
					this.rightSlopeParameter.RefreshFromContext = false;
				}

				return this.rightSlopeParameter;
			}
		}

		/// <summary>
		/// Handles the RightSlope of loaded element 
		/// </summary>
		private void RightSlopeParameterValueChanged(object sender, EventArgs e)
		{
			this.CalculateRightSlopeAngle();
		}

		private BParameter<IBSlope> ActiveRightSlopeParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.RightSlopeParameter))
				{
					return BParameter<IBSlope>.Empty;
				}

				return this.RightSlopeParameter;
			}
		}

		private BParameter<IBAngle> RightSlopeAngleParameter
		{
			get
			{
				if (this.rightSlopeAngleParameter == null)
				{
					// Hidden angle, set from RightSlope by CalculateRightSlopeAngle.
					this.rightSlopeAngleParameter = new BParameter<IBAngle>(
						this, "RightSlopeAngle", BParameterSymbol.RightSlopeAngleSymbol);
					this.rightSlopeAngleParameter.RevitXml = true;
					this.rightSlopeAngleParameter.RefreshFromContext = false;
					this.rightSlopeAngleParameter.Visible = false;
				}

				return this.rightSlopeAngleParameter;
			}
		}

		private BParameter<IBAngle> ActiveRightSlopeAngleParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.RightSlopeAngleParameter))
				{
					return BParameter<IBAngle>.Empty;
				}

				return this.RightSlopeAngleParameter;
			}
		}

		private BParameter<IBAngle> LeftSlopeAngleParameter
		{
			get
			{
				if (this.leftSlopeAngleParameter == null)
				{
					// Hidden angle, set from LeftSlope by CalculateLeftSlopeAngle.
					this.leftSlopeAngleParameter = new BParameter<IBAngle>(this, "LeftSlopeAngle", BParameterSymbol.LeftSlopeAngleSymbol);
					this.leftSlopeAngleParameter.RevitXml = true;
					this.leftSlopeAngleParameter.RefreshFromContext = false;
					this.leftSlopeAngleParameter.Visible = false;
				}

				return this.leftSlopeAngleParameter;
			}
		}

		private BParameter<IBAngle> ActiveLeftSlopeAngleParameter
		{
			get
			{
				if (!this.Parameters.Contains(this.LeftSlopeAngleParameter))
				{
					return BParameter<IBAngle>.Empty;
				}

				return this.LeftSlopeAngleParameter;
			}
		}

		#endregion Parameter Handler

		#region Internal Methods 
		/// <summary>
		/// Categorieses the changed internal.
		/// </summary>
		/// <param name="args">The <see cref="System.ComponentModel.ListChangedEventArgs"/> instance containing the event data.</param>
		protected override void BElementCategoryChangedInternal(ListChangedEventArgs args)
		{
			// Slope calculations branch on the slope category, so both slopes are recomputed after
			// the base handles a category change.
			base.BElementCategoryChangedInternal(args);
			this.CalculateLeftSlope();
			this.CalculateRightSlope();
		}

		/// <summary>
		/// Notifies the property changed.
		/// </summary>
		/// <param name="propertyName">Name of the property.</param>
		protected override void NotifyPropertyChanged(string propertyName)
		{
			base.NotifyPropertyChanged(propertyName);

			// After the base notification, the matching edit or combo box property is also
			// announced so bound controls refresh.
			if (propertyName == "Station")
			{
				base.NotifyPropertyChanged("StationComboBoxItem");
			}
			else if (propertyName == "SkewAngle")
			{
				base.NotifyPropertyChanged("SkewAngleEditBoxItem");
			}
			else if (propertyName == "Azimuth")
			{
				base.NotifyPropertyChanged("AzimuthEditBoxItem");
			}
			else if (propertyName == "DisplayGroundLevel")
			{
				base.NotifyPropertyChanged("DisplayGroundLevelEditBoxItem");
			}
		}

		#endregion 
	   #region Validation 

		/// <summary>
		/// Gets the BElement's own validator for self-validation. This should be the same validator as the Context Validation validator.
		/// For example, assign a <see cref="M:BNewRoabrinoZaContextValidator.BElementValidator2"/> instance to both this.Context.Validator
		/// and this.Validator.
		/// </summary>
		/// <value></value>
		public BElementValidator2 Validator
		{
			get
			{
				if (this.validator == null)
				{
					
					// Created once, with ValidationFunction_BSupport registered as its function.
					this.validator = new BElementValidator2(this);

					this.validator.AddValidationFunction(this.ValidationFunction_BSupport);
				}

				return this.validator;
			}
		}

		/// <summary>
		/// Validations the function_ BSupport.
		/// </summary>
		/// <param name="element">The element.</param>
		/// <param name="errorMessages">The error messages.</param>
		/// <returns>The validation errors count</returns>
		protected int ValidationFunction_BSupport(BElement element, BElementMessages errorMessages)
		{
			// Returns the number of failed checks: ground level offset, minimum height, and left
			// width, right width and height each greater than zero, plus whatever
			// OnValidatingBSupport adds; a zero left width alone gives 1 plus the hook's count.
			int errors = 0;

			errors += ValidateGroundLevelOffset(errorMessages, this);

			errors += ValidateMinHeight(errorMessages, this);
			
			errors += BElementValidator2.Compare(
				this, ActiveLeftWidthParameter, 0.0, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);

			errors += BElementValidator2.Compare(
				this,
				ActiveRightWidthParameter, 0.0, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			
			errors += BElementValidator2.Compare(
				this,
				ActiveHeightParameter, 0.0, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);

			errors += OnValidatingBSupport(errorMessages);

			return errors;
		}

		/// <summary>
		/// Called when [validating Bridge element].
		/// </summary>
		/// <param name="errorMessages">The error messages.</param>
		/// <returns></returns>
		protected virtual int OnValidatingBSupport(BElementMessages errorMessages)
		{
			// Default adds no errors; derived supports add their own checks here.
			return 0;
		}

		private int ValidateGroundLevelOffset(BElementMessages validationMessages, BElement element)
		{
			// Fails when the offset is non-positive and raises the bottom to or above the top: top
			// 110.0 and ground 100.0 give a limit of -10.0, so offset -10.0 fails (bottom 110.0)
			// and -5.0 passes (bottom 105.0).
			if (this.GroundLevelOffset <= 0 && this.GroundLevelOffset <= -(this.TopLevel - this.GroundLevel))
			{
				validationMessages.Add(this, ValidationStrings.GroundLevelOffset_ValidationError);
				return 1;
			}

			return 0; 
		}

		protected virtual int ValidateMinHeight(BElementMessages validationMessages, BElement element)
		{
			// Computed from current ground level and offset rather than the cached bottom level:
			// top 110.0, ground 100.0 and offset 2.0 give 12.0, which is compared with the default
			// minimum pier height.
			double height = this.TopLevel - (this.GroundLevel - this.GroundLevelOffset);

			if (height < BDefaultValue.Bridge.BSupport.MIN_HEIGHT_PIER)
			{
				validationMessages.Add(
					this, 
					string.Format(ValidationStrings.MinHeight_ValidationError,
					BParameter<IBLength>.DisplayFormatValue(this.Extension, height), 
					BParameter<IBLength>.DisplayFormatValue(this.Extension, BDefaultValue.Bridge.BSupport.MIN_HEIGHT_PIER)));

				return 1;
			}

			return 0;
		}

		public virtual double GetRoadLeftWidth(BElement el)
		{
			// Plain cross-section distance of the given element, without the alignment offset that
			// LeftWidth adds.
			BCrossSection cs = el.CrossSection;

			return cs.DistanceLeft;
		}

		public virtual double GetRoadRightWidth(BElement el)
		{
			BCrossSection cs = el.CrossSection;

			return cs.DistanceRight;
		}
		#endregion

        #region Public Properties

         /// <summary>
         /// Skew-derived angle used when requesting cross sections for the slopes.
         /// </summary>
         public double CrossSectionAngleRad
         {
             get
             {
                 return GetCrossSectionAngleRad(this.SkewAngle);
             }
         }

        #endregion

        #region Z

        /// <summary>
        /// Adds two vertical planes to the base planes, shifted from the element's vertical plane;
        /// the right one moves by minus the right distance plus offset, so right distance 4.0 and
        /// offset 0.5 give -4.5.
        /// </summary>
        public override IEnumerable<BPlane> GetPlanes()
        {
            foreach (var p in base.GetPlanes())
                yield return p;
            {
                BPlane plane = this.PlaneVerticalPlane.Move(
                    -CrossSection.DistanceRight - RightAlignmentOffset,
                    BElementSide.RightVertical);
                yield return plane;
            }

            {
                // Mirrors the right plane with a positive shift of left distance plus left offset,
                // e.g. 5.0 and 0.5 give 5.5.
                BPlane plane = this.PlaneVerticalPlane.Move(
                 CrossSection.DistanceLeft + LeftAlignmentOffset,
                BElementSide.LeftVertical);
                yield return plane;
            }
        }

        #endregion
    }
}
