/*
 * Extends the footing geometry with a radius and sets the curve to Arc after the base constructor
 * has set it to Line.
 */
namespace REX.API.Reinforcement.FootingCont
{
	public class GeometryArc : Geometry
	{
		private double radius;

		public double Radius
		{
			get
			{
				return this.radius;
			}
			set
			{
				this.radius = value;
			}
		}

		public GeometryArc()
		{
			this.radius = 0.0;
			this.m_Curve = CurveType.Arc;
		}
	}
}
