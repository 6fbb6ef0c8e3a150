/*
 * Holds the stirrup settings for a column as plain mutable fields: shape, distribution type,
 * spacings and zone length, lap splice, the bar, two hooks and the cover. The constructor calls
 * Clear, so a new instance starts from the same defaults that Clear restores. Setters store
 * whatever they are given, with no range or null check.
 */
namespace REX.API.Reinforcement.Column
{
	public class Stirrup
	{
		private StirrupShape typeShape;

		private DistributionType typeDistance;

		private double distanceNZone;

		private double distanceTZone;

		private double lengthTZone;

		private double lapSplice;

		private Rebar bar;

		private Hook hookStart;

		private Hook hookEnd;

		private Cover cover;

		/// <summary>
		/// Clear does not touch either of these two flags. They are false on a new instance only
		/// because bool fields default to false, and they keep any later value across a Clear call.
		/// </summary>
		private bool chosenStirrupDistributionToBeam;

		private bool spiral;

		public StirrupShape TypeShape
		{
			get
			{
				return this.typeShape;
			}
			set
			{
				this.typeShape = value;
			}
		}

		public DistributionType TypeDistance
		{
			get
			{
				return this.typeDistance;
			}
			set
			{
				this.typeDistance = value;
			}
		}

		public double DistanceNZone
		{
			get
			{
				return this.distanceNZone;
			}
			set
			{
				this.distanceNZone = value;
			}
		}

		public double DistanceTZone
		{
			get
			{
				return this.distanceTZone;
			}
			set
			{
				this.distanceTZone = value;
			}
		}

		public double LengthTZone
		{
			get
			{
				return this.lengthTZone;
			}
			set
			{
				this.lengthTZone = value;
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

		public double LapSplice
		{
			get
			{
				return this.lapSplice;
			}
			set
			{
				this.lapSplice = value;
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

		public Hook HookStart
		{
			get
			{
				return this.hookStart;
			}
			set
			{
				this.hookStart = value;
			}
		}

		public Hook HookEnd
		{
			get
			{
				return this.hookEnd;
			}
			set
			{
				this.hookEnd = value;
			}
		}

		public bool ChosenStirrupDistributionToBeam
		{
			get
			{
				return this.chosenStirrupDistributionToBeam;
			}
			set
			{
				this.chosenStirrupDistributionToBeam = value;
			}
		}

		public bool Spiral
		{
			get
			{
				return this.spiral;
			}
			set
			{
				this.spiral = value;
			}
		}

		public Stirrup()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.typeShape = StirrupShape.Closed;
			this.typeDistance = DistributionType.Simple;
			this.distanceNZone = 0.0;
			this.distanceTZone = 0.0;
			this.lengthTZone = 0.0;
			this.lapSplice = 0.0;
			// Reference members become null here, so Bar, HookStart, HookEnd and Cover must be
			// assigned before anything is read through them.
			this.bar = null;
			this.hookStart = null;
			this.hookEnd = null;
			this.cover = null;
		}
	}
}
