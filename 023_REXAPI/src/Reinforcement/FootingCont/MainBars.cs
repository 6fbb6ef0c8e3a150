/*
 * Holds the main bar layout of a continuous footing: a type choice, stirrup and transversal bars
 * each with a hook, a cover, the spacings of both bar sets, and left and right distances. Clear
 * sets the type to Stirrup and resets every other member to null or zero. The constructor calls
 * Clear, and it can be called again to reuse the instance.
 */
namespace REX.API.Reinforcement.FootingCont
{
	public class MainBars
	{
		private MainBarsType type;

		private Rebar barStirrup;

		private Hook hookStirrup;

		private Rebar barTransversal;

		private Hook hookTransversal;

		private Cover cover;

		private double distanceStirrups;

		private double distanceTransversal;

		/// <summary>
		/// Left and right distances are stored independently, with no check against each other or
		/// against the spacings.
		/// </summary>
		private double distanceLeft;

		private double distanceRight;

		public MainBarsType Type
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

		public Rebar BarStirrup
		{
			get
			{
				return this.barStirrup;
			}
			set
			{
				this.barStirrup = value;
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

		public Hook HookStirrup
		{
			get
			{
				return this.hookStirrup;
			}
			set
			{
				this.hookStirrup = value;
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

		public double DistanceStirrups
		{
			get
			{
				return this.distanceStirrups;
			}
			set
			{
				this.distanceStirrups = value;
			}
		}

		public double DistanceTransversal
		{
			get
			{
				return this.distanceTransversal;
			}
			set
			{
				this.distanceTransversal = value;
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

		public double DistanceLeft
		{
			get
			{
				return this.distanceLeft;
			}
			set
			{
				this.distanceLeft = value;
			}
		}

		public double DistanceRight
		{
			get
			{
				return this.distanceRight;
			}
			set
			{
				this.distanceRight = value;
			}
		}

		public MainBars()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.type = MainBarsType.Stirrup;
			this.barStirrup = null;
			this.hookStirrup = null;
			this.barTransversal = null;
			this.hookTransversal = null;
			// Only the reference is dropped; a Cover still held elsewhere keeps its values.
			this.cover = null;
			this.distanceStirrups = 0.0;
			this.distanceTransversal = 0.0;
			this.distanceLeft = 0.0;
			this.distanceRight = 0.0;
		}
	}
}
