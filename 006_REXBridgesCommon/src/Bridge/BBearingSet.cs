/*
 * Models a set of bearings and bearing pedestals across a bridge support, on one side of the road
 * or on both. Eleven lazily created parameters hold the shared dimensions, count and offsets.
 * Their ValueChanged handlers copy new values into every child BBearing and BBearingPedestal and
 * recompute the bearing spacing and pedestal heights, both taken from the road cross section at
 * the parent's station and skew. UpdateBearingCount keeps the two child lists the same length.
 * Parent station and skew changes arrive through a PropertyChanged subscription, made in the
 * normal constructor and again after deserialization, and validation checks the dimensions against
 * each other and against the offsets.
 */
namespace REX.Bridges.Common.Bridge
{
	using System;
	using System.Collections.Generic;
	using System.Collections.ObjectModel;
	using System.ComponentModel;
	using System.Linq;
	using System.Runtime.Serialization;
	using REX.Bridges.Common;
	using REX.Bridges.Common.Bridge;
	using REX.Bridges.Common.Geometry;
	using REX.Bridges.Common.Utilities;
	using REX.Bridges.Common.Bridge.ElementCategory;
	using Math = System.Math;
	using REX.Bridges.Common.Bridge.Validation;
	
	/// <summary>
	/// Summary description for BBearingSet.
	/// </summary>
	[Serializable]
	public class BBearingSet : BElementChild<BSupport>, IBElementWithValidation2
	{
		private static double defaultBearingPedestalMinHeight;
		private static double defaultLeftmostBearingOffset;
		private static double defaultRightmostBearingOffset;
		/// <summary>
		/// Upper bound used by NBearingsParameterStrongValidation. It is set to 30 in the static
		/// constructor and is publicly writable, so changing it changes the accepted count for
		/// every set.
		/// </summary>
		public static int MAX_NBearings;

		private BParameter<IBLength> bearingPedestalWidthParameter;
		private BParameter<IBLength> bearingPedestalMinHeightParameter;
		private BParameter<IBLength> bearingPedestalDepth1Parameter;
		private BParameter<IBLength> bearingPedestalDepth2Parameter;
		private BParameter<IBLength> bearingHeightParameter;
		private BParameter<IBLength> bearingDepthParameter;
		private BParameter<IBLength> bearingWidthParameter;
		private BParameter<IBNumber> nBearingsParameter;
		private BParameter<IBLength> bearingDistanceParameter;
		private BParameter<IBLength> leftmostBearingOffsetParameter;
		private BParameter<IBLength> rightmostBearingOffsetParameter;
		private BElementValidator2 validator;

		/// <summary>
		/// Key under which the bearing list is written in GetObjectData and read in OnCreating; the
		/// two calls must use the same text.
		/// </summary>
		protected string BearingsPropertyName = "Bearings";
		/// <summary>
		/// bearings and bearingPedestals are kept the same length and paired by index, because
		/// UpdateBearingCount adds and removes one of each per step.
		/// </summary>
		private readonly List<BBearing> bearings = new List<BBearing>();
		protected string BearingPedestalsPropertyName = "BearingPedestals";
		private readonly List<BBearingPedestal> bearingPedestals = new List<BBearingPedestal>();

		static BBearingSet()
		{
			defaultBearingPedestalMinHeight = BDefaultValue.Bridge.BBearingSet.DefaultBearingPedestalMinHeight;
			defaultLeftmostBearingOffset = BDefaultValue.Bridge.BBearingSet.DefaultLeftmostBearingOffset;
			defaultRightmostBearingOffset = BDefaultValue.Bridge.BBearingSet.DefaultRightmostBearingOffset;
			MAX_NBearings = 30;
		}

		/// <summary>
		/// Fills the lists, seeds the shared parameters from the first child's initial dimensions,
		/// then sets the offsets for the given side.
		/// </summary>
		public BBearingSet(BSupport parentElement, BElementSide roadSide)
			: base(parentElement)
		{
			// Four items are created so that the constructor can read defaults from bearings[0]
			// and bearingPedestals[0]. An NBearings below 1 here would make index 0 fail.
			NBearings = 4;
			// Called directly because the NBearings value-changed handler does nothing while
			// Initializing is true. The lists must hold items before index 0 is read below.
			UpdateBearingCount();
			// The bearing dimensions start from whatever the first bearing was created with, and
			// later bearings copy these values through SetParameterValuesOn.
			BearingHeight = bearings[0].Height;
			BearingDepth = bearings[0].Depth;
			BearingWidth = bearings[0].Width;
			BearingPedestalMinHeight = defaultBearingPedestalMinHeight;
			// The pedestal width is built from the left half of the first pedestal plus its right
			// half.
			BearingPedestalWidth = bearingPedestals[0].Width1 + bearingPedestals[0].Width2;
			BearingPedestalDepth1 = bearingPedestals[0].Depth1;
			BearingPedestalDepth2 = bearingPedestals[0].Depth2;
			Side = roadSide;
			// The offset on the inner side is half the pedestal width plus 0.5, and the outer
			// offset takes its default. For example, a pedestal width of 1.2 gives 0.5*1.2+0.5 =
			// 1.1.
			if (Side == BElementSide.Left)
			{
				LeftmostBearingOffset = defaultLeftmostBearingOffset;
				RightmostBearingOffset = 0.5 * BearingPedestalWidth + 0.5;
			}
			if (Side == BElementSide.Right)
			{
				LeftmostBearingOffset = 0.5 * BearingPedestalWidth + 0.5;
				RightmostBearingOffset = defaultRightmostBearingOffset;
			}
			// Both spans the full width, so both offsets use their defaults. Any other side value
			// leaves the offsets as the parameters already hold them.
			if (Side == BElementSide.Both)
			{
				LeftmostBearingOffset = defaultLeftmostBearingOffset;
				RightmostBearingOffset = defaultRightmostBearingOffset;
			}
			// Station is set last because its setter recalculates spacing and pedestal heights,
			// which read the offsets and pedestal width set above; an equal station returns early
			// without recalculating.
			Station = parentElement.Station;
			// Keeps Station and SkewAngle in step with the parent. Deserialized objects subscribe
			// again in OnCreated because this constructor does not run for them.
			parentElement.PropertyChanged += Parent_PropertyChanged;
		}

