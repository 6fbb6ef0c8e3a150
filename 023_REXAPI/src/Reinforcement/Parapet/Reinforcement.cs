/*
 * Holds the parapet reinforcement: a type, transversal and longitudinal bars, a hook for the
 * transversal bar only, a cover, spacings for both bar sets, and the bar lengths in the slab and
 * in the parapet. Clear, which the constructor calls, sets the type to Type1, nulls both bars, the
 * hook and the cover, and zeroes all four lengths and spacings.
 */
using System;

namespace REX.API.Reinforcement.Parapet
{
	public class Reinforcement
	{
		private ReinforcementType type;

		private Rebar barTransversal;

		private Rebar barLongitudinal;

		private Hook hookTransversal;

		private Cover cover;

		private double spaceTransversal;

		/// <summary>
		/// The slab and parapet lengths are stored separately; nothing here sums them into a total.
		/// </summary>
		private double lengthBarInSlab;

		private double lengthBarInParapet;

		private double spaceLongitudinal;

		public ReinforcementType Type
		{
			get
			{
				return this.type;
			}
			set
			{
				this.type = value;
			}
		}

		public Cover Cover
		{
			get
			{
				return this.cover;
			}
			set
			{
				this.cover = value;
			}
		}

		public double SpaceTransversal
		{
			get
			{
				return this.spaceTransversal;
			}
			set
			{
				this.spaceTransversal = value;
			}
		}

		public double SpaceLongitudinal
		{
			get
			{
				return this.spaceLongitudinal;
			}
			set
			{
				this.spaceLongitudinal = value;
			}
		}

		public double LengthBarInSlab
		{
			get
			{
				return this.lengthBarInSlab;
			}
			set
			{
				this.lengthBarInSlab = value;
			}
		}

		public double LengthBarInParapet
		{
			get
			{
				return this.lengthBarInParapet;
			}
			set
			{
				this.lengthBarInParapet = value;
			}
		}

		public Rebar BarTransversal
		{
			get
			{
				return this.barTransversal;
			}
			set
			{
				this.barTransversal = value;
			}
		}

		public Rebar BarLongitudinal
		{
			get
			{
				return this.barLongitudinal;
			}
			set
			{
				this.barLongitudinal = value;
			}
		}

		public Hook HookTransversal
		{
			get
			{
				return this.hookTransversal;
			}
			set
			{
				this.hookTransversal = value;
			}
		}

		public Reinforcement()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.type = ReinforcementType.Type1;
			this.barTransversal = null;
			this.barLongitudinal = null;
			this.hookTransversal = null;
			// Nulling drops only this reference; a Cover shared with other objects is not changed.
			this.cover = null;
			this.spaceTransversal = 0.0;
			this.lengthBarInSlab = 0.0;
			this.lengthBarInParapet = 0.0;
			this.spaceLongitudinal = 0.0;
		}
	}
}
