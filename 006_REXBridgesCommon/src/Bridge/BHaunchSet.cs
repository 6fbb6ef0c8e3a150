/*
 * Defines a set of haunch elements that span from a front support to a back support, built on
 * BSpannedElementSet. Both constructors call Init, which gives the inherited offset and distance
 * parameters haunch-specific labels. On creation the set is preset to the straight haunch
 * category. Each element added to the list is a new BHaunch tied to this set's bridge and
 * supports. OnGetParameters adds haunch parameters after the base ones, and each of these is built
 * lazily on first access and then cached.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Geometry;
using Strings = REX.Bridges.Common.Resources.Strings;

namespace REX.Bridges.Common.Bridge
{
	[Serializable]
	public class BHaunchSet : BSpannedElementSet<BHaunch>
	{
		public BHaunchSet(BSupport frontSupport, BSupport backSupport, int initialNOfElements)
			: base(frontSupport, backSupport, initialNOfElements)
		{
			Init();
		}

		/// <summary>
		/// Deserialization constructor; it calls Init as well, so a restored set gets the same
		/// parameter labels as a newly built one.
		/// </summary>
		protected BHaunchSet(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			Init();
		}

		void Init()
		{
      FrontLeftElementOffsetParameter.Text = Strings.Bridge.BParameterName_FrontLeftHaunchOffset;
			FrontRightElementOffsetParameter.Text = Strings.Bridge.BParameterName_FrontRightHaunchOffset;
			FrontElementDistanceParameter.Text = Strings.Bridge.BParameterName_FrontHaunchDistance;
			BackLeftElementOffsetParameter.Text = Strings.Bridge.BParameterName_BackLeftHaunchOffset;
			BackRightElementOffsetParameter.Text = Strings.Bridge.BParameterName_BackRightHaunchOffset;
			BackElementDistanceParameter.Text = Strings.Bridge.BParameterName_BackHaunchDistance;
		}

		protected override void OnCreating()
		{
			base.OnCreating();

			// Calls Preset with the straight haunch type and limits the visible types to that
			// type's category, so a new set starts with straight haunches only.
			Preset(BElementCategory.Haunch.Type.Straight);
			PresetVisibleTypes(BElementCategory.Haunch.Type.Straight.ElementCategoryType);
		}

		protected override void OnAddingNewElement(object sender, AddingNewEventArgs e)
		{
			// The list adds whatever object NewObject holds, so every new haunch shares this set's
			// Bridge, FrontSupport and BackSupport.
			e.NewObject = new BHaunch(Bridge, FrontSupport, BackSupport);
		}

		protected override string ElementSetName
		{
			get { return Strings.Bridge.ElementName_BHaunchSet; }
		}

		protected override BParameter<IBNumber> GetNOfElementsParameterCore()
		{
			// The element count is exposed under the name "NGirders" with the NGirders symbol, in
			// the "Dimensions" group.
			var par = new BParameter<IBNumber>(this, 
				"NGirders",
				Strings.BParameterSymbol.NGirders,
				"Dimensions");
			return par; 
		}

		protected override IEnumerable<IBParameter> OnGetParameters()
		{
			// Base parameters come first, so the haunch parameters always follow them in the
			// sequence.
			foreach (var p in base.OnGetParameters())
			{
				yield return p; 
			}

			IBParameter par;

      // Minimum height and width are listed whatever the categories are.
      par = HaunchMinHeightParameterCore;
      yield return par;

			par = HaunchWidthParameterCore;
			yield return par;

			// Each optional parameter depends on its own category. With only Straight present,
			// neither is listed; with both AngleOnly and AngleAndStraight present, both are.
			if (Categories.Contains(BElementCategory.Haunch.Type.AngleOnly))
			{
				par = HaunchAngleParameterCore;
				yield return par;
			}

      if (Categories.Contains(BElementCategory.Haunch.Type.AngleAndStraight))
      {
				par = HaunchHeightWithAngleParameterCore;
				yield return par;
			}
		}

    #region HaunchMinHeight

		protected virtual BParameter<IBLength> HaunchMinHeightParameterCore
		{
			get
			{
				// Created on first access and reused after that, so every caller and
				// OnGetParameters share the same instance.
				if (_haunchMinHeight == null)
				{
					_haunchMinHeight = new BParameter<IBLength>(this,
					                                            "HaunchMinHeight",
					                                            Strings.BParameterSymbol.HaunchMinHeight, "Haunch");
					_haunchMinHeight.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_haunchMinHeight));
					_haunchMinHeight.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchMinHeight;
				}

				return _haunchMinHeight;
			}
		}

		private BParameter<IBLength> _haunchMinHeight;

		private BParameter<IBLength> HaunchMinHeight
		{
			get
			{
        // Returns the shared Empty parameter when Parameters lacks the cached instance, so callers
        // always get an object and never null.
        if (!Parameters.Contains(HaunchMinHeightParameterCore))
          return BParameter<IBLength>.Empty;

        return HaunchMinHeightParameterCore;
			}
		}

		#endregion

		#region HaunchWidth

		protected virtual BParameter<IBLength> HaunchWidthParameterCore
		{
			get
			{
				if (_haunchwidth == null)
				{
					_haunchwidth = new BParameter<IBLength>(this,
					                                        "HaunchWidth",
					                                        Strings.BParameterSymbol.HaunchWidth, "Haunch")
					               	{Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchWidth};
					_haunchwidth.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_haunchwidth));
				}

				return _haunchwidth;
			}
		}

		private BParameter<IBLength> _haunchwidth;

		BParameter<IBLength> HaunchWidth
		{
			get
			{
				if (!Parameters.Contains(HaunchWidthParameterCore))
					return BParameter<IBLength>.Empty;

				return HaunchWidthParameterCore;
			}
		}

		#endregion

		#region HaunchAngle

		protected virtual BParameter<IBAngle> HaunchAngleParameterCore
		{
			get
			{
				if (_haunchAngle == null)
				{
					// Unlike the length parameters, the angle parameter has no max-length
					// validation, only a default value.
					_haunchAngle = new BParameter<IBAngle>(this,
					                                       "HaunchAngle",
					                                       Strings.BParameterSymbol.HaunchAngle, "Haunch")
					               	{Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchAngle};
				}

				return _haunchAngle;
			}
		}

		private BParameter<IBAngle> _haunchAngle;

		BParameter<IBAngle> HaunchAngle
		{
			get
			{
				if (!Parameters.Contains(HaunchAngleParameterCore))
					return BParameter<IBAngle>.Empty;

				return HaunchAngleParameterCore;
			}
		}

		#endregion

		#region HaunchHeightWithAngle

		protected virtual BParameter<IBLength> HaunchHeightWithAngleParameterCore
		{
			get
			{
				if (_haunchHeightWithAngle == null)
				{
					// The internal name here is "TopHeight", which differs from the property name;
					// lookups by name must use "TopHeight".
					_haunchHeightWithAngle = new BParameter<IBLength>(this, "TopHeight",
					                                                  Strings.BParameterSymbol.HaunchHeightWithAngle,
					                                                  "Haunch")
					                         	{Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchHeightWithAngle};
					_haunchHeightWithAngle.AddValidationFunction(
						BParameter<IBLength>.Validations.MaxLengthValue(_haunchHeightWithAngle));
				}

				return _haunchHeightWithAngle;
			}
		}

		private BParameter<IBLength> _haunchHeightWithAngle;

		private BParameter<IBLength> HaunchHeightWithAngle
		{
			get
			{
				// As with the other accessors, this falls back to Empty unless Parameters holds
				// the cached instance.
				if (!Parameters.Contains(HaunchHeightWithAngleParameterCore))
					return BParameter<IBLength>.Empty;

				return HaunchHeightWithAngleParameterCore;
			}
		}

		#endregion
	}
}