		public BBearingSet(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// Only Station and SkewAngle are tracked, and other parent property changes are ignored.
		/// Assigning SkewAngle here only triggers recalculation, since its getter always reads
		/// Parent.SkewAngle.
		/// </summary>
		private void Parent_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == "Station")
			{
				Station = Parent.Station;
			}
			if (e.PropertyName == "SkewAngle")
			{
				SkewAngle = Parent.SkewAngle;
			}
		}

		/// <summary>
		/// Restores the child lists after the base data. A new streaming context is passed through
		/// BElement.UpdateStreamingContext with this before the children are read. The keys match
		/// the ones GetObjectData writes.
		/// </summary>
		protected override void OnCreating(SerializationInfo info, StreamingContext context)
		{
			base.OnCreating(info, context);
			StreamingContext streamingContext = NewStreamingContext();
			BElement.UpdateStreamingContext(streamingContext, this);
			BEx.Deserialize(info, streamingContext, BearingsPropertyName, bearings);
			BEx.Deserialize(info, streamingContext, BearingPedestalsPropertyName, bearingPedestals);
		}

		/// <summary>
		/// The deserialization constructor makes no parent subscription, so it is restored here.
		/// </summary>
		protected override void OnCreated(SerializationInfo info, StreamingContext context)
		{
			base.OnCreated();
			Parent.PropertyChanged += Parent_PropertyChanged;
		}

		#region Parameters

