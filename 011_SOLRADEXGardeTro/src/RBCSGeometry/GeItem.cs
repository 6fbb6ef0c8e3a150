/*
 * Abstract base for Point3d and Plane: it holds three internal doubles that subclasses write
 * directly and X, Y, Z expose, and makes each subclass supply CompareTo; Plane keeps its normal
 * coefficients here.
 */
using System;

namespace SOLRADEX.GardeTro.RBCSGeometry
{
	abstract public class GeItem : IComparable
	{
		protected GeItem()
		{
		}
		#region atributes

		internal double  coordX;
		internal double  coordY;
		internal double  coordZ;
		public double X
		{
			get
			{
				return coordX;
			}
			set
			{
				coordX=value;
			}
		}

		public double Y
		{
			get
			{
				return coordY;
			}
			set
			{
				coordY=value;
			}
		}

		public double Z
		{
			get
			{
				return coordZ;
			}
			set
			{
				coordZ=value;
			}
		}

		abstract public int CompareTo (object obj);

		#endregion		
	}
}
