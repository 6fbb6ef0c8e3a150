/*
 * Stores the dowel bar settings for a continuous footing: dowel type, bar, top and bottom hooks,
 * cover, a checked flag, spacing, and anchorage lengths in the wall and in the footing. The
 * constructor calls Clear, which sets the type to UShaped, nulls every reference member and zeroes
 * the numeric ones.
 */
namespace REX.API.Reinforcement.FootingCont
{
	public class DowelBars
	{
		private DowelType type;

		private Rebar bar;

		private Hook hookTop;

		private Hook hookBottom;

		private Cover cover;

		/// <summary>
		/// Clear does not reset this flag, so a reused instance keeps its previous Checked value; a
		/// new one starts false by default.
		/// </summary>
		private bool isChecked;

		private double space;

		private double anchorageLengthInWall;

		private double anchorageLengthInFooting;

		public DowelType Type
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

		public Rebar Bar
		{
			get
			{
				return this.bar;
			}
			set
			{
				this.bar = value;
			}
		}

		public Hook HookTop
		{
			get
			{
				return this.hookTop;
			}
			set
			{
				this.hookTop = value;
			}
		}

		public Hook HookBottom
		{
			get
			{
				return this.hookBottom;
			}
			set
			{
				this.hookBottom = value;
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
				// The setter stores the reference itself, so a Cover shared with another object
				// shows changes made through either one.
				this.cover = value;
			}
		}

		public double Space
		{
			get
			{
				return this.space;
			}
			set
			{
				this.space = value;
			}
		}

		public double AnchorageLengthInWall
		{
			get
			{
				return this.anchorageLengthInWall;
			}
			set
			{
				this.anchorageLengthInWall = value;
			}
		}

		public double AnchorageLengthInFooting
		{
			get
			{
				return this.anchorageLengthInFooting;
			}
			set
			{
				this.anchorageLengthInFooting = value;
			}
		}

		public DowelBars()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.type = DowelType.UShaped;
			this.bar = null;
			this.hookTop = null;
			this.hookBottom = null;
			this.cover = null;
			this.space = 0.0;
			this.anchorageLengthInWall = 0.0;
			this.anchorageLengthInFooting = 0.0;
		}
	}
}