		/// <summary>
		/// Created on first access: the parameter is built, its ValueChanged handler is attached
		/// and a maximum-length check is added. Every Core property below follows this pattern and
		/// always returns the field.
		/// </summary>
		protected virtual BParameter<IBLength> BearingPedestalWidthParameterCore
		{
			get
			{
				if (bearingPedestalWidthParameter == null)
				{
					bearingPedestalWidthParameter = new BParameter<IBLength>(this, "Bearings_BearingPedestalWidth", Resources.Strings.BParameterSymbol.BearingPedestalWidth, "Dimensions");
					bearingPedestalWidthParameter.ValueChanged += BearingPedestalWidthParameter_ValueChanged;
					bearingPedestalWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalWidthParameter));
				}
				return bearingPedestalWidthParameter;
			}
		}

		/// <summary>
		/// A new width changes each pedestal's two halves and the pedestal heights, which scale
		/// with BearingPedestalWidth; the spacing is recomputed as well.
		/// </summary>
		private void BearingPedestalWidthParameter_ValueChanged(object sender, EventArgs e)
		{
			UpdatePedestalWidths();
			CalculateBearingDistance();
			CalculateBearingPedestals();
		}

		/// <summary>
		/// The public property reads and writes through this wrapper. When Parameters does not
		/// contain the Core parameter, the wrapper returns BParameter&lt;IBLength&gt;.Empty
		/// instead, and every wrapper below works the same way.
		/// </summary>
		private BParameter<IBLength> BearingPedestalWidthParameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalWidthParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalWidthParameterCore;
			}
		}

		protected virtual BParameter<IBLength> BearingPedestalMinHeightParameterCore
		{
			get
			{
				if (bearingPedestalMinHeightParameter == null)
				{
					bearingPedestalMinHeightParameter = new BParameter<IBLength>(this, "Bearings_MinBearingPedestalHeight", Resources.Strings.BParameterSymbol.MinBearingPedestalHeight, "Dimensions");
					bearingPedestalMinHeightParameter.ValueChanged += BearingPedestalMinHeightParameter_ValueChanged;
					bearingPedestalMinHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalMinHeightParameter));
				}
				return bearingPedestalMinHeightParameter;
			}
		}

		/// <summary>
		/// Pedestal heights are built on top of the minimum height, so a new minimum redoes them.
		/// </summary>
		private void BearingPedestalMinHeightParameter_ValueChanged(object sender, EventArgs e)
		{
			CalculateBearingPedestals();
		}

		private BParameter<IBLength> BearingPedestalMinHeightParameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalMinHeightParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalMinHeightParameterCore;
			}
		}

		protected virtual BParameter<IBLength> BearingPedestalDepth1ParameterCore
		{
			get
			{
				if (bearingPedestalDepth1Parameter == null)
				{
					bearingPedestalDepth1Parameter = new BParameter<IBLength>(this, "Bearings_BearingPedestalDepth1", Resources.Strings.BParameterSymbol.BearingPedestalDepth1, "Dimensions");
					bearingPedestalDepth1Parameter.ValueChanged += BearingPedestalDepth1Parameter_ValueChanged;
					bearingPedestalDepth1Parameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalDepth1Parameter));
				}
				return bearingPedestalDepth1Parameter;
			}
		}

		/// <summary>
		/// Depth changes are only copied to every pedestal, because neither the heights nor the
		/// spacing depend on depth.
		/// </summary>
		private void BearingPedestalDepth1Parameter_ValueChanged(object sender, EventArgs e)
		{
			UpdatePedestalDepth1();
		}

		private BParameter<IBLength> BearingPedestalDepth1Parameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalDepth1ParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalDepth1ParameterCore;
			}
		}

		protected virtual BParameter<IBLength> BearingPedestalDepth2ParameterCore
		{
			get
			{
				if (bearingPedestalDepth2Parameter == null)
				{
					bearingPedestalDepth2Parameter = new BParameter<IBLength>(this, "Bearings_BearingPedestalDepth2", Resources.Strings.BParameterSymbol.BearingPedestalDepth2, "Dimensions");
					bearingPedestalDepth2Parameter.ValueChanged += BearingPedestalDepth2Parameter_ValueChanged;
					bearingPedestalDepth2Parameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingPedestalDepth2Parameter));
				}
				return bearingPedestalDepth2Parameter;
			}
		}

		private void BearingPedestalDepth2Parameter_ValueChanged(object sender, EventArgs e)
		{
			UpdatePedestalDepth2();
		}

		private BParameter<IBLength> BearingPedestalDepth2Parameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalDepth2ParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalDepth2ParameterCore;
			}
		}

		protected virtual BParameter<IBLength> BearingHeightParameterCore
		{
			get
			{
				if (bearingHeightParameter == null)
				{
					bearingHeightParameter = new BParameter<IBLength>(this, "Bearings_BearingHeight", Resources.Strings.BParameterSymbol.BearingHeight, "Dimensions");
					bearingHeightParameter.ValueChanged += BearingHeightParameter_ValueChanged;
					bearingHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingHeightParameter));
				}
				return bearingHeightParameter;
			}
		}

		/// <summary>
		/// Copies the shared height to every bearing. BearingDepth and BearingWidth have matching
		/// handlers.
		/// </summary>
		private void BearingHeightParameter_ValueChanged(object sender, EventArgs e)
		{
			UpdateBearingHeights();
		}

		private BParameter<IBLength> BearingHeightParameter
		{
			get
			{
				if (!Parameters.Contains(BearingHeightParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingHeightParameterCore;
			}
		}

		protected virtual BParameter<IBLength> BearingDepthParameterCore
		{
			get
			{
				if (bearingDepthParameter == null)
				{
					bearingDepthParameter = new BParameter<IBLength>(this, "Bearings_BearingDepth", Resources.Strings.BParameterSymbol.BearingDepth, "Dimensions");
					bearingDepthParameter.ValueChanged += BearingDepthParameter_ValueChanged;
					bearingDepthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingDepthParameter));
				}
				return bearingDepthParameter;
			}
		}

		private void BearingDepthParameter_ValueChanged(object sender, EventArgs e)
		{
			UpdateBearingDepths();
		}

		private BParameter<IBLength> BearingDepthParameter
		{
			get
			{
				if (!Parameters.Contains(BearingDepthParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingDepthParameterCore;
			}
		}

		protected virtual BParameter<IBLength> BearingWidthParameterCore
		{
			get
			{
				if (bearingWidthParameter == null)
				{
					bearingWidthParameter = new BParameter<IBLength>(this, "Bearings_BearingWidth", Resources.Strings.BParameterSymbol.BearingWidth, "Dimensions");
					bearingWidthParameter.ValueChanged += BearingWidthParameter_ValueChanged;
					bearingWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingWidthParameter));
				}
				return bearingWidthParameter;
			}
		}

		private void BearingWidthParameter_ValueChanged(object sender, EventArgs e)
		{
			UpdateBearingWidths();
		}

		private BParameter<IBLength> BearingWidthParameter
		{
			get
			{
				if (!Parameters.Contains(BearingWidthParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingWidthParameterCore;
			}
		}

		/// <summary>
		/// Unlike the length parameters, the count is checked by
		/// NBearingsParameterStrongValidation, which accepts values from 1 to MAX_NBearings.
		/// </summary>
		protected virtual BParameter<IBNumber> NBearingsParameterCore
		{
			get
			{
				if (nBearingsParameter == null)
				{
					nBearingsParameter = new BParameter<IBNumber>(this, "Bearings_NBearings", Resources.Strings.BParameterSymbol.NBearings, "Dimensions");
					nBearingsParameter.ValueChanged += NBearingsParameter_ValueChanged;
					nBearingsParameter.AddValidationFunction(new Func<IBParameter, double, bool>(NBearingsParameterStrongValidation));
				}
				return nBearingsParameter;
			}
		}

		/// <summary>
		/// While Initializing is true, a new count does not rebuild the lists. Otherwise the lists
		/// grow or shrink to the new count.
		/// </summary>
		private void NBearingsParameter_ValueChanged(object sender, EventArgs e)
		{
			if (Initializing)
			{
				return;
			}
			UpdateBearingCount();
		}

		/// <summary>
		/// Brings both lists to NBearings, then recomputes spacing and heights. For example, going
		/// from 2 to 4 adds bearings numbered 3 and 4 (Count + 1 at creation) with one pedestal
		/// each, and going from 4 to 2 removes the last two of each. Equal counts return early
		/// without any recalculation.
		/// </summary>
		private void UpdateBearingCount()
		{
			if (bearings.Count == NBearings)
			{
				return;
			}
			if (bearings.Count < NBearings)
			{
				for (int i = bearings.Count; i < NBearings; i++)
				{
					BBearing bearing = new BBearing(this, bearings.Count + 1);
					bearings.Add(bearing);
					// Each new bearing after the first copies the first one's family name and the
					// shared dimensions. Only the first bearing is subscribed to
					// FamilyTypeNameChanged, so only its family type drives the shared dimensions.
					if (bearings.Count > 1)
					{
						bearings[bearings.Count - 1].FamilyName = bearings[0].FamilyName;
						SetParameterValuesOn(bearings[bearings.Count - 1]);
					}
					else if (bearings.Count == 1)
					{
						bearing.FamilyTypeNameChanged += FirstBearing_FamilyTypeNameChanged;
					}
					// The first pedestal keeps its own initial dimensions, which the constructor
					// reads into the shared parameters. Later pedestals get the shared values.
					BBearingPedestal pedestal = new BBearingPedestal(this, bearingPedestals.Count + 1);
					bearingPedestals.Add(pedestal);
					if (bearingPedestals.Count > 1)
					{
						SetParameterValuesOn(bearingPedestals[bearingPedestals.Count - 1]);
					}
				}
			}
			else if (bearings.Count > NBearings)
			{
				// Items are removed from the end of both lists in lockstep, which keeps bearing i
				// paired with pedestal i. The first bearing keeps its subscription because it is
				// never removed while NBearings is at least 1.
				while (bearings.Count > NBearings)
				{
					bearings.RemoveAt(bearings.Count - 1);
					bearingPedestals.RemoveAt(bearingPedestals.Count - 1);
				}
			}
			CalculateBearingDistance();
			CalculateBearingPedestals();
		}

		/// <summary>
		/// Raised only by the first bearing. Assigning the three properties sets the shared
		/// parameters, and when those raise ValueChanged the handlers above copy the values to
		/// every bearing.
		/// </summary>
		private void FirstBearing_FamilyTypeNameChanged(object sender, EventArgs e)
		{
			BBearing bearing = (BBearing)sender;
			BearingDepth = bearing.Depth;
			BearingHeight = bearing.Height;
			BearingWidth = bearing.Width;
		}

		/// <summary>
		/// With the default limit, 0.5 fails and 30 passes. A fractional value such as 2.5 also
		/// passes and is later truncated to 2 by the NBearings getter.
		/// </summary>
		public virtual bool NBearingsParameterStrongValidation(IBParameter param, double value)
		{
			if (value < 1d)
			{
				return false;
			}
			if (value > MAX_NBearings)
			{
				return false;
			}
			return true;
		}

		private BParameter<IBNumber> NBearingsParameter
		{
			get
			{
				if (!Parameters.Contains(NBearingsParameterCore))
				{
					return BParameter<IBNumber>.Empty;
				}
				return NBearingsParameterCore;
			}
		}

		/// <summary>
		/// A read-only derived value with no ValueChanged handler. Only CalculateBearingDistance
		/// sets it, through the BearingDistance property.
		/// </summary>
		protected virtual BParameter<IBLength> BearingDistanceParameterCore
		{
			get
			{
				if (bearingDistanceParameter == null)
				{
					bearingDistanceParameter = new BParameter<IBLength>(this, "Bearings_BearingDistance", Resources.Strings.BParameterSymbol.BearingDistance, "Dimensions");
					bearingDistanceParameter.ReadOnly = true;
					bearingDistanceParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(bearingDistanceParameter));
				}
				return bearingDistanceParameter;
			}
		}

		private BParameter<IBLength> BearingDistanceParameter
		{
			get
			{
				if (!Parameters.Contains(BearingDistanceParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingDistanceParameterCore;
			}
		}

		protected virtual BParameter<IBLength> LeftmostBearingOffsetParameterCore
		{
			get
			{
				if (leftmostBearingOffsetParameter == null)
				{
					leftmostBearingOffsetParameter = new BParameter<IBLength>(this, "Bearings_LeftmostBearingOffset", Resources.Strings.BParameterSymbol.LeftmostBearingOffset, "Dimensions");
					leftmostBearingOffsetParameter.ValueChanged += LeftmostBearingOffsetParameter_ValueChanged;
					leftmostBearingOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(leftmostBearingOffsetParameter));
				}
				return leftmostBearingOffsetParameter;
			}
		}

		/// <summary>
		/// Either offset changes the usable width, so the spacing is recomputed; pedestal heights
		/// do not depend on the offsets.
		/// </summary>
		private void LeftmostBearingOffsetParameter_ValueChanged(object sender, EventArgs e)
		{
			CalculateBearingDistance();
		}

		private BParameter<IBLength> LeftmostBearingOffsetParameter
		{
			get
			{
				if (!Parameters.Contains(LeftmostBearingOffsetParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return LeftmostBearingOffsetParameterCore;
			}
		}

		protected virtual BParameter<IBLength> RightmostBearingOffsetParameterCore
		{
			get
			{
				if (rightmostBearingOffsetParameter == null)
				{
					rightmostBearingOffsetParameter = new BParameter<IBLength>(this, "Bearings_RightmostBearingOffset", Resources.Strings.BParameterSymbol.RightmostBearingOffset, "Dimensions");
					rightmostBearingOffsetParameter.ValueChanged += RightmostBearingOffsetParameter_ValueChanged;
					rightmostBearingOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(rightmostBearingOffsetParameter));
				}
				return rightmostBearingOffsetParameter;
			}
		}

		private void RightmostBearingOffsetParameter_ValueChanged(object sender, EventArgs e)
		{
			CalculateBearingDistance();
		}

		private BParameter<IBLength> RightmostBearingOffsetParameter
		{
			get
			{
				if (!Parameters.Contains(RightmostBearingOffsetParameterCore))
				{
					return BParameter<IBLength>.Empty;
				}
				return RightmostBearingOffsetParameterCore;
			}
		}

		#endregion

		/// <summary>
		/// Writes the two child lists after the base data, under the keys that OnCreating reads.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			BEx.Serialize(info, context, BearingsPropertyName, bearings);
			BEx.Serialize(info, context, BearingPedestalsPropertyName, bearingPedestals);
		}

		/// <summary>
		/// Tests whether a proposed count fits side by side in the width left by the proposed
		/// offsets, with each bearing needing one pedestal width. For example, width 10 and
		/// pedestal width 2.5 give ratio 4, so 4 bearings pass and 5 fail. When either width is
		/// zero or negative, the check is skipped and true is returned.
		/// </summary>
		public bool CheckNBearingsAndOffsets(int nbearings, double leftmostbearingOffset, double rightmostbearingOffset)
		{
			double width = GetWidth(leftmostbearingOffset, rightmostbearingOffset);
			if (BearingPedestalWidth > 0d && width > 0d)
			{
				double ratio = width / BearingPedestalWidth;
				if (nbearings > Math.Floor(ratio))
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Yields all eleven Core instances, creating any that do not exist yet.
		/// </summary>
		public override IEnumerable<IBParameter> GetParameters()
		{
			yield return BearingPedestalWidthParameterCore;
			yield return BearingPedestalMinHeightParameterCore;
			yield return BearingPedestalDepth1ParameterCore;
			yield return BearingPedestalDepth2ParameterCore;
			yield return BearingHeightParameterCore;
			yield return BearingDepthParameterCore;
			yield return BearingWidthParameterCore;
			yield return NBearingsParameterCore;
			yield return BearingDistanceParameterCore;
			yield return LeftmostBearingOffsetParameterCore;
			yield return RightmostBearingOffsetParameterCore;
		}

		/// <summary>
		/// Copies the shared dimensions and the station onto one bearing.
		/// </summary>
		protected virtual void SetParameterValuesOn(BBearing b)
		{
			b.Depth = BearingDepth;
			b.Width = BearingWidth;
			b.Height = BearingHeight;
			b.Station = Station;
		}

		/// <summary>
		/// Splits the pedestal width evenly into its two halves. For example, 1.2 gives Width1 =
		/// Width2 = 0.6, the reverse of the sum taken in the constructor.
		/// </summary>
		protected virtual void SetParameterValuesOn(BBearingPedestal bs)
		{
			bs.Depth1 = BearingPedestalDepth1;
			bs.Depth2 = BearingPedestalDepth2;
			bs.Width1 = BearingPedestalWidth / 2d;
			bs.Width2 = BearingPedestalWidth / 2d;
			bs.Station = Station;
		}

		/// <summary>
		/// Returns a read-only view over the live list, so callers see later count changes but
		/// cannot add or remove items.
		/// </summary>
		public ReadOnlyCollection<BBearing> GetBearings()
		{
			return bearings.AsReadOnly();
		}

		public ReadOnlyCollection<BBearingPedestal> GetBearingPedestals()
		{
			return bearingPedestals.AsReadOnly();
		}

		public double GetWidth()
		{
			return GetWidth(LeftmostBearingOffset, RightmostBearingOffset);
		}

		/// <summary>
		/// Takes the road cross section at the parent's station and skew and subtracts both offsets
		/// from this side's distance. For example, Left with DistanceLeft 6 and offsets 1 and 1.5
		/// gives 3.5, while Both adds DistanceLeft and DistanceRight first. Any other side starts
		/// from 0.
		/// </summary>
		public double GetWidth(double leftmostbearingOffset, double rightmostBearingOffset)
		{
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(Parent.Station, Parent.SkewAngleForCrossSection);
			double distance = 0d;
			if (Side == BElementSide.Left)
			{
				distance = crossSection.DistanceLeft;
			}
			if (Side == BElementSide.Right)
			{
				distance = crossSection.DistanceRight;
			}
			if (Side == BElementSide.Both)
			{
				distance = crossSection.DistanceLeft + crossSection.DistanceRight;
			}
			return distance - leftmostbearingOffset - rightmostBearingOffset;
		}

		/// <summary>
		/// This and the Update methods below copy one shared value to every child. Each is called
		/// from its matching parameter handler.
		/// </summary>
		private void UpdatePedestalWidths()
		{
			foreach (BBearingPedestal pedestal in GetBearingPedestals())
			{
				pedestal.Width1 = BearingPedestalWidth / 2d;
				pedestal.Width2 = BearingPedestalWidth / 2d;
			}
		}

		private void UpdatePedestalDepth1()
		{
			foreach (BBearingPedestal pedestal in GetBearingPedestals())
			{
				pedestal.Depth1 = BearingPedestalDepth1;
			}
		}

		private void UpdatePedestalDepth2()
		{
			foreach (BBearingPedestal pedestal in GetBearingPedestals())
			{
				pedestal.Depth2 = BearingPedestalDepth2;
			}
		}

		private void UpdateBearingHeights()
		{
			foreach (BBearing bearing in GetBearings())
			{
				bearing.Height = BearingHeight;
			}
		}

		private void UpdateBearingDepths()
		{
			foreach (BBearing bearing in GetBearings())
			{
				bearing.Depth = BearingDepth;
			}
		}

		private void UpdateBearingWidths()
		{
			foreach (BBearing bearing in GetBearings())
			{
				bearing.Width = BearingWidth;
			}
		}

		/// <summary>
		/// Yields all bearings first, then all pedestals.
		/// </summary>
		public override IEnumerable<BElement> GetElements()
		{
			foreach (BBearing bearing in bearings)
			{
				yield return bearing;
			}
			foreach (BBearingPedestal pedestal in bearingPedestals)
			{
				yield return pedestal;
			}
		}

		/// <summary>
		/// Overload for callers that do not need the central height.
		/// </summary>
		public void CalculateBearingPedestals()
		{
			double centralHeight;
			CalculateBearingPedestals(out centralHeight);
		}

		/// <summary>
		/// Spreads the usable width over the gaps between bearings, so width 9 with 4 bearings
		/// gives 9 / 3 = 3. A single bearing has no gap, so the spacing is set to 0, which also
		/// avoids dividing by zero and makes validation skip the spacing check.
		/// </summary>
		public void CalculateBearingDistance()
		{
			double width = GetWidth();
			if (NBearings == 1)
			{
				BearingDistance = 0d;
				return;
			}
			BearingDistance = width / (NBearings - 1);
		}

		/// <summary>
		/// Sets each pedestal's four corner heights from the minimum height and the cross-slope
		/// rises over the pedestal width. Only parents in the two-slope category are handled.
		/// Otherwise only centralHeight is set, to the minimum height, and pedestal heights are
		/// left as they are.
		/// </summary>
		public void CalculateBearingPedestals(out double centralHeight)
		{
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(Parent.Station, Parent.SkewAngleForCrossSection);
			centralHeight = BearingPedestalMinHeight;
			if (Parent.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				// The angles go to Math.Tan, so they are in radians, and their absolute values
				// give positive rises. For example, pedestal width 2, AngleLeft 0.1 and AngleRight
				// -0.05 give riseLeft ≈ 0.2007 and riseRight ≈ 0.1001, so the left side is
				// steeper.
				bool leftSteeper = Math.Abs(crossSection.AngleLeft) > Math.Abs(crossSection.AngleRight);
				double riseLeft = BearingPedestalWidth * Math.Tan(Math.Abs(crossSection.AngleLeft));
				double riseRight = BearingPedestalWidth * Math.Tan(Math.Abs(crossSection.AngleRight));
				// Half the difference between the steeper and the flatter rise; in the example,
				// (0.2007 - 0.1001) / 2 ≈ 0.0503. The central height adds half the steeper rise,
				// giving minimum + 0.1003.
				double halfDifference = leftSteeper ? riseLeft - riseRight : riseRight - riseLeft;
				halfDifference /= 2d;
				centralHeight = centralHeight + (leftSteeper ? riseLeft : riseRight) / 2d;
				// The flatter rise is raised by that half difference, so in the example riseRight
				// becomes about 0.1504.
				if (leftSteeper)
				{
					riseRight += halfDifference;
				}
				else
				{
					riseLeft += halfDifference;
				}
				foreach (BBearingPedestal pedestal in GetBearingPedestals())
				{
					// For the left side, the sign of AngleLeft decides whether H1 or H3 carries
					// the rise. The other corner stays at the minimum, plus the half difference
					// when the right side is steeper. H2 and H4 copy H1 and H3.
					if (Side == BElementSide.Left)
					{
						if (crossSection.AngleLeft < 0d)
						{
							pedestal.H1 = BearingPedestalMinHeight + riseLeft;
							pedestal.H3 = BearingPedestalMinHeight;
							if (!leftSteeper)
							{
								pedestal.H3 += halfDifference;
							}
						}
						else
						{
							pedestal.H1 = BearingPedestalMinHeight;
							pedestal.H3 = BearingPedestalMinHeight + riseLeft;
							if (!leftSteeper)
							{
								pedestal.H1 += halfDifference;
							}
						}
						pedestal.H2 = pedestal.H1;
						pedestal.H4 = pedestal.H3;
					}
					// Mirrors the left case: the sign of AngleRight picks the raised corner, and
					// the lower corner gets the half difference when the left side is steeper.
					// With AngleRight 0.05 the rises are unchanged from the example, giving H1 =
					// minimum + 0.1504 and H3 = minimum + 0.0503.
					if (Side == BElementSide.Right)
					{
						if (crossSection.AngleRight > 0d)
						{
							pedestal.H1 = BearingPedestalMinHeight + riseRight;
							pedestal.H3 = BearingPedestalMinHeight;
							if (leftSteeper)
							{
								pedestal.H3 += halfDifference;
							}
						}
						else
						{
							pedestal.H1 = BearingPedestalMinHeight;
							pedestal.H3 = BearingPedestalMinHeight + riseRight;
							if (leftSteeper)
							{
								pedestal.H1 += halfDifference;
							}
						}
						pedestal.H4 = pedestal.H3;
						pedestal.H2 = pedestal.H1;
					}
				}
			}
		}

		/// <summary>
		/// Changing the side changes which cross-section distances GetWidth uses, so the spacing is
		/// recomputed; the pedestal heights are not.
		/// </summary>
		public override BElementSide Side
		{
			get
			{
				return base.Side;
			}
			set
			{
				base.Side = value;
				CalculateBearingDistance();
			}
		}

		/// <summary>
		/// Left and Right add a side label. For Both and any other value the label is empty, so the
		/// result ends in a space.
		/// </summary>
		public override string Name
		{
			get
			{
				string side = "";
				if (Side == BElementSide.Left)
				{
					side = Resources.Strings.Bridge.BElementSide_Left;
				}
				if (Side == BElementSide.Right)
				{
					side = Resources.Strings.Bridge.BElementSide_Right;
				}
				return Parent.Name + ", " + Resources.Strings.Bridge.ElementName_BBearingSet + " " + side;
			}
		}

		public override bool EnableBElementWithFirstMechanism
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// An equal value returns early. Otherwise the station goes to every child, and spacing and
		/// heights are recomputed; GetWidth reads the cross section at Parent.Station.
		/// </summary>
		public override double Station
		{
			get
			{
				return base.Station;
			}
			set
			{
				if (value == base.Station)
				{
					return;
				}
				base.Station = value;
				foreach (BBearing bearing in bearings)
				{
					bearing.Station = Station;
				}
				foreach (BBearingPedestal pedestal in bearingPedestals)
				{
					pedestal.Station = Station;
				}
				CalculateBearingDistance();
				CalculateBearingPedestals();
			}
		}

		/// <summary>
		/// The getter always returns the parent's skew, and the setter stores nothing. Assigning
		/// only recomputes spacing and heights, which read Parent.SkewAngleForCrossSection.
		/// </summary>
		public override double SkewAngle
		{
			get
			{
				return Parent.SkewAngle;
			}
			set
			{
				CalculateBearingDistance();
				CalculateBearingPedestals();
			}
		}

		/// <summary>
		/// The cast truncates toward zero, so a stored 3.7 reads as 3.
		/// </summary>
		public int NBearings
		{
			get { return (int)NBearingsParameter.Value; }
			set { NBearingsParameter.Value = value; }
		}

		/// <summary>
		/// Each of these properties reads and writes the Value of its wrapper parameter, so
		/// assignments go through that parameter, its checks and its handler.
		/// </summary>
		public double BearingPedestalWidth
		{
			get { return BearingPedestalWidthParameter.Value; }
			set { BearingPedestalWidthParameter.Value = value; }
		}

		public double BearingPedestalDepth1
		{
			get { return BearingPedestalDepth1Parameter.Value; }
			set { BearingPedestalDepth1Parameter.Value = value; }
		}

		public double BearingPedestalDepth2
		{
			get { return BearingPedestalDepth2Parameter.Value; }
			set { BearingPedestalDepth2Parameter.Value = value; }
		}

		public double BearingPedestalMinHeight
		{
			get { return BearingPedestalMinHeightParameter.Value; }
			set { BearingPedestalMinHeightParameter.Value = value; }
		}

		public double BearingHeight
		{
			get { return BearingHeightParameter.Value; }
			set { BearingHeightParameter.Value = value; }
		}

		public double BearingWidth
		{
			get { return BearingWidthParameter.Value; }
			set { BearingWidthParameter.Value = value; }
		}

		public double BearingDepth
		{
			get { return BearingDepthParameter.Value; }
			set { BearingDepthParameter.Value = value; }
		}

		public double LeftmostBearingOffset
		{
			get { return LeftmostBearingOffsetParameter.Value; }
			set { LeftmostBearingOffsetParameter.Value = value; }
		}

		public double RightmostBearingOffset
		{
			get { return RightmostBearingOffsetParameter.Value; }
			set { RightmostBearingOffsetParameter.Value = value; }
		}

		/// <summary>
		/// CalculateBearingDistance overwrites this value whenever the width, count, side, station
		/// or skew changes.
		/// </summary>
		public double BearingDistance
		{
			get { return BearingDistanceParameter.Value; }
			set { BearingDistanceParameter.Value = value; }
		}

		public override bool IsCollection
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Created on first use, with BearingSet_Validation as its only function.
		/// </summary>
		public BElementValidator2 Validator
		{
			get
			{
				if (validator == null)
				{
					validator = new BElementValidator2(this);
					validator.AddValidationFunction(new BElementValidationFunctionDelegate(BearingSet_Validation));
				}
				return validator;
			}
		}

		/// <summary>
		/// Adds up the error counts from each check. The spacing must be at least the pedestal
		/// width unless it is 0, the single-bearing case. For example, spacing 3 with pedestal
		/// width 2.5 passes and spacing 2 fails, and the hint names the offsets and count that
		/// produce the spacing.
		/// </summary>
		protected int BearingSet_Validation(BElement element, BElementMessages errorMessages)
		{
			int errors = 0;
			errors += BElementValidator2.Compare(this, NBearingsParameter, 0d, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			if (BearingDistance != 0d)
			{
				string message = Resources.Strings.Validation.Validation_Calculated + " " + BearingDistanceParameter.Text + " " + Resources.Strings.Validation.Validation_Value;
				string hint = Resources.Strings.Validation.Validation_Change + " " + LeftmostBearingOffsetParameter.Text + ", " + RightmostBearingOffsetParameter.Text + " or " + NBearingsParameter.Text + " " + Resources.Strings.Validation.Validation_ToCorrectThis;
				errors += BElementValidator2.Compare(this, BearingDistanceParameter, BearingPedestalWidthParameter, BParameterComparisonType.GreaterThanOrEqual, message, null, hint, errorMessages);
			}
			errors += BElementValidator2.Compare(this, BearingPedestalWidthParameter, 0d, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			errors += BElementValidator2.Compare(this, BearingPedestalDepth1Parameter, 0d, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			errors += BElementValidator2.Compare(this, BearingPedestalDepth2Parameter, 0d, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			errors += BElementValidator2.Compare(this, BearingPedestalMinHeightParameter, 0d, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			errors += BElementValidator2.Compare(this, BearingHeightParameter, 0d, BParameterComparisonType.GreaterThan, null, "", null, errorMessages);
			// Bearing depth may be at most twice each pedestal depth. For example, Depth1 0.3 and
			// Depth2 0.25 limit it to 0.5.
			errors += BElementValidator2.Compare(this, BearingDepthParameter, BearingPedestalDepth1 * 2d, BParameterComparisonType.LessThanOrEqual, null, BearingPedestalDepth1Parameter.Text + "*2", null, errorMessages);
			errors += BElementValidator2.Compare(this, BearingDepthParameter, BearingPedestalDepth2 * 2d, BParameterComparisonType.LessThanOrEqual, null, BearingPedestalDepth2Parameter.Text + "*2", null, errorMessages);
			errors += BElementValidator2.Compare(this, BearingWidthParameter, BearingPedestalWidthParameter, BParameterComparisonType.LessThanOrEqual, null, null, null, errorMessages);
			// Offsets are checked against the alignment on the outer side and against the centre
			// on the inner side. Both checks both offsets against the alignment.
			if (Side == BElementSide.Left)
			{
				errors += this.Bridge.ValidateLeftmostBearingOffsetToAlignment(errorMessages, this);
				errors += this.Bridge.ValidateRightmostBearingOffsetToCenter(errorMessages, this);
			}
			if (Side == BElementSide.Right)
			{
				errors += this.Bridge.ValidateLeftmostBearingOffsetToCenter(errorMessages, this);
				errors += this.Bridge.ValidateRightmostBearingOffsetToAlignment(errorMessages, this);
			}
			if (Side == BElementSide.Both)
			{
				errors += this.Bridge.ValidateLeftmostBearingOffsetToAlignment(errorMessages, this);
				errors += this.Bridge.ValidateRightmostBearingOffsetToAlignment(errorMessages, this);
			}
			return errors;
		}
} // REX.Bridges.Common.Bridge.BBearingSet
} // REX.Bridges.Common.Bridge
