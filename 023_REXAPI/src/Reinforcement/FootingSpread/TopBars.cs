/*
 * Mirrors the spread-footing bottom bars for the top layer, with the same longitudinal and
 * transversal bars, hooks, spacings and three covers, plus a Checked flag. Clear, called by the
 * constructor, resets the flag to false, nulls the references and zeroes the spacings.
 */
namespace REX.API.Reinforcement.FootingSpread
{
	public class TopBars
	{
		/// <summary>
		/// The general cover and the two per-direction covers are independent fields; assigning one
		/// does not fill the others.
		/// </summary>
		private Cover cover;

		/// <summary>
		/// Unlike BottomBars, this layer carries an on/off flag. The bar, hook and spacing values
		/// are kept whatever its state, since nothing here reads the flag.
		/// </summary>
		private bool isChecked;

		private Rebar barLongitudinal;

		private Rebar barTransversal;

		private Hook hookLongitudinal;

		private Hook hookTransversal;

		private double spaceLongitudinal;

		private double spaceTransversal;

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

		public bool Checked
		{
			get
			{
				return this.isChecked;
			}
			set
			{
				this.isChecked = value;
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

		public TopBars()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.cover = null;
			this.isChecked = false;
			this.barLongitudinal = null;
			this.barTransversal = null;
			this.hookLongitudinal = null;
			this.hookTransversal = null;
			// Zero spacings are only the reset state; the setters do not validate them.
			this.spaceLongitudinal = 0.0;
			this.spaceTransversal = 0.0;
			this.coverLongitudinal = null;
			this.coverTransversal = null;
		}
	}
}
