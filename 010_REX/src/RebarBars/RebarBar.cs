/*
 * Rebar bar model that extends RebarShape2 with a label, shape dimensions, an insertion point, a
 * direction, a placement transform and integer position and group tags. Transform maps the shape
 * and these extra fields into a local frame. The comparison methods range from strict equality to
 * shape equivalence, segment-length congruence and a perpendicularity test. Save and Load write
 * and read one binary record in a fixed field order behind a version prefix, so the two must
 * change together. GetDimensionValues exports the lettered dimensions that are above a small
 * threshold.
 */
using System;
using System.Collections.Generic;
using System.Collections;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Concrete;
using REX.ContentGenerator.Families;

using RebarShapes;
using RebarGeometry;
namespace RebarBars
{
	/// <summary>
	/// Rebar Object
	/// </summary>
	internal class RebarBar : RebarShape2
	{
		/// <summary>
		/// Written as the record's first int. Load reads Position and Group only for versions above
		/// 1, so changing this value must keep Load's version branches in step.
		/// </summary>
		public const int FormatVersion = 2;

		public string Label;
		public REXRebarShapeDimensions Dimensions;
        /// <summary>
        /// Point and Direction are coordinate arrays of three entries. Transform uses them only
        /// when they are non-null and have more than two entries; the equality operator uses them
        /// only when non-null.
        /// </summary>
        public double[] Point;
		public TransformDbl Placement;
		public double[] Direction;

		/// <summary>
		/// Absolute tolerance used by MatchesAxis and IsCongruentTo. The equality operator shadows
		/// it with a tighter local 1e-05.
		/// </summary>
		private const double TolDefault = 0.002;

		/// <summary>
		/// Integer tags that all three equality checks compare. They are persisted only in format
		/// version 2 or later.
		/// </summary>
		public int Position;
		public int Group;

		public RebarBar()
		{

			Label = "";
			Dimensions = new REXRebarShapeDimensions();
			Point = new double[3];
			Direction = new double[3];
			Placement = new TransformDbl();
			Position = 0;
			Group = 0;
		}

		/// <summary>
		/// Point and Direction are copied into new arrays, so later edits to Bar's arrays do not
		/// show here. CopyTo throws if Bar's arrays hold more than three entries.
		/// </summary>
		public RebarBar(RebarBar Bar)
			: base(Bar)
		{
			Label = Bar.Label;
            Dimensions = new REXRebarShapeDimensions(Bar.Dimensions);
			Point = new double[3];
			Bar.Point.CopyTo(Point, 0);
			Direction = new double[3];
			Bar.Direction.CopyTo(Direction, 0);
			Placement = new TransformDbl(Bar.Placement);
			Position = Bar.Position;
			Group = Bar.Group;

		}

		/// <summary>
		/// Wraps existing shape data with the same defaults as the parameterless constructor; the
		/// next constructor does the same for a point pattern.
		/// </summary>
		public RebarBar(RebarShape2 Bar)
			: base(Bar)
		{
			Label = "";
			Dimensions = new REXRebarShapeDimensions();
			Point = new double[3];
			Direction = new double[3];
			Placement = new TransformDbl();
			Position = 0;
			Group = 0;
		}

		public RebarBar(PointPattern Bar)
			: base(Bar)
		{
			Label = "";
			Dimensions = new REXRebarShapeDimensions();
			Point = new double[3];
			Direction = new double[3];
			Placement = new TransformDbl();
			Position = 0;
			Group = 0;
		}

		static RebarBar()
		{
		}

