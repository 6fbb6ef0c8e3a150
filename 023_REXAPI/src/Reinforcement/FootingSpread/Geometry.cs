/*
 * Describes a spread footing and the column standing on it: section and column types, footing
 * length and width, top-face length and width, column section width and height, column angle,
 * thickness with an additional thickness, and the offsets Xt, Xc, Yt and Yc. Every member is a
 * plain stored value with no derived properties and no cross-checks, so a top face larger than the
 * footing, for example, is kept as set. Clear, run by the constructor, sets type Other and column
 * type Null and sets all thirteen doubles to zero.
 */
using System;

namespace REX.API.Reinforcement.FootingSpread
{
	public class Geometry
	{
		private SectionType type;

		/// <summary>
		/// The column type is stored separately from Type, so changing one leaves the other as it
		/// was.
		/// </summary>
		private ColumnType columnType;

		private double length;

		private double width;

		private double lengthTopFace;

		private double widthTopFace;

		/// <summary>
		/// Xt, Xc, Yt and Yc are four independent offsets, each zero after Clear.
		/// </summary>
		private double xt;

		private double heightColumnSection;

		private double xc;

		private double yt;

		private double widthColumnSection;

		private double yc;

		private double thickness;

		private double thicknessAdditional;

		/// <summary>
		/// The angle is stored as a bare double; nothing in this class fixes whether it is in
		/// degrees or radians.
		/// </summary>
		private double angleColumn;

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

		public ColumnType ColumnType
		{
			get
			{
				return this.columnType;
			}
			set
			{
				this.columnType = value;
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

		public double WidthColumnSection
		{
			get
			{
				return this.widthColumnSection;
			}
			set
			{
				this.widthColumnSection = value;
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

		public double HeightColumnSection
		{
			get
			{
				return this.heightColumnSection;
			}
			set
			{
				this.heightColumnSection = value;
			}
		}

		public double LengthTopFace
		{
			get
			{
				return this.lengthTopFace;
			}
			set
			{
				this.lengthTopFace = value;
			}
		}

		public double AngleColumn
		{
			get
			{
				return this.angleColumn;
			}
			set
			{
				this.angleColumn = value;
			}
		}

		public double Xc
		{
			get
			{
				return this.xc;
			}
			set
			{
				this.xc = value;
			}
		}

		public double Xt
		{
			get
			{
				return this.xt;
			}
			set
			{
				this.xt = value;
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

		public double ThicknessAdditional
		{
			get
			{
				return this.thicknessAdditional;
			}
			set
			{
				this.thicknessAdditional = value;
			}
		}

		public Geometry()
		{
			this.Clear();
		}

		public void Clear()
		{
			this.type = SectionType.Other;
			this.columnType = ColumnType.Null;
			this.length = 0.0;
			this.width = 0.0;
			this.lengthTopFace = 0.0;
			this.widthTopFace = 0.0;
			this.xt = 0.0;
			this.heightColumnSection = 0.0;
			this.xc = 0.0;
			this.yt = 0.0;
			this.widthColumnSection = 0.0;
			this.yc = 0.0;
			this.thickness = 0.0;
			this.thicknessAdditional = 0.0;
			this.angleColumn = 0.0;
		}
	}
}
