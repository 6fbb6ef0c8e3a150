/*
 * Holds a stirrup set used in the pier of a spread footing: shape, an enabled flag, cover,
 * spacing, one bar and one hook. Clear, which the constructor calls, sets the shape to Closed,
 * clears the flag, nulls the cover, bar and hook, and zeroes the spacing.
 */
namespace REX.API.Reinforcement.FootingSpread
{
	public class StirrupsInThePier
	{
		private StirrupShape type;

		private bool isChecked;

		private Cover cover;

		private double space;

		private Rebar bar;

		private Hook hook;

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

		public Hook Hook
		{
			get
			{
				return this.hook;
			}
			set
			{
				this.hook = value;
			}
		}

		public StirrupShape Type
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

		public StirrupsInThePier()
		{
			this.Clear();
		}

		public void Clear()
		{
			// Closed is the same default shape that the column Stirrup uses.
			this.type = StirrupShape.Closed;
			this.isChecked = false;
			this.cover = null;
			this.space = 0.0;
			this.bar = null;
			this.hook = null;
		}
	}
}
