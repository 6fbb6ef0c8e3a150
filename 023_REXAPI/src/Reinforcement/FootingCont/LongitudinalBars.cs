/*
 * Groups the longitudinal reinforcement of a continuous footing into three bar sets, each with its
 * own Rebar and Hook. The transversal bars have a spacing, and the bottom and top stirrup bars
 * have integer counts. Two flags, each with a matching length, cover the left and right ends.
 * Clear, run by the constructor, nulls all six bar and hook references, zeroes the spacing, counts
 * and lengths, and clears both flags.
 */
namespace REX.API.Reinforcement.FootingCont
{
	public class LongitudinalBars
	{
		private Rebar barTransversal;

		private Hook hookTransversal;

		private Rebar barBottomStirrups;

		private Hook hookBottomStirrups;

		private Rebar barTopStirrups;

		private Hook hookTopStirrups;

		private double distanceBarTransversal;

		/// <summary>
		/// Counts are plain ints with no lower bound, so negative values are stored as given.
		/// </summary>
		private int numberBarBottomStirrups;

		private int numberBarTopStirrups;

		/// <summary>
		/// Each side flag is independent of its length. A length stays stored whether or not its
		/// flag is set, since nothing here links the two.
		/// </summary>
		private bool checkedLeft;

		private bool checkedRight;

		private double lengthLeft;

		private double lengthRight;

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

		public Rebar BarBottomStirrups
		{
			get
			{
				return this.barBottomStirrups;
			}
			set
			{
				this.barBottomStirrups = value;
			}
		}

		public Rebar BarTopStirrups
		{
			get
			{
				return this.barTopStirrups;
			}
			set
			{
				this.barTopStirrups = value;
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

		public Hook HookBottomStirrups
		{
			get
			{
				return this.hookBottomStirrups;
			}
			set
			{
				this.hookBottomStirrups = value;
			}
		}

		public Hook HookTopStirrups
		{
			get
			{
				return this.hookTopStirrups;
			}
			set
			{
				this.hookTopStirrups = value;
			}
		}

		public double DistanceBarTransversal
		{
			get
			{
				return this.distanceBarTransversal;
			}
			set
			{
				this.distanceBarTransversal = value;
			}
		}

		public int NumberBarBottomStirrups
		{
			get
			{
				return this.numberBarBottomStirrups;
			}
			set
			{
				this.numberBarBottomStirrups = value;
			}
		}

		public int NumberBarTopStirrups
		{
			get
			{
				return this.numberBarTopStirrups;
			}
			set
			{
				this.numberBarTopStirrups = value;
			}
		}

		public bool CheckedLeft
		{
			get
			{
				return this.checkedLeft;
			}
			set
			{
				this.checkedLeft = value;
			}
		}

		public bool CheckedRight
		{
			get
			{
				return this.checkedRight;
			}
			set
			{
				this.checkedRight = value;
			}
		}

		public double LengthLeft
		{
			get
			{
				return this.lengthLeft;
			}
			set
			{
				this.lengthLeft = value;
			}
		}

		public double LengthRight
		{
			get
			{
				return this.lengthRight;
			}
			set
			{
				this.lengthRight = value;
			}
		}

		public LongitudinalBars()
		{
			this.Clear();
		}

		public void Clear()
		{
			// After this, every bar and hook getter returns null until new objects are assigned.
			this.barTransversal = null;
			this.hookTransversal = null;
			this.barBottomStirrups = null;
			this.hookBottomStirrups = null;
			this.barTopStirrups = null;
			this.hookTopStirrups = null;
			this.distanceBarTransversal = 0.0;
			this.numberBarBottomStirrups = 0;
			this.numberBarTopStirrups = 0;
			this.checkedLeft = false;
			this.checkedRight = false;
			this.lengthLeft = 0.0;
			this.lengthRight = 0.0;
		}
	}
}
