/*
 * Stores the bottom reinforcement of a spread footing as longitudinal and transversal bars, each
 * with a hook, a spacing and its own cover, plus one general Cover. Clear, called by the
 * constructor, nulls all three covers, both bars and both hooks, and zeroes both spacings.
 */
namespace REX.API.Reinforcement.FootingSpread
{
	public class BottomBars
	{
		private Cover cover;

		private Rebar barLongitudinal;

		private Rebar barTransversal;

		private Hook hookLongitudinal;

		private Hook hookTransversal;

		private double spaceLongitudinal;

		private double spaceTransversal;

		/// <summary>
		/// These per-direction covers are fields separate from cover. Setting Cover leaves
		/// CoverLongitudinal and CoverTransversal unchanged, and the reverse holds too, unless the
		/// same object is assigned to several of them.
		/// </summary>
		private Cover coverLongitudinal;

		private Cover coverTransversal;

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

		public Hook HookLongitudinal
		{
			get
			{
				return this.hookLongitudinal;
			}
			set
			{
				this.hookLongitudinal = value;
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

		public Cover CoverLongitudinal
		{
			get
			{
				return this.coverLongitudinal;
			}
			set
			{
				this.coverLongitudinal = value;
			}
		}

		public Cover CoverTransversal
		{
			get
			{
				return this.coverTransversal;
			}
			set
			{
				this.coverTransversal = value;
			}
		}

		public BottomBars()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.cover = null;
			this.barLongitudinal = null;
			this.barTransversal = null;
			this.hookLongitudinal = null;
			this.hookTransversal = null;
			// Zero spacing is the reset state, and the setters do not reject it.
			this.spaceLongitudinal = 0.0;
			this.spaceTransversal = 0.0;
			this.coverLongitudinal = null;
			this.coverTransversal = null;
		}
	}
}