		/// <summary>
		/// A null transform leaves the bar unchanged. Positions and axes use separate helpers:
		/// Point and Placement.Origin go through the point transform, while the three placement
		/// bases and Direction go through the vector transform.
		/// </summary>
		public override void Transform(TransformDbl a)
		{
			if ((object)a != null)
			{
				base.Transform(a);
                // Point is replaced by the returned array rather than edited in place. Shorter
                // arrays are skipped.
                if ((Point != null) && (Point.GetLength(0) > 2))
                {
                    Point = REXGeomUtilityBase.TransformSinglePt2Local(Point, a);
                }
                if ((object)Placement != null)
				{
					Placement.Origin = REXGeomUtilityBase.TransformSinglePt2Local(Placement.Origin, a);
					Placement.BasisX = REXGeomUtilityBase.TransformVector2Local(Placement.BasisX, a);
					Placement.BasisY = REXGeomUtilityBase.TransformVector2Local(Placement.BasisY, a);
					Placement.BasisZ = REXGeomUtilityBase.TransformVector2Local(Placement.BasisZ, a);
				}
                if ((Direction != null) && (Direction.GetLength(0) > 2))
                {
                    Direction = REXGeomUtilityBase.TransformVector2Local(Direction, a);
                }
            }
		}

        /// <summary>
        /// Compares one coordinate of the first shape point of both bars: Y or Z for those letters
        /// in either case, otherwise X. The bars match when the gap is under 0.002; for example, x
        /// values 1.000 and 1.0015 give a gap of 0.0015, which matches.
        /// </summary>
        public bool MatchesAxis(RebarBar a, string szStr)
        {
            int index = 0;
            if (szStr == "Y" || szStr == "y")
                index = 1;
            else if (szStr == "Z" || szStr == "z")
                index = 2;

            double gapVal = Math.Abs(this.GetShapeData().Points[index] - a.GetShapeData().Points[index]);
            return gapVal < TolDefault;
        }

		#region operator functions

		/// <summary>
		/// Strict equality checks, in order: label; Point and Direction per component within 1e-05;
		/// dimensions via CompareTo; Position; Group; then shape data through PointPattern's
		/// operator. Arrays or dimensions that are null on either side are skipped rather than
		/// failing the test. Two null bars are equal, and one null bar is unequal.
		/// </summary>
		public static bool operator ==(RebarBar a, RebarBar b)
		{
			if (((object)a != null) && ((object)b != null))
			{
				double TolDefault = 0.00001;
				if (a.Label != b.Label)
					return false;
                if ((a.Point != null) && (b.Point != null))
                {
                    if (Math.Abs(a.Point[0] - b.Point[0]) > TolDefault)
                        return false;
                    if (Math.Abs(a.Point[1] - b.Point[1]) > TolDefault)
                        return false;
                    if (Math.Abs(a.Point[2] - b.Point[2]) > TolDefault)
                        return false;
                }
                if ((a.Direction != null) && (b.Direction != null))
				{
					if (Math.Abs(a.Direction[0] - b.Direction[0]) > TolDefault)
						return false;
					if (Math.Abs(a.Direction[1] - b.Direction[1]) > TolDefault)
						return false;
					if (Math.Abs(a.Direction[2] - b.Direction[2]) > TolDefault)
						return false;
				}
				if (((object)a.Dimensions != null) && ((object)b.Dimensions != null))
				{
					if (a.Dimensions.CompareTo(b.Dimensions) != 0)
						return false;
				}
				if (a.Position != b.Position)
					return false;
				if (a.Group != b.Group)
					return false;
				return a.GetShapeData() == b.GetShapeData();
			}
			else if (((object)a != null) && ((object)b == null))
			{
				return false;
			}
			else if (((object)b != null) && ((object)a == null))
			{
				return false;
			}
			return true;
		}

        /// <summary>
        /// Same checks as the equality operator except that the Point and Direction fields are not
        /// compared.
        /// </summary>
        public bool IsEquivalentTo(RebarBar a)
        {
            if (a == null)
            {
                return false;
            }
            if (this.Label != a.Label)
                return false;

            if (((object)this.Dimensions != null) && ((object)a.Dimensions != null))
            {
                if (this.Dimensions.CompareTo(a.Dimensions) != 0)
                    return false;
            }
            if (this.Position != a.Position)
                return false;
            if (this.Group != a.Group)
                return false;

            return this.GetShapeData() == a.GetShapeData();
        }

