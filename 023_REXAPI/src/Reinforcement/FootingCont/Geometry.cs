/*
 * Describes the cross-section of a continuous footing: section type, curve kind, length, width,
 * two offsets Yt and Yc, wall thickness, top-face width, and footing thickness plus an additional
 * thickness. Clear restores section type Other, curve Line and zero for every dimension. The
 * constructor runs Clear, so a derived class sees these values before its own constructor body
 * runs.
 */
using System;

namespace REX.API.Reinforcement.FootingCont
{
	public class Geometry
	{
		private SectionType type;

		/// <summary>
		/// This field is protected and exposed only through the read-only Curve property, so only
		/// this class and its subclasses, such as GeometryArc, can change the curve kind.
		/// </summary>
		protected CurveType m_Curve;

		private double length;

		private double width;

		private double yt;

		private double yc;

		private double thicknessWall;

		private double widthTopFace;

		private double thicknessFoot;

		private double additionalThicknessFoot;

		public SectionType Type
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

		public CurveType Curve
		{
			get
			{
				return this.m_Curve;
			}
		}

		public double Width
		{
			get
			{
				return this.width;
			}
			set
			{
				this.width = value;
			}
		}

		public double Length
		{
			get
			{
				return this.length;
			}
			set
			{
				this.length = value;
			}
		}

		public double Yt
		{
			get
			{
				return this.yt;
			}
			set
			{
				this.yt = value;
			}
		}

		public double Yc
		{
			get
			{
				return this.yc;
			}
			set
			{
				this.yc = value;
			}
		}

		public double ThicknessWall
		{
			get
			{
				return this.thicknessWall;
			}
			set
			{
				this.thicknessWall = value;
			}
		}

		public double WidthTopFace
		{
			get
			{
				return this.widthTopFace;
			}
			set
			{
				this.widthTopFace = value;
			}
		}

		public double ThicknessFoot
		{
			get
			{
				return this.thicknessFoot;
			}
			set
			{
				this.thicknessFoot = value;
			}
		}

		public double AdditionalThicknessFoot
		{
			get
			{
				return this.additionalThicknessFoot;
			}
			set
			{
				this.additionalThicknessFoot = value;
			}
		}

		public Geometry()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.type = SectionType.Other;
			// Calling Clear on a subclass instance also runs this line and sets the curve back to
			// Line.
			this.m_Curve = CurveType.Line;
			this.length = 0.0;
			this.width = 0.0;
			this.yt = 0.0;
			this.yc = 0.0;
			this.thicknessWall = 0.0;
			this.widthTopFace = 0.0;
			this.thicknessFoot = 0.0;
			this.additionalThicknessFoot = 0.0;
		}
	}
}
