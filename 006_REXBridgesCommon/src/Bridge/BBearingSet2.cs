/*
 * Manages a set of bearings on a bridge support. It adds three shared length parameters (height,
 * depth and width) to the count, offset and distance parameters inherited from the base set. Each
 * length parameter is built lazily with a maximum-length validation. The public properties act on
 * a length parameter only when Parameters contains it, and otherwise act on BParameter.Empty. Both
 * constructors call Initialize, so the inherited offset and distance parameters get
 * bearing-specific display text whether the set is new or deserialized.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;

using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources;

using Bridge = REX.Bridges.Common.Resources.Strings.Bridge;

namespace REX.Bridges.Common.Bridge
{
	[Serializable]
	public class BBearingSet2 : BOnSupportElementSet< BBearing2 >
	{
		#region Properties

		/// <summary>
		/// Fixed at false for every bearing set, whatever the set's state.
		/// </summary>
		public override Boolean EnableBElementWithFirstMechanism
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Both accessors go through GetUsedBearingHeightParameter. When the height parameter is
		/// not in Parameters, the getter returns the Empty parameter's value and the setter writes
		/// to Empty instead.
		/// </summary>
		public Double BearingHeight
		{
			get
			{
				return GetUsedBearingHeightParameter().Value;
			} 
			set
			{
				GetUsedBearingHeightParameter().Value = value;
			}
		}

		#region ----- Backing Fields -----
		BParameter< IBLength > m_BearingHeight;
		#endregion

		public Double BearingWidth
		{
			get
			{
				return GetUsedBearingWidthParameter().Value;
			} 
			set
			{
				GetUsedBearingWidthParameter().Value = value;
			}
		}
		BParameter< IBLength > m_BearingWidth;


		public Double BearingDepth
		{
			get
			{
				return GetUsedBearingDepthParameter().Value;
			} 
			set
			{
				GetUsedBearingDepthParameter().Value = value;
			}
		}
		BParameter< IBLength > m_BearingDepth;

		protected override String ElementSetName
		{
			get
			{
				return Resources.Strings.Bridge.ElementName_BBearingSet;
			}
		}

		#endregion
		
		
		/// <summary>
		/// Only this constructor assigns Side and the default leftmost and rightmost offsets. The
		/// serialization constructor leaves those to the base deserialization.
		/// </summary>
		public BBearingSet2( BSupport support, BElementSide roadSide, Int32 initialNumberOfElements, Double offsetFromSupportStation )
			: base( support, initialNumberOfElements, offsetFromSupportStation )
		{
			Initialize();
			this.Side = roadSide;
			this.LeftmostElementOffset	= BDefaultValue.Bridge.BBearingSet.DefaultLeftmostBearingOffset;
			this.RightmostElementOffset = BDefaultValue.Bridge.BBearingSet.DefaultRightmostBearingOffset;
		}

		// Create from serialization
		public BBearingSet2( SerializationInfo info, StreamingContext context )
			: base(info, context)
		{
			Initialize();
		}

		private void Initialize()
		{
			LeftElementOffsetParameter.Text = Strings.Bridge.BParameterName_LeftBearingOffset;
			RightElementOffsetParameter.Text = Strings.Bridge.BParameterName_RightBearingOffset;
			ElementDistanceParameter.Text = Strings.Bridge.BParameterName_BearingDistance;
		}
		
		/// <summary>
		/// Copies the first bearing's dimensions into the set-level properties. Any dimension whose
		/// parameter is not in Parameters is written to Empty instead.
		/// </summary>
		protected override void SetParameterValuesFromFirstElement( BBearing2 firstElement )
		{
			this.BearingHeight = firstElement.Height;
			this.BearingDepth = firstElement.Depth;
			this.BearingWidth = firstElement.Width;
		}
		
		/// <summary>
		/// The serialization info and context are ignored, and only the parameterless base
		/// OnCreated runs.
		/// </summary>
		protected override void OnCreated( SerializationInfo info, StreamingContext context )
		{
			base.OnCreated();
		}
		
		/// <summary>
		/// The new bearing's index is the current element count, so with two bearings already
		/// present the new one gets index 2.
		/// </summary>
		protected override void OnAddingNewElement( Object sender, AddingNewEventArgs e )
		{
			e.NewObject = new BBearing2( this.Bridge, this.Support, this.Elements.Count );
		}
		
		/// <summary>
		/// Unlike the length accessors, this builds a new parameter on every call rather than
		/// caching one.
		/// </summary>
		protected override BParameter< IBNumber > GetNOfElementsParameterCore ()
		{
			var nOfElements = new BParameter< IBNumber >( this, "Bearings_NBearings", REX.Bridges.Common.Resources.Strings.BParameterSymbol.NBearings, "Dimensions" );
			return nOfElements;
		}

		/// <summary>
		/// Rejects any change that would leave no bearings: 0 is refused and 1 is accepted.
		/// </summary>
		protected override Boolean OnNElementsChanging( Int32 newValue, Int32 oldValue )
		{
			return newValue >= 1;
		}
		
		/// <summary>
		/// Yields height, depth and width first, then everything the base set yields.
		/// </summary>
		protected override IEnumerable< IBParameter > OnGetParameters()
		{
			yield return GetBearingHeightParameter();
			yield return GetBearingDepthParameter();
			yield return GetBearingWidthParameter();

			foreach ( var parameter in base.OnGetParameters() )
			{
				yield return parameter;
			}
		}

		#region m_BearingHeight

		/// <summary>
		/// Parameter backing field accessor
		/// </summary>
		private BParameter< IBLength > GetBearingHeightParameter()
		{
			// The validation is attached only when the parameter is created, so repeated calls
			// never add duplicate validators.
			if (this.m_BearingHeight == null)
			{
				this.m_BearingHeight = new BParameter< IBLength >( this, "Bearings_BearingHeight", REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingHeight, "Dimensions" );
				this.m_BearingHeight.AddValidationFunction( BParameter< IBLength >.Validations.MaxLengthValue( this.m_BearingHeight ) );
			}
			return this.m_BearingHeight;
		}

		/// <summary>
		/// Returns the parameter if it is among the parameters, otherwise an empty one
		/// </summary>
		private BParameter< IBLength > GetUsedBearingHeightParameter()
		{
			// The membership check calls the creating accessor, so the parameter exists after this
			// call even when Empty is returned.
			if (!this.Parameters.Contains( GetBearingHeightParameter() ))
			{
				return BParameter< IBLength >.Empty;
			}
			return GetBearingHeightParameter();
		}
		#endregion

		#region m_BearingWidth

		/// <summary>
		/// Parameter backing field accessor
		/// </summary>
		private BParameter< IBLength > GetBearingWidthParameter()
		{
			// Same lazy creation and single validation as the height parameter.
			if (this.m_BearingWidth == null)
			{
				this.m_BearingWidth = new BParameter< IBLength >( this, "Bearings_BearingWidth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingWidth, "Dimensions" );
				this.m_BearingWidth.AddValidationFunction( BParameter< IBLength >.Validations.MaxLengthValue( this.m_BearingWidth ) );
			}
			return this.m_BearingWidth;
		}

		/// <summary>
		/// Returns the parameter if it is among the parameters, otherwise an empty one
		/// </summary>
		private BParameter< IBLength > GetUsedBearingWidthParameter()
		{
			// Same membership rule as height: width acts on Empty unless Parameters contains it.
			if (!this.Parameters.Contains( GetBearingWidthParameter() ))
			{
				return BParameter< IBLength >.Empty;
			}
			return GetBearingWidthParameter();
		}
		#endregion

		#region m_BearingDepth

		/// <summary>
		/// Parameter backing field accessor
		/// </summary>
		private BParameter< IBLength > GetBearingDepthParameter()
		{
			// Same lazy creation and single validation as the height parameter.
			if (this.m_BearingDepth == null)
			{
				this.m_BearingDepth = new BParameter< IBLength >( this, "Bearings_BearingDepth", REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingDepth, "Dimensions" );
				this.m_BearingDepth.AddValidationFunction( BParameter< IBLength >.Validations.MaxLengthValue( this.m_BearingDepth ) );
			}
			return this.m_BearingDepth;
		}

		/// <summary>
		/// Returns the parameter if it is among the parameters, otherwise an empty one
		/// </summary>
		private BParameter< IBLength > GetUsedBearingDepthParameter()
		{
			// Same membership rule as height: depth acts on Empty unless Parameters contains it.
			if (!this.Parameters.Contains( GetBearingDepthParameter() ))
			{
				return BParameter< IBLength >.Empty;
			}
			return GetBearingDepthParameter();
		}
		#endregion
	}
}