        /// <summary>
        /// Checks label, dimensions, Position, Group and StyleIndex, then compares consecutive
        /// point-to-point segment lengths within 0.002, so position and orientation do not matter.
        /// The loop runs for i below StyleIndex - 2; StyleIndex 5 therefore compares three
        /// segments, and 2 or less compares none.
        /// </summary>
        public bool IsCongruentTo(RebarBar a)
        {
            if (a == null)
            {
                return false;
            }
            if (this.Label != a.Label)
                return false;

            if (((object)this.Dimensions != null) && ((object)a.Dimensions != null))
            {
                if (this.Dimensions.CompareTo(a.Dimensions) != 0)
                    return false;
            }
            if (this.Position != a.Position)
                return false;
            if (this.Group != a.Group)
                return false;

            PointPattern pl1 = this.GetShapeData();
            PointPattern pl2 = a.GetShapeData();
            if (pl1.StyleIndex != pl2.StyleIndex)
                return false;

            for (int i = 0; i < (pl1.StyleIndex - 2); i++)
            {
                double len1 = REXGeomUtilityBase.GetLength(REXGeomUtilityBase.GetXYZ(pl1.Points, i), REXGeomUtilityBase.GetXYZ(pl1.Points, i + 1));
                double len2 = REXGeomUtilityBase.GetLength(REXGeomUtilityBase.GetXYZ(pl2.Points, i), REXGeomUtilityBase.GetXYZ(pl2.Points, i + 1));
                if (Math.Abs(len2 - len1) > TolDefault)
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Takes the dot product of this bar's AxisVector with the vector from this bar's first
        /// point to the other bar's first point, and treats a magnitude under 0.001 as
        /// perpendicular. For example, axis (0,0,1) and offset (2,3,0) give 0, which is true. The
        /// other bar's axis is not used.
        /// </summary>
        public bool IsPerpendicular(RebarBar a)
        {
            PointPattern ptInfo1 = this.GetShapeData();
            PointPattern ptInfo2 = a.GetShapeData();

            double[] nks1 = new double[3]{ptInfo1.AxisVector[0], ptInfo1.AxisVector[1], ptInfo1.AxisVector[2]};
            double[] md = new double[3];
            md[0] = ptInfo2.Points[0] - ptInfo1.Points[0];
            md[1] = ptInfo2.Points[1] - ptInfo1.Points[1];
            md[2] = ptInfo2.Points[2] - ptInfo1.Points[2];

            double scalarVal = REXGeomUtilityBase.MultiplyScalar(nks1, md);

            return (Math.Abs(scalarVal) < 0.001);
        }

		/// <summary>
		/// Defined through ==, so both operators share the same tolerances and null handling.
		/// </summary>
		public static bool operator !=(RebarBar a, RebarBar b)
		{
			if (a == b)
			{
				return false;
			}
			return true;
		}

        #endregion

        /// <summary>
        /// Writes FormatVersion and then the record. When the shape has no points it writes only 0
        /// and returns false; Load reads that 0, returns false and consumes only that int.
        /// </summary>
        public bool Save(ref System.IO.BinaryWriter a)
		{
			PointPattern kp = GetShapeData();
			a.Write(kp.Points.Length > 0 ? RebarBar.FormatVersion : 0);
			if (kp.Points.Length > 0)
			{
				a.Write(kp.StyleIndex);
				if (kp.Points != null)
				{
					a.Write(kp.Points.Length);
					int i;
					for (i = 0; i < kp.Points.Length; i++)
					{
						a.Write(kp.Points[i]);
					}
				}
				else
					a.Write(0);

				a.Write(kp.TypeIndex);

				// Each array is written as its length followed by its values, with 0 standing for
				// null; Load turns that into an empty array.
				if (kp.Outline != null)
				{
					a.Write(kp.Outline.Length);
					int i;
					for (i = 0; i < kp.Outline.Length; i++)
					{
						a.Write(kp.Outline[i]);
					}
				}
				else
					a.Write(0);

				if (kp.NormalVector != null)
				{
					a.Write(kp.NormalVector.Length);
					int i;
					for (i = 0; i < kp.NormalVector.Length; i++)
					{
						a.Write(kp.NormalVector[i]);
					}
				}
				else
					a.Write(0);

				if (kp.StartDirection != null)
				{
					a.Write(kp.StartDirection.Length);
					int i;
					for (i = 0; i < kp.StartDirection.Length; i++)
					{
						a.Write(kp.StartDirection[i]);
					}
				}
				else
					a.Write(0);

				if (kp.EndDirection != null)
				{
					a.Write(kp.EndDirection.Length);
					int i;
					for (i = 0; i < kp.EndDirection.Length; i++)
					{
						a.Write(kp.EndDirection[i]);
					}
				}
				else
					a.Write(0);

				if (kp.AxisVector != null)
				{
					a.Write(kp.AxisVector.Length);
					int i;
					for (i = 0; i < kp.AxisVector.Length; i++)
					{
						a.Write(kp.AxisVector[i]);
					}
				}
				else
					a.Write(0);

				a.Write(kp.StartAngle);
				a.Write(kp.EndAngle);
				a.Write(kp.StartIndex);
				a.Write(kp.EndIndex);
				a.Write(kp.Radius);
				a.Write(kp.Label);
				a.Write(kp.Width);
				a.Write(kp.WebThickness);
				a.Write(kp.Height);
				a.Write(kp.Variant);

				//serialize 2 class objects
				a.Write(Label);
				if ((object)this.Dimensions != null)
				{
					REXSerialization.Serialize(a, Dimensions);
				}
				double p;
				if (Point != null)
				{
					a.Write(Point.Length);
					foreach (double p_loopVariable in Point)
					{
						p = p_loopVariable;
						a.Write(p);
					}
				}
				else
					a.Write(0);

				if (Direction != null)
				{
					a.Write(Direction.Length);
					foreach (double p_loopVariable in Direction)
					{
						p = p_loopVariable;
						a.Write(p);
					}
				}
				else
					a.Write(0);


				// The placement writes BasisX, BasisY, BasisZ and then Origin, each with a length
				// prefix. Load reads them back in that same order.
				if ((object)this.Placement != null)
				{
					a.Write(Placement.BasisX.Length);
					foreach (double p_loopVariable in Placement.BasisX)
					{
						p = p_loopVariable;
						a.Write(p);
					}

					a.Write(Placement.BasisY.Length);
					foreach (double p_loopVariable in Placement.BasisY)
					{
						p = p_loopVariable;
						a.Write(p);
					}

					a.Write(Placement.BasisZ.Length);
					foreach (double p_loopVariable in Placement.BasisZ)
					{
						p = p_loopVariable;
						a.Write(p);
					}

					a.Write(Placement.Origin.Length);
					foreach (double p_loopVariable in Placement.Origin)
					{
						p = p_loopVariable;
						a.Write(p);
					}
				}

				// Position and Group come last. Load reads them only when the version is above 1
				// and otherwise sets them to 0.
				a.Write(Position);
				a.Write(Group);

				return true;
			}
			else
				return false;
		}

		/// <summary>
		/// Reads a record in the order Save writes it. A version of 0 or less stops after that int
		/// and returns false, leaving the bar as it was.
		/// </summary>
		public bool Load(ref System.IO.BinaryReader a)
		{
			int nVersion = a.ReadInt32();
			if (nVersion > 0)
			{
				// The shape data is fetched, overwritten field by field and stored back with
				// SetShapeData before the bar's own fields are read.
				PointPattern kp = this.GetShapeData();
				kp.StyleIndex = a.ReadInt32();
				int count = a.ReadInt32();
				kp.Points = new double[count];
				for (int i = 0; i < count; i++)
				{
					kp.Points[i] = a.ReadDouble();
				}

				kp.TypeIndex = a.ReadInt32();

				count = a.ReadInt32();

				kp.Outline = new double[count];
				for (int i = 0; i < count; i++)
				{
					kp.Outline[i] = a.ReadDouble();
				}

				count = a.ReadInt32();
				kp.NormalVector = new double[count];
				for (int i = 0; i < count; i++)
				{
					kp.NormalVector[i] = a.ReadDouble();
				}

				count = a.ReadInt32();
				kp.StartDirection = new double[count];
				for (int i = 0; i < count; i++)
				{
					kp.StartDirection[i] = a.ReadDouble();
				}

				count = a.ReadInt32();
				kp.EndDirection = new double[count];
				for (int i = 0; i < count; i++)
				{
					kp.EndDirection[i] = a.ReadDouble();
				}

				count = a.ReadInt32();
				kp.AxisVector = new double[count];
				for (int i = 0; i < count; i++)
				{
					kp.AxisVector[i] = a.ReadDouble();
				}

				kp.StartAngle = a.ReadDouble();
				kp.EndAngle = a.ReadDouble();
				kp.StartIndex = a.ReadInt32();
				kp.EndIndex = a.ReadInt32();
				kp.Radius = a.ReadDouble();
				kp.Label = a.ReadString();
				kp.Width = a.ReadDouble();
				kp.WebThickness = a.ReadDouble();
				kp.Height = a.ReadDouble();
				kp.Variant = a.ReadInt32();

				SetShapeData(kp);

				//deserialize 2 class objects
				Label = a.ReadString();
				this.Dimensions = (REXRebarShapeDimensions)REXSerialization.Deserialize(a);
				count = a.ReadInt32();
				Point = new double[count];
				for (int i = 0; i < count; i++)
				{
					Point[i] = a.ReadDouble();
				}

				count = a.ReadInt32();
				Direction = new double[count];
				for (int i = 0; i < count; i++)
				{
					Direction[i] = a.ReadDouble();
				}

				// A fresh placement is created and its existing arrays are filled in place, so
				// each stored count must fit the lengths the TransformDbl constructor gives them.
				Placement = new TransformDbl();

				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					Placement.BasisX[i] = a.ReadDouble();
				}

				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					Placement.BasisY[i] = a.ReadDouble();
				}
				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					Placement.BasisZ[i] = a.ReadDouble();
				}
				count = a.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					Placement.Origin[i] = a.ReadDouble();
				}

