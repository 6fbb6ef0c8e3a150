using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Bridge
{
	/// <summary>
	/// Represents a set of <see cref="BBearingPedestal2"/> objects.
	/// <para></para>
	/// Created historically when there was not yet BBearingPedestal2 class and BBearingPedestal class with one dynamic parameter of category BBearing.
	/// This class was derived from <see cref="IBArrayElement"/> interface. The array was created one-sided and symetric.
	/// For skew supports a change of skew angle and position of the support requested a recreation of the array 
	/// of <see cref="BBearingPedestal2"/>. (The array is owned by a support. Support serves all elements of the arrey as slave.)
	/// No default values were implemented and the values engineer had to have handy every time he wanted to create 
	/// a bearing array. There was lots of mandatory input.
	/// A new class <see cref="BBearingPedestalSet"/> derived from <see cref="BOnSupportElementSet{TElement}"/> creates the array 
	/// of <see cref="BBearingPedestal2"/> and implements default values. The notification event passes also information about property
	/// that has changed. Therefore both support and array may react on all mentioned and analogic changes.
	/// Moreover logic is much easier to follow because of the association with <see cref="BWallElementSet"/>,
	/// <see cref="BBearingSet"/> and <see cref="BElementSet"/> class.
	/// </summary>
	[Serializable]
	public class BBearingPedestalSet : BOnSupportElementSet<BBearingPedestal2>
	{
		/// <summary>
		/// Width of the whole bearing pedestal. The same though two separate <see cref="BBearingPedestal2"/> are created (WidthLeft and WidthRight).
		/// </summary>
		public double BearingPedestalWidth
		{
			get { return ActiveBearingPedestalWidthParameter.Value; }
			set { ActiveBearingPedestalWidthParameter.Value = value; }
		}

		/// <summary>
		/// Depth of the upper layer.
		/// </summary>
		public double BearingPedestalDepth1
		{
			get { return ActiveBearingPedestalDepth1Parameter.Value; }
			set { ActiveBearingPedestalDepth1Parameter.Value = value; }
		}

		/// <summary>
		/// Depth of the lower layer.
		/// </summary>
		public double BearingPedestalDepth2
		{
			get { return ActiveBearingPedestalDepth2Parameter.Value; }
			set { ActiveBearingPedestalDepth2Parameter.Value = value; }
		}

		/// <summary>
		/// Minimum height of the central point of the bearing layout that suits only for the same lowest point in roll angle direction. 
		/// This height is counted between IP of support and the lowest height of bearings in the same line from IP in the direction of the roll angle.
		/// <para></para>
		/// Optimum (from both the structural and mantenance point of view) is to have bearings at the same level. See 
		/// "Seismic Design and retrofit of highway bridges" (2007), chapter 6. However this is valid only for the same direction of the roll of a superstructure.
		/// <para></para>
		/// When it comes to the horizontal alignment considered together with the vertical alignment there is often a case with a positive rotation of
		/// a superstructure along the roll angle and positive or negative further rotation of the superstructure along the skew angle. 
		/// These two angles have to be compounded. 
		/// Given the chosen bearing type the lowest corner of the bearing may be both either the one on the side of support axis or the one distant from it.
		/// Therefore it may be more efficient in certain cases to make both lowest corners of bearings at the same level. 
		/// This value specifies the height from central point of the bearing layout to the lowest corner.
		/// </summary>
		public double BearingPedestalMinHeight
		{
			get { return ActiveBearingPedestalMinHeightParameter.Value; }
			set { ActiveBearingPedestalMinHeightParameter.Value = value; }
		}


		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="BBearingPedestalSet"/> class.
		/// </summary>
		/// <param name="support">The bridge support it should be linked to.</param>
		/// <param name="initialNumberOfElements">The initial number of bearing elements created when this bearing layout is created.</param>
		/// <param name="roadSide">The road side. <see cref="BElementSide">BElementSide Enum</see></param>
		/// <param name="offsetFromSupportStation">The offset from the support station in [m].</param>
		public BBearingPedestalSet(BSupport support, BElementSide roadSide, int initialNumberOfElements, double offsetFromSupportStation)
			: base(support, initialNumberOfElements, offsetFromSupportStation)
		{
			// Parameter texts are set before the defaults are assigned. Assigning
			// BearingPedestalMinHeight can fire CalculateBearingPedestals through its change
			// handler.
			InitializeParameterTexts();

			BearingPedestalMinHeight = BDefaultValue.Bridge.BBearingSet.DefaultBearingPedestalMinHeight;
			Side = roadSide;
			LeftmostElementOffset = BDefaultValue.Bridge.BBearingSet.DefaultLeftmostBearingOffset;
			RightmostElementOffset = BDefaultValue.Bridge.BBearingSet.DefaultRightmostBearingOffset;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BBearingPedestalSet"/> class.
		/// </summary>
		/// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to be associated with this <see cref="BBearingPedestalSet"/> class.</param>
		/// <param name="context">The <see cref="System.Runtime.Serialization.StreamingContext"/> to be associated with this <see cref="BBearingPedestalSet"/> class.</param>
		public BBearingPedestalSet(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Deserialization also runs this step, because the texts are not restored from the
			// stream.
			InitializeParameterTexts();
		}


		#endregion


		private void InitializeParameterTexts()
		{
			LeftElementOffsetParameter.Text = REX.Bridges.Common.Resources.Strings.Bridge.BParameterName_LeftBearingPedestalOffset;
			RightElementOffsetParameter.Text = REX.Bridges.Common.Resources.Strings.Bridge.BParameterName_RightBearingPedestalOffset;
			ElementDistanceParameter.Text = REX.Bridges.Common.Resources.Strings.Bridge.BParameterName_BearingPedestalDistance;
		}
		
		#region Methods
		protected override void SetParameterValuesFromFirstElement(BBearingPedestal2 firstElement)
		{
			// The set stores one overall width, while each pedestal splits it into two widths.
			// Reading from the first element assumes all pedestals share the same dimensions.
			BearingPedestalWidth = firstElement.Width1 + firstElement.Width2;
			BearingPedestalDepth1 = firstElement.Depth1;
			BearingPedestalDepth2 = firstElement.Depth2;
		}

		protected override void OnCreated(SerializationInfo info, StreamingContext context)
		{
			base.OnCreated();
		}

		protected override void OnAddingNewElement(object sender, AddingNewEventArgs e)
		{
			// The new pedestal's index is the current count, so elements are numbered in the order
			// they are added.
			e.NewObject = new BBearingPedestal2(Bridge, Support, Elements.Count);
		}

		protected override BParameter< REX.Bridges.Common.Geometry.IBNumber> GetNOfElementsParameterCore()
		{
			BParameter<IBNumber> nElements = new BParameter<IBNumber>(this, "Bearings_NBearings", REX.Bridges.Common.Resources.Strings.BParameterSymbol.NBearings, "Dimensions");
			return nElements;
		}

		protected override bool OnNElementsChanging(int newValue, int oldValue)
		{
			// A change to zero elements is refused, so the set always keeps at least one pedestal.
			return newValue >= 1;
		}

		protected override IEnumerable<IBParameter> OnGetParameters()
		{
			foreach (IBParameter item in base.OnGetParameters())
			{
				yield return item;
			}
			// The pedestal parameters are listed after the base ones. The Active properties look
			// them up in this collection.
			yield return BearingPedestalWidthParameter;
			yield return BearingPedestalMinHeightParameter;
			yield return BearingPedestalDepth1Parameter;
			yield return BearingPedestalDepth2Parameter;
		}
		/// <summary>
		/// The base notification runs first. A change of Side then recalculates the element
		/// distance, because reversing the order can otherwise leave the bearings in place and swap
		/// their order.
		/// </summary>
		protected override void NotifyPropertyChanged(string propertyName)
		{
			base.NotifyPropertyChanged(propertyName);
			// When the order of bearings is suddenly reverted and the first(L) becomes Nth and Nth(R) the first. 
			// It's most likely that the bearings will remain at the place, which results in the significant jump of bearings and also setting off
			// the wrong order of bearings in the bridge container.
			// Calculating element distance is an easy temporary solution.
			if (propertyName == "Side")
			{
				CalculateElementDistance();
			}
		}

		#endregion

		#region Parameters and validation methods

		private BParameter< REX.Bridges.Common.Geometry.IBLength> bearingPedestalWidthParameter;

		private BParameter< REX.Bridges.Common.Geometry.IBLength> BearingPedestalWidthParameter
		{
			get
			{
				if (bearingPedestalWidthParameter == null)
				{
					bearingPedestalWidthParameter = new
BParameter< REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_BearingPedestalWidth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalWidth, "Dimensions");
					// Any change of width recalculates the corner heights of every pedestal.
					bearingPedestalWidthParameter.ValueChanged += new EventHandler(OnBearingPedestalWidthChanged);
					bearingPedestalWidthParameter.AddValidationFunction(BParameter< REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(bearingPedestalWidthParameter));
				}
				return bearingPedestalWidthParameter;
			}
		}

		private void OnBearingPedestalWidthChanged(object b, EventArgs e)
		{
			CalculateBearingPedestals();
		}

		/// <summary>
		/// When the width parameter is not in Parameters, reads and writes go to the Empty
		/// parameter instead. Setting the width then neither stores anything nor triggers
		/// recalculation.
		/// </summary>
		private BParameter<IBLength> ActiveBearingPedestalWidthParameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalWidthParameter))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalWidthParameter;
			}
		}

		private BParameter< REX.Bridges.Common.Geometry.IBLength> bearingPedestalMinHeightParameter;

		private BParameter< REX.Bridges.Common.Geometry.IBLength> BearingPedestalMinHeightParameter
		{
			get
			{
				if (bearingPedestalMinHeightParameter == null)
				{
					bearingPedestalMinHeightParameter = new
BParameter< REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_MinBearingPedestalHeight", REX.Bridges.Common.Resources.Strings.BParameterSymbol.MinBearingPedestalHeight, "Dimensions");
					// Any change of minimum height recalculates the corner heights of every
					// pedestal.
					bearingPedestalMinHeightParameter.ValueChanged += new EventHandler(OnBearingPedestalMinHeightChanged);
					bearingPedestalMinHeightParameter.AddValidationFunction(BParameter< REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(bearingPedestalMinHeightParameter));
				}
				return bearingPedestalMinHeightParameter;
			}
		}

		private void OnBearingPedestalMinHeightChanged(object b, EventArgs e)
		{
			CalculateBearingPedestals();
		}

		private BParameter<IBLength> ActiveBearingPedestalMinHeightParameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalMinHeightParameter))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalMinHeightParameter;
			}
		}

		private BParameter< REX.Bridges.Common.Geometry.IBLength> bearingPedestalDepth1Parameter;

		private BParameter< REX.Bridges.Common.Geometry.IBLength> BearingPedestalDepth1Parameter
		{
			get
			{
				if (bearingPedestalDepth1Parameter == null)
				{
					bearingPedestalDepth1Parameter = new
BParameter< REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_BearingPedestalDepth1", REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalDepth1, "Dimensions");
					// The depth parameters have no change handler, so changing a depth does not
					// recalculate the heights.
					bearingPedestalDepth1Parameter.AddValidationFunction(BParameter< REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(bearingPedestalDepth1Parameter));
				}
				return bearingPedestalDepth1Parameter;
			}
		}

		private BParameter<IBLength> ActiveBearingPedestalDepth1Parameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalDepth1Parameter))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalDepth1Parameter;
			}
		}

		private BParameter< REX.Bridges.Common.Geometry.IBLength> bearingPedestalDepth2Parameter;

		private BParameter< REX.Bridges.Common.Geometry.IBLength> BearingPedestalDepth2Parameter
		{
			get
			{
				if (bearingPedestalDepth2Parameter == null)
				{
					bearingPedestalDepth2Parameter = new
BParameter< REX.Bridges.Common.Geometry.IBLength>(this, "Bearings_BearingPedestalDepth2", REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalDepth2, "Dimensions");
					bearingPedestalDepth2Parameter.AddValidationFunction(BParameter< REX.Bridges.Common.Geometry.IBLength>.Validations.MaxLengthValue(bearingPedestalDepth2Parameter));
				}
				return bearingPedestalDepth2Parameter;
			}
		}

		private BParameter<IBLength> ActiveBearingPedestalDepth2Parameter
		{
			get
			{
				if (!Parameters.Contains(BearingPedestalDepth2Parameter))
				{
					return BParameter<IBLength>.Empty;
				}
				return BearingPedestalDepth2Parameter;
			}
		}

		#endregion

		#region Calculate values methods

		protected override string ElementSetName
		{
			get { return REX.Bridges.Common.Resources.Strings.Bridge.ElementName_BBearingPedestalSet; }
		}

		public void CalculateBearingPedestals()
		{
			// This overload discards the central height for callers that only need the corner
			// heights updated.
			double dummy;
			CalculateBearingPedestals(out dummy);
		}

		public void CalculateBearingPedestals(
		  out double centralHeight)
		{
			// The cross section is read at this set's station and skew before the null check on
			// Support. The central height output is always set, even when no pedestal heights
			// change.
			REX.Bridges.Common.Geometry.BCrossSection bCrossSection = Bridge.RoadWrapper.GetCrossSection(Station, SkewAngle);

			centralHeight = BearingPedestalMinHeight;
			// With no support, centralHeight stays equal to the minimum height and no element is
			// touched.
			if (Support == null)
			{
				return;
			}
			// Corner heights are written only for supports with two slopes. In every other case
			// the elements keep the heights they already had.
			if (Support.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
			{
				// leftIsSteeper is true when the left slope is steeper in magnitude than the right. The
				// steeper side decides the central height and the extra rise added to the flatter
				// side.
				bool leftIsSteeper = System.Math.Abs(bCrossSection.AngleLeft) > System.Math.Abs(bCrossSection.AngleRight);
				// leftRise and rightRise are the height differences across the pedestal width for the left
				// and right slopes. Worked example: width 1.0 with tan 0.04 on the left and 0.02
				// on the right gives leftRise 0.04 and rightRise 0.02.
				double leftRise = BearingPedestalWidth * System.Math.Tan(System.Math.Abs(bCrossSection.AngleLeft));
				double rightRise = BearingPedestalWidth * System.Math.Tan(System.Math.Abs(bCrossSection.AngleRight));
				// This is the difference between the steep and the flat rise, so it is never
				// negative. With the numbers above it is 0.02 before halving.
				double halfRiseDifference = leftIsSteeper ? (leftRise - rightRise) : (rightRise - leftRise);
				halfRiseDifference /= 2.0;
				// The central height grows by half of the steeper rise. With the example it
				// becomes min height + 0.02.
				centralHeight += (leftIsSteeper ? leftRise : rightRise) / 2.0;
				// The flatter side's rise is raised by half the difference, so both sides meet the
				// same central level. In the example rightRise becomes 0.02 + 0.01 = 0.03.
				if (leftIsSteeper)
				{
					rightRise += halfRiseDifference;
				}
				else
				{
					leftRise += halfRiseDifference;
				}
				foreach (Bridge.BBearingPedestal2 current in Elements)
				{
					if (Side == BElementSide.Left)
					{
						// The sign of the slope angle decides which edge gets the extra height. A
						// negative left angle puts the higher edge on H1 and H2; otherwise it goes
						// on H3 and H4.
						if (bCrossSection.AngleLeft < 0.0)
						{
							current.H1 = BearingPedestalMinHeight + leftRise;
							current.H3 = BearingPedestalMinHeight;
							// The half difference goes on the low edge only when the left slope is
							// the flatter one. This keeps the lowest corners of both sides level
							// with each other.
							if (!leftIsSteeper)
							{
								current.H3 += halfRiseDifference;
							}
						}
						else
						{
							current.H1 = BearingPedestalMinHeight;
							current.H3 = BearingPedestalMinHeight + leftRise;
							if (!leftIsSteeper)
							{
								current.H1 += halfRiseDifference;
							}
						}
						// Corner pairs share a height, so each pedestal is sloped in one direction
						// only. H1 equals H2 and H3 equals H4.
						current.H2 = current.H1;
						current.H4 = current.H3;
					}
					if (Side == BElementSide.Right)
					{
						// The sign test on this side is the opposite of the left side. A positive
						// right angle raises H1 and H2.
						if (bCrossSection.AngleRight > 0.0)
						{
							current.H1 = BearingPedestalMinHeight + rightRise;
							current.H3 = BearingPedestalMinHeight;
							if (leftIsSteeper)
							{
								current.H3 += halfRiseDifference;
							}
						}
						else
						{
							current.H1 = BearingPedestalMinHeight;
							current.H3 = BearingPedestalMinHeight + rightRise;
							if (leftIsSteeper)
							{
								current.H1 += halfRiseDifference;
							}
						}
						current.H4 = current.H3;
						current.H2 = current.H1;
					}
				}
			}
		}
		#endregion
	}
}
