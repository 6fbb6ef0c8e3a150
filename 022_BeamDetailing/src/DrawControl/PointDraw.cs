using System.Drawing;
namespace DrawControl
{
	/// <summary>
	/// Point in drawing units whose coordinates are multiplied by Coeff and rounded when used in polygon
	/// methods.
	/// </summary>
	public class PointDraw
	{
		public double X;
		public double Y;
		public PointDraw ()
		{
			X=0;
			Y=0;
		}
		public PointDraw(int x, int y)
		{
			X=x;
			Y=y;
		}
		public static PointDraw ConvertPoint (Point ap)
		{
			return new PointDraw (ap.X, ap.Y);
		}
	}
}
