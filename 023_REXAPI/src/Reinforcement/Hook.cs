/*
 * Describes a hook by name, bend angle and a length factor. A new hook starts with an empty name
 * and a zero angle and factor. Hook has no Clear method, so resetting one means creating a new
 * instance.
 */
namespace REX.API.Reinforcement
{
	public class Hook
	{
		private string name;

		private double angle;

		private double lengthFactory;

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

		public double Angle
		{
			get
			{
				return this.angle;
			}
			set
			{
				this.angle = value;
			}
		}

		public double LengthFactory
		{
			get
			{
				return this.lengthFactory;
			}
			set
			{
				this.lengthFactory = value;
			}
		}

		public Hook()
		{
			this.name = "";
			this.angle = 0.0;
			this.lengthFactory = 0.0;
		}
	}
}