				// Version 1 records end after the placement, so their Position and Group default
				// to 0.
				if (nVersion > 1)
				{
					Position = a.ReadInt32();
					Group = a.ReadInt32();
				}
				else
				{
					Position = 0;
					Group = 0;
				}
				return true;
			}
			else
				return false;
		}

		/// <summary>
		/// Returns a new sorted list, keyed by letter, of the lettered dimensions greater than
		/// 0.0001; zero or negative values are left out. For example, A = 0.3, B = 0 and R = 0.05
		/// give entries A and R. Dimensions must not be null.
		/// </summary>
		public void GetDimensionValues(out SortedList<string, double> out_dim)
		{
			double GsbTol = 0.0001;
			out_dim = new SortedList<string, double>();
			if (Dimensions.A > GsbTol)
			{
				out_dim.Add("A", Dimensions.A);
			}
			if (Dimensions.B > GsbTol)
			{
				out_dim.Add("B", Dimensions.B);
			}
			if (Dimensions.C > GsbTol)
			{
				out_dim.Add("C", Dimensions.C);
			}
			if (Dimensions.D > GsbTol)
			{
				out_dim.Add("D", Dimensions.D);
			}
			if (Dimensions.E > GsbTol)
			{
				out_dim.Add("E", Dimensions.E);
			}
			if (Dimensions.F > GsbTol)
			{
				out_dim.Add("F", Dimensions.F);
			}
			if (Dimensions.G > GsbTol)
			{
				out_dim.Add("G", Dimensions.G);
			}
			if (Dimensions.H > GsbTol)
			{
				out_dim.Add("H", Dimensions.H);
			}
			if (Dimensions.J > GsbTol)
			{
				out_dim.Add("J", Dimensions.J);
			}
			if (Dimensions.K > GsbTol)
			{
				out_dim.Add("K", Dimensions.K);
			}
			if (Dimensions.L > GsbTol)
			{
				out_dim.Add("L", Dimensions.L);
			}
			if (Dimensions.O > GsbTol)
			{
				out_dim.Add("O", Dimensions.O);
			}
			if (Dimensions.R > GsbTol)
			{
				out_dim.Add("R", Dimensions.R);
			}
			if (Dimensions.Z > GsbTol)
			{
				out_dim.Add("Z", Dimensions.Z);
			}
		}

	}
}
