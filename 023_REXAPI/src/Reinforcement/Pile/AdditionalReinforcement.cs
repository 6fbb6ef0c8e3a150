/*
 * Holds two optional extra bar groups for a pile. The assembly bars have a length and a bending
 * radius. The distance bars have counts along the circumference and per height, plus two
 * dimensions A and B. Each group has its own checked flag, and its values are stored whether or
 * not that flag is set. Clear is private, so only the constructor resets the instance, and there
 * is no public way to return it to its defaults.
 */
namespace REX.API.Reinforcement.Pile
{
	public class AdditionalReinforcement
	{
		private bool checkedAssemblyBars;

		private Rebar barAssembly;

		private double lengthAssemblyBars;

		/// <summary>
		/// The bending radius is stored with no check against the assembly bar.
		/// </summary>
		private double bendingRadiusBarAssembly;

		private bool checkedDistanceBars;

		private Rebar barDistance;

		/// <summary>
		/// Both counts are ints set as given; nothing here multiplies them into a total number of
		/// distance bars.
		/// </summary>
		private int numberAlongCircumference;

		private int numberPerHeight;

		private double dimensionADistanceBar;

		private double dimensionBDistanceBar;

		public bool CheckedAssemblyBars
		{
			get
			{
				return this.checkedAssemblyBars;
			}
			set
			{
				this.checkedAssemblyBars = value;
			}
		}

		public Rebar BarAssembly
		{
			get
			{
				return this.barAssembly;
			}
			set
			{
				this.barAssembly = value;
			}
		}

		public double LengthAssemblyBars
		{
			get
			{
				return this.lengthAssemblyBars;
			}
			set
			{
				this.lengthAssemblyBars = value;
			}
		}

		public double BendingRadiusBarAssembly
		{
			get
			{
				return this.bendingRadiusBarAssembly;
			}
			set
			{
				this.bendingRadiusBarAssembly = value;
			}
		}

		public bool CheckedDistanceBars
		{
			get
			{
				return this.checkedDistanceBars;
			}
			set
			{
				this.checkedDistanceBars = value;
			}
		}

		public Rebar BarDistance
		{
			get
			{
				return this.barDistance;
			}
			set
			{
				this.barDistance = value;
			}
		}

		public int NumberAlongCircumference
		{
			get
			{
				return this.numberAlongCircumference;
			}
			set
			{
				this.numberAlongCircumference = value;
			}
		}

		public int NumberPerHeight
		{
			get
			{
				return this.numberPerHeight;
			}
			set
			{
				this.numberPerHeight = value;
			}
		}

		public double DimensionADistanceBar
		{
			get
			{
				return this.dimensionADistanceBar;
			}
			set
			{
				this.dimensionADistanceBar = value;
			}
		}

		public double DimensionBDistanceBar
		{
			get
			{
				return this.dimensionBDistanceBar;
			}
			set
			{
				this.dimensionBDistanceBar = value;
			}
		}

		public AdditionalReinforcement()
		{
			this.Clear();
		}

		/// <summary>
		/// Resets both flags to false, both bars to null and all numbers to zero.
		/// </summary>
		private void Clear()
		{
			this.checkedAssemblyBars = false;
			this.barAssembly = null;
			this.bendingRadiusBarAssembly = 0.0;
			this.lengthAssemblyBars = 0.0;
			this.checkedDistanceBars = false;
			this.barDistance = null;
			this.numberAlongCircumference = 0;
			this.numberPerHeight = 0;
			this.dimensionADistanceBar = 0.0;
			this.dimensionBDistanceBar = 0.0;
		}
	}
}
