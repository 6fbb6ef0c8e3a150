/*
 * Holds the parapet geometry: section type, height, length, wall thickness, slab thickness, top
 * profile width and height, and two dimensions B1 and B2. Clear, run by the constructor, restores
 * section type Other and zeroes all eight dimensions. Every setter stores its value unchecked.
 */
using System;

namespace REX.API.Reinforcement.Parapet
{
	public class Geometry
	{
		private SectionType type;

		private double height;

		private double length;

		private double thickness;

		private double thicknessSlab;

		/// <summary>
		/// The top profile width and height are stored apart from Thickness, with no check that the
		/// profile fits the wall.
		/// </summary>
		private double widthTopProfile;

		private double heightTopProfile;

		/// <summary>
		/// B1 and B2 are plain independent doubles; nothing here relates them to the other
		/// dimensions.
		/// </summary>
		private double b1;

		private double b2;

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

		public double Height
		{
			get
			{
				return this.height;
			}
			set
			{
				this.height = value;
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

		public double Thickness
		{
			get
			{
				return this.thickness;
			}
			set
			{
				this.thickness = value;
			}
		}

		public double ThicknessSlab
		{
			get
			{
				return this.thicknessSlab;
			}
			set
			{
				this.thicknessSlab = value;
			}
		}

		public double WidthTopProfile
		{
			get
			{
				return this.widthTopProfile;
			}
			set
			{
				this.widthTopProfile = value;
			}
		}

		public double HeightTopProfile
		{
			get
			{
				return this.heightTopProfile;
			}
			set
			{
				this.heightTopProfile = value;
			}
		}

		public double B1
		{
			get
			{
				return this.b1;
			}
			set
			{
				this.b1 = value;
			}
		}

		public double B2
		{
			get
			{
				return this.b2;
			}
			set
			{
				this.b2 = value;
			}
		}

		public Geometry()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.type = SectionType.Other;
			this.height = 0.0;
			this.length = 0.0;
			this.thickness = 0.0;
			this.thicknessSlab = 0.0;
			this.widthTopProfile = 0.0;
			this.heightTopProfile = 0.0;
			this.b1 = 0.0;
			this.b2 = 0.0;
		}
	}
}
