/*
 * Stores the dowel settings of a spread footing: an enabled flag, dowel type, bar, top and bottom
 * hooks, cover, anchorage lengths in the column and in the footing, and bar counts along the width
 * and height. Unlike the continuous-footing DowelBars, Clear here also resets the checked flag to
 * false. It sets the type to UShaped.
 */
namespace REX.API.Reinforcement.FootingSpread
{
	public class Dowels
	{
		private bool isChecked;

		private DowelType type;

		private Rebar bar;

		private Hook hookTop;

		private Hook hookBottom;

		private Cover cover;

		/// <summary>
		/// Both anchorage lengths are independent doubles, and this class does no unit conversion
		/// on them.
		/// </summary>
		private double anchorageLengthInColumn;

		private double anchorageLengthInFooting;

		/// <summary>
		/// Bar counts are ints stored as given and are zero after Clear; nothing here derives a
		/// total from them.
		/// </summary>
		private int numberBarWidth;

		private int numberBarHeight;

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

		public double AnchorageLengthInColumn
		{
			get
			{
				return this.anchorageLengthInColumn;
			}
			set
			{
				this.anchorageLengthInColumn = value;
			}
		}

		/// <summary>
		/// Reads and writes anchorageLengthInFooting; this is the only accessor for that field.
		/// </summary>
		public double AnchorageLenghtInFooting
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

		public int NumberBarWidth
		{
			get
			{
				return this.numberBarWidth;
			}
			set
			{
				this.numberBarWidth = value;
			}
		}

		public int NumberBarHeight
		{
			get
			{
				return this.numberBarHeight;
			}
			set
			{
				this.numberBarHeight = value;
			}
		}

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

		public Dowels()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.cover = null;
			this.anchorageLengthInColumn = 0.0;
			this.anchorageLengthInFooting = 0.0;
			this.isChecked = false;
			this.bar = null;
			this.hookBottom = null;
			this.hookTop = null;
			this.numberBarWidth = 0;
			this.numberBarHeight = 0;
			this.type = DowelType.UShaped;
		}
	}
}
