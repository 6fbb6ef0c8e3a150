/*
 * Pairs a name with a distance. A new instance starts with an empty name and zero distance, and
 * the setters accept any value.
 */
namespace REX.API.Reinforcement
{
	public class Cover
	{
		private string name;

		private double distance;

		public string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}

		public double Distance
		{
			get
			{
				return this.distance;
			}
			set
			{
				this.distance = value;
			}
		}

		public Cover()
		{
			this.name = "";
			this.distance = 0.0;
		}
	}
}
