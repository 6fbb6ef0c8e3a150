/*
 * Builds the solid of the stiffener plates at a column base, standing on the anchor down plate.
 * GetSolid always adds a pair of flange plates, then further web, side or four-side sets chosen by
 * the trapezoid stiffener's subType. Height, length and thickness come from the complex or the
 * trapezoid stiffener according to BaseStiffTypes.stiffType, while widths and cuts are always read
 * from the trapezoid one. Flange plates are traced by BuildStiffenerSolid; the other sets go to
 * connection.Ribs.BuildStiffenerSolid with a position, in-plane axes and an extrusion direction.
 */
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;
using static REX.DSteelConnColumnB.Data;

namespace StiffenerConnections
{
	internal sealed class StiffenerConnectElement : ConnectionBase.ConnectElementBase, IConnectElement
	{
		public StiffenerConnectElement(SteelConnections.SteelColumnConnection conn) : base(conn)
		{
			this.materialName = "Material - stiff trapezoid";
		}

		[System.Runtime.CompilerServices.SpecialName]
		public StiffParams GetTrapezoidStiff()
		{
			return base.connection.ColumnData.Stiffeners.trapezoidStiff;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public ComplexStiff GetComplexStiff()
		{
			return base.connection.ColumnData.Stiffeners.complexStiff;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public double GetStiffHeight()
		{
			// The complex type supplies the size; every other stiffType falls back to the
			// trapezoid stiffener, and the length and thickness getters below make the same
			// choice.
			if (base.connection.ColumnData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex)
			{
				return this.GetComplexStiff().height;
			}
			return this.GetTrapezoidStiff().height;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public double GetStiffLength()
		{
			if (base.connection.ColumnData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex)
			{
				return this.GetComplexStiff().length;
			}
			return this.GetTrapezoidStiff().length;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public double GetStiffThickness()
		{
			if (base.connection.ColumnData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex)
			{
				return this.GetComplexStiff().thickStiff;
			}
			return this.GetTrapezoidStiff().thick;
		}

		public double GetBaseLevel()
		{
			// Stiffeners start on the top face of the anchor down plate: its elevation plus its
			// thickness.
			return base.connection.Anchors.GetElevation() + base.connection.Anchors.DownPlate().thick;
		}

		internal REXSolid BuildStiffenerSolid(REXxyz origin, REXxyz dirX, REXxyz dirY, REXxyz dirZ)
		{
			REXxyz rexxyz = new REXxyz(origin);
			REXxyz rexxyz2 = new REXxyz(dirX);
			REXxyz rexxyz3 = new REXxyz(dirY);
			REXxyz rexxyz4 = new REXxyz(dirZ);
			double num = this.GetStiffLength();
			// num2 is the width of the trapezoid's top edge: the column depth widened by a
			// horizontal cut on each side, e.g. h 0.3 and cutHorizontal 0.05 give 0.4.
			double num2 = base.connection.ColumnData.Column.Dimens.h + 2.0 * this.GetTrapezoidStiff().cutHorizontal;
			REXExtrusion rexextrusion = new REXExtrusion(this.GetStiffThickness(), false);
			// The outline is drawn from origin in the plane of dirX and dirY and extruded by the
			// stiffener thickness along dirZ.
			rexextrusion.StartContour(rexxyz, new REXxyz(), rexxyz2, rexxyz3, rexxyz4);
			if (base.connection.Checks.GetIsUpperPlate())
			{
				rexextrusion.LineToY(this.GetStiffHeight());
				rexextrusion.LineToX(num);
				rexextrusion.LineToY(-this.GetStiffHeight());
			}
			else
			{
				// Without an upper plate the profile rises cutVertical, slopes in to a top edge of
				// width num2 centred on the length, then slopes down; e.g. length 0.6 and num2 0.4
				// put the top edge from 0.1 to 0.5.
				rexextrusion.LineToY(this.GetTrapezoidStiff().cutVertical);
				rexextrusion.LineTo(new REXxyz(0.5 * (num - num2), this.GetStiffHeight()));
				rexextrusion.LineToX(num2);
				rexextrusion.LineTo(new REXxyz(num, this.GetTrapezoidStiff().cutVertical));
				rexextrusion.LineToY(-this.GetTrapezoidStiff().cutVertical);
			}
			// Moving back the full length along x returns to the start, closing the outline in
			// both branches.
			rexextrusion.LineToX(-num);
			return rexextrusion;
		}

		internal REXSolid BuildFlangeStiffeners()
		{
			double num = 0.5 * this.GetStiffLength();
			double num2 = 0.5 * base.connection.ColumnData.Column.Dimens.bf;
			REXCompoundSolid rexcompoundSolid = new REXCompoundSolid();
			// Both flange plates run the full stiffener length centred on the axis, stand
			// vertically at y = -bf/2 and y = +bf/2, and are extruded outward, the first toward
			// -y.
			REXxyz rexxyz = new REXxyz(-num, -num2, this.GetBaseLevel());
			REXxyz dirX = new REXxyz(1.0, 0.0);
			REXxyz dirY = new REXxyz(0.0, 0.0, 1.0);
			REXxyz rexxyz2 = new REXxyz(0.0, -1.0, 0.0);
			REXSolid rexsolid = this.BuildStiffenerSolid(rexxyz, dirX, dirY, rexxyz2);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			rexxyz.x = -num;
			rexxyz.y = num2;
			// Flipping the extrusion direction makes the second plate, at +bf/2, grow toward +y.
			rexxyz2.y = -rexxyz2.y;
			rexsolid = this.BuildStiffenerSolid(rexxyz, dirX, dirY, rexxyz2);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			return rexcompoundSolid;
		}

		internal REXSolid BuildWebStiffeners()
		{
			double num = 0.5 * base.connection.ColumnData.Column.Dimens.h;
			double num2 = 0.5 * this.GetTrapezoidStiff().thick;
			REXCompoundSolid rexcompoundSolid = new REXCompoundSolid();
			// Each plate starts at the flange face x = h/2 and, beginning half a thickness below y
			// = 0 and extruding toward +y, is centred on the web plane.
			REXxyz rexxyz = new REXxyz(num, -num2, this.GetBaseLevel());
			REXxyz dirX = new REXxyz(1.0, 0.0);
			REXxyz dirY = new REXxyz(0.0, 0.0, 1.0);
			REXxyz dirZ = new REXxyz(0.0, 1.0, 0.0);
			// Each web plate covers only what the stiffener length leaves beyond the column depth,
			// e.g. length 0.6 and h 0.3 give 0.15 per side.
			double length = 0.5 * (this.GetStiffLength() - base.connection.ColumnData.Column.Dimens.h);
			double height = this.GetStiffHeight();
			REXSolid rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			rexxyz.x = -num;
			rexxyz.y = -num2;
			dirX.x = -dirX.x;
			rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			return rexcompoundSolid;
		}

		internal REXSolid BuildSideStiffeners()
		{
			double num = 0.5 * this.GetStiffThickness();
			// Side plates begin one stiffener thickness outside the flange line and run outward in
			// y; each is half of what the trapezoid width leaves after bf and one thickness.
			double num2 = 0.5 * base.connection.ColumnData.Column.Dimens.bf + this.GetStiffThickness();
			REXxyz rexxyz = new REXxyz(num, num2, this.GetBaseLevel());
			REXxyz dirX = new REXxyz(0.0, 1.0, 0.0);
			REXxyz dirY = new REXxyz(0.0, 0.0, 1.0);
			REXxyz dirZ = new REXxyz(-1.0, 0.0, 0.0);
			double length = 0.5 * (this.GetTrapezoidStiff().width - base.connection.ColumnData.Column.Dimens.bf - this.GetStiffThickness());
			double height = this.GetStiffHeight();
			REXCompoundSolid rexcompoundSolid = new REXCompoundSolid();
			REXSolid rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			rexxyz.x = -num;
			rexxyz.y = -num2;
			dirX.y = -dirX.y;
			dirZ.x = -dirZ.x;
			rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			return rexcompoundSolid;
		}

		internal REXSolid BuildFourSideStiffeners()
		{
			double num = 0.5 * base.connection.ColumnData.Column.Dimens.h;
			double num2 = 0.5 * base.connection.ColumnData.Column.Dimens.bf + this.GetStiffThickness();
			// Four plates sit at the corners x = ±h/2, y = ±num2 with the side-plate length; each
			// later call changes only one coordinate or axis of the previous one, so the order
			// matters.
			REXxyz rexxyz = new REXxyz(num, num2, this.GetBaseLevel());
			REXxyz dirX = new REXxyz(0.0, 1.0, 0.0);
			REXxyz dirY = new REXxyz(0.0, 0.0, 1.0);
			REXxyz dirZ = new REXxyz(-1.0, 0.0, 0.0);
			double length = 0.5 * (this.GetTrapezoidStiff().width - base.connection.ColumnData.Column.Dimens.bf - this.GetStiffThickness());
			double height = this.GetStiffHeight();
			REXCompoundSolid rexcompoundSolid = new REXCompoundSolid();
			REXSolid rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			rexxyz.x = -num;
			// dirZ points toward x = 0 at each corner, so the plate thickness lies on the column
			// side.
			dirZ.x = 1.0;
			rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			rexxyz.y = -num2;
			dirX.y = -1.0;
			rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			rexxyz.x = num;
			dirZ.x = -1.0;
			rexsolid = base.connection.Ribs.BuildStiffenerSolid(rexxyz, dirX, dirY, dirZ, length, height);
			if (rexsolid != null)
			{
				rexcompoundSolid.AddSolid(rexsolid);
			}
			return rexcompoundSolid;
		}

		public REXSolid GetSolid()
		{
			REXCompoundSolid rexcompoundSolid = new REXCompoundSolid();
			rexcompoundSolid.AddSolid(this.BuildFlangeStiffeners());
			int num = (int)this.GetTrapezoidStiff().subType;
			// subType 0 keeps only the flange plates; 1 to 3 add web, side or four-side plates,
			// and 4 to 7 add combinations of those sets.
			switch (num)
			{
			case 0:
				break;
			case 1:
				rexcompoundSolid.AddSolid(this.BuildWebStiffeners());
				break;
			case 2:
				rexcompoundSolid.AddSolid(this.BuildSideStiffeners());
				break;
			case 3:
				rexcompoundSolid.AddSolid(this.BuildFourSideStiffeners());
				break;
			case 4:
				rexcompoundSolid.AddSolid(this.BuildWebStiffeners());
				rexcompoundSolid.AddSolid(this.BuildSideStiffeners());
				break;
			case 5:
				rexcompoundSolid.AddSolid(this.BuildWebStiffeners());
				rexcompoundSolid.AddSolid(this.BuildFourSideStiffeners());
				break;
			case 6:
				rexcompoundSolid.AddSolid(this.BuildSideStiffeners());
				rexcompoundSolid.AddSolid(this.BuildFourSideStiffeners());
				break;
			case 7:
				rexcompoundSolid.AddSolid(this.BuildWebStiffeners());
				rexcompoundSolid.AddSolid(this.BuildSideStiffeners());
				rexcompoundSolid.AddSolid(this.BuildFourSideStiffeners());
				break;
			default:
				// For any other value, subType minus one is written into pinnComplStiffType and
				// the Clearances solid is returned instead, leaving out the flange plates built
				// above.
				base.connection.ColumnData.BaseStiffTypes.pinnComplStiffType = (BaseStiffTypesParams.PinnComplStiffTypes)(num - 1);
				return base.connection.Clearances.GetSolid();
			}
			return rexcompoundSolid;
		}

		public override string GetMaterial(bool isRevit)
		{
			// Outside Revit the name comes from connection.Labels; inside Revit it is the fixed
			// name set in the constructor.
			if (!isRevit)
			{
				return base.connection.Labels.GetMaterial(isRevit);
			}
			return this.materialName;
		}
	}
}
