/*
 * Builds the 3D solids for a pinned column base stiffened by horizontal cap plates and, depending
 * on the stiffener type code, diagonal, web or back stiffener plates. Sizes come from the column
 * section (h, bf, tw, tf) and the stiffener parameters in the shared column data. All heights are
 * measured from a base level on top of the anchor down plate. Each builder reuses one
 * RectanglePlate, moving its origin and axes to place the second, mirrored copy, and collects the
 * non-null pieces in a compound solid. GetSolid adds the cap plates first, then picks further
 * builders by type code.
 */
namespace PinnedStiffenedConnections
{
	using System;
	using REX.Common.Geometry;
	using REX.Common.Revit.Steel.Connections;
	using static REX.DSteelConnColumnB.Data;
	using ConnectionBase;
	using SteelConnections;
	
	
	internal sealed class PinnedStiffenedConnection : ConnectElementBase, IConnectElement
	{
		public PinnedStiffenedConnection(SteelColumnConnection conn) : base(conn)
		{
			materialName = "Material - stiff simple";
		}

		[System.Runtime.CompilerServices.SpecialName]
		public PinnComplStiffParams GetStiffenerParams()
		{
			return connection.ColumnData.Stiffeners.pinnComplStiff;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public void SetStiffenerParams(PinnComplStiffParams value)
		{
			connection.ColumnData.Stiffeners.pinnComplStiff = value;
		}
		/// <summary>
		/// Anchor elevation plus down-plate thickness; for example, 0.0 + 0.02 gives 0.02.
		/// </summary>
		public double GetStiffenerBaseLevel()
		{
			return connection.Anchors.GetElevation() + connection.Anchors.DownPlate().thick;
		}

		internal REXSolid GetCapPlateSolids()
		{
			double num = GetStiffenerBaseLevel() + GetStiffenerParams().length;
			// Half the clear depth between the flanges. For example, h=0.3 and tf=0.02 give
			// num2=0.13 and a plate length num4=0.26, running from one flange's inner face to the
			// other's.
			double num2 = 0.5 * connection.ColumnData.Column.Dimens.h - connection.ColumnData.Column.Dimens.tf;
			double num3 = 0.5 * connection.ColumnData.Column.Dimens.bf;
			double num4 = connection.ColumnData.Column.Dimens.h - 2.0 * connection.ColumnData.Column.Dimens.tf;
			double num5 = 0.5 * (connection.ColumnData.Column.Dimens.bf - connection.ColumnData.Column.Dimens.tw);
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			// The first plate runs in Y from -bf/2 to -tw/2, since its width is (bf-tw)/2. The
			// second starts at +tw/2, so one plate fills each side of the web. Z is -1, so the
			// plate's normal points down from the level at base plus stiffener length.
			REXxyz origin = new REXxyz(0.0 - num2, 0.0 - num3, num);
			REXxyz xAxis = new REXxyz(1.0, 0.0);
			REXxyz yAxis = new REXxyz(0.0, 1.0);
			REXxyz z = new REXxyz(0.0, 0.0, -1.0);
			RectanglePlate rectanglePlate = new RectanglePlate(xAxis, yAxis, z, origin, num4, num5, GetStiffenerParams().thickHoriz);
			REXSolid solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			rectanglePlate.Origin = new REXxyz(0.0 - num2, 0.5 * connection.ColumnData.Column.Dimens.tw, num);
			solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			return rEXCompoundSolid;
		}

		internal REXSolid GetDiagonalStiffenerSolid()
		{
			double num = GetStiffenerBaseLevel();
			double num2 = 0.5 * GetStiffenerParams().width;
			double num3 = 0.5 * connection.ColumnData.Column.Dimens.bf;
			double num4 = connection.ColumnData.Column.Dimens.h - 2.0 * connection.ColumnData.Column.Dimens.tf;
			// The vertical rise is the stiffener length less the cap thickness and less half the
			// diagonal thickness times √2. For example, length 0.2, thickHoriz 0.02 and thick 0.01
			// give a rise of about 0.1729.
			double num5 = GetStiffenerParams().length - GetStiffenerParams().thickHoriz - GetStiffenerParams().thick * 0.5 * 1.4142135623730951;
			// The horizontal run is half of (clear depth minus stiffener width); for example, 0.26
			// and 0.1 give 0.08. Together with the rise above, the plate length num7 is about
			// 0.1905.
			double num6 = 0.5 * (num4 - GetStiffenerParams().width);
			// Returns null when either leg is zero within the geometry tolerance, so no diagonal
			// is built from a degenerate triangle.
			if (REXGeomUtilityBase.IsZero(num6) || REXGeomUtilityBase.IsZero(num5))
			{
				return null;
			}
			double num7 = Math.Sqrt(num6 * num6 + num5 * num5);
			double num8 = 0.5 * (connection.ColumnData.Column.Dimens.bf - connection.ColumnData.Column.Dimens.tw);
			// num9 and num10 are the run and rise divided by the hypotenuse, making X a unit
			// vector that leans up in the XZ plane.
			double num9 = num6 / num7;
			double num10 = num5 / num7;
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			REXxyz origin = default(REXxyz);
			// The first plate starts at x=+width/2 on the -Y flange edge and leans toward +X. The
			// second starts at x=-width/2 on the +Y edge, leans toward -X, and has Y reversed so
			// that it extends back toward the web.
			origin = new REXxyz(num2, 0.0 - num3, num);
			REXxyz xAxis = new REXxyz(num9, 0.0, num10);
			REXxyz yAxis = default(REXxyz);
			yAxis = new REXxyz(0.0, 1.0);
			REXxyz z = new REXxyz(0.0 - xAxis.z, 0.0, xAxis.x);
			RectanglePlate rectanglePlate = new RectanglePlate(xAxis, yAxis, z, origin, num7, num8,GetStiffenerParams().thick);
			REXSolid solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			rectanglePlate.Origin = new REXxyz(0.0 - num2, num3, num);
			rectanglePlate.X = new REXxyz(0.0 - num9, 0.0, num10);
			rectanglePlate.Y = new REXxyz(0.0, -1.0, 0.0);
			rectanglePlate.Z = new REXxyz(rectanglePlate.X.z, 0.0, -rectanglePlate.X.x);
			solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			return rEXCompoundSolid;
		}

		/// <summary>
		/// Same lengths as GetDiagonalStiffenerSolid, mirrored in X. The first plate starts at
		/// -width/2 on the -Y edge leaning toward -X, and the second at +width/2 on the +Y edge
		/// leaning toward +X.
		/// </summary>
		internal REXSolid GetMirroredDiagonalSolid()
		{
			double num = GetStiffenerBaseLevel();
			double num2 = 0.5 * GetStiffenerParams().width;
			double num3 = 0.5 * connection.ColumnData.Column.Dimens.bf;
			double num4 = connection.ColumnData.Column.Dimens.h - 2.0 * connection.ColumnData.Column.Dimens.tf;
			double num5 = GetStiffenerParams().length - GetStiffenerParams().thickHoriz - GetStiffenerParams().thick * 0.5 * 1.4142135623730951;
			double num6 = 0.5 * (num4 - GetStiffenerParams().width);
			if (REXGeomUtilityBase.IsZero(num6) || REXGeomUtilityBase.IsZero(num5))
			{
				return null;
			}
			double num7 = Math.Sqrt(num6 * num6 + num5 * num5);
			double num8 = 0.5 * (connection.ColumnData.Column.Dimens.bf - connection.ColumnData.Column.Dimens.tw);
			double num9 = num6 / num7;
			double num10 = num5 / num7;
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			REXxyz origin = default(REXxyz);
			origin = new REXxyz(0.0 - num2, 0.0 - num3, num);
			REXxyz xAxis = new REXxyz(0.0 - num9, 0.0, num10);
			REXxyz yAxis = default(REXxyz);
			yAxis = new REXxyz(0.0, 1.0);
			REXxyz z = new REXxyz(xAxis.z, 0.0, 0.0 - xAxis.x);
			RectanglePlate rectanglePlate = new RectanglePlate(xAxis, yAxis, z, origin, num7, num8, GetStiffenerParams().thick);
			REXSolid solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			rectanglePlate.Origin = new REXxyz(num2, num3, num);
			rectanglePlate.X = new REXxyz(num9, 0.0, num10);
			rectanglePlate.Y = new REXxyz(0.0, -1.0, 0.0);
			rectanglePlate.Z = new REXxyz(0.0 - rectanglePlate.X.z, 0.0, rectanglePlate.X.x);
			solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			return rEXCompoundSolid;
		}

		/// <summary>
		/// Two vertical plates at x=±width/2, each running from a web face out to a flange edge;
		/// for example, (-tw/2) - (bf-tw)/2 = -bf/2. Each rises by length minus thickHoriz, so it
		/// stops under the cap plate. Normals point +X for the first plate and -X for the second.
		/// </summary>
		internal REXSolid GetWebStiffenerSolids()
		{
			double num = GetStiffenerBaseLevel();
			double num2 = 0.5 * GetStiffenerParams().width;
			double num3 = 0.5 * connection.ColumnData.Column.Dimens.tw;
			double num4 = 0.5 * (connection.ColumnData.Column.Dimens.bf - connection.ColumnData.Column.Dimens.tw);
			double num5 = GetStiffenerParams().length - GetStiffenerParams().thickHoriz;
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			REXxyz origin = new REXxyz(num2, 0.0 - num3, num);
			REXxyz xAxis = new REXxyz(0.0, -1.0);
			REXxyz yAxis = default(REXxyz);
			yAxis = new REXxyz(0.0, 0.0, 1.0);
			REXxyz z = new REXxyz(1.0, 0.0);
			RectanglePlate rectanglePlate = new RectanglePlate(xAxis, yAxis, z, origin, num4, num5, GetStiffenerParams().thick);
			REXSolid solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			rectanglePlate.Origin = new REXxyz(0.0 - num2, num3, num);
			rectanglePlate.X = new REXxyz(0.0, 1.0);
			rectanglePlate.Z = new REXxyz(-1.0, 0.0);
			solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			return rEXCompoundSolid;
		}

		/// <summary>
		/// The complementary pair to the web stiffeners: the first plate sits at x=-width/2 on the
		/// -Y side with a -X normal, and the second at +width/2 on the +Y side with a +X normal.
		/// </summary>
		internal REXSolid GetBackStiffenerSolids()
		{
			double num = GetStiffenerBaseLevel();
			double num2 = 0.5 * GetStiffenerParams().width;
			double num3 = 0.5 * connection.ColumnData.Column.Dimens.tw;
			double num4 = GetStiffenerParams().length - GetStiffenerParams().thickHoriz;
			double num5 = 0.5 * (connection.ColumnData.Column.Dimens.bf - connection.ColumnData.Column.Dimens.tw);
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			REXxyz origin = new REXxyz(0.0 - num2, 0.0 - num3, num);
			REXxyz xAxis = new REXxyz(0.0, -1.0);
			REXxyz yAxis = default(REXxyz);
			yAxis = new REXxyz(0.0, 0.0, 1.0);
			REXxyz z = new REXxyz(-1.0, 0.0);
			RectanglePlate rectanglePlate = new RectanglePlate(xAxis, yAxis, z, origin, num5, num4, GetStiffenerParams().thick);
			REXSolid solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			rectanglePlate.Origin = new REXxyz(num2, num3, num);
			rectanglePlate.X = new REXxyz(0.0, 1.0);
			rectanglePlate.Z = new REXxyz(1.0, 0.0);
			solid = rectanglePlate.GetSolid();
			if (solid != null)
			{
				rEXCompoundSolid.AddSolid(solid);
			}
			return rEXCompoundSolid;
		}
		/// <summary>
		/// Cap plates are added for every code, but an unrecognised code returns null and discards
		/// them. Code 7 adds both diagonal sets, 8 and 9 add one diagonal set each, 10 adds web and
		/// back plates, 11 adds back plates only and 12 adds web plates only.
		/// </summary>
		public REXSolid GetSolid()
		{
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			rEXCompoundSolid.AddSolid(GetCapPlateSolids());
			int pinnComplStiffType = (int)connection.ColumnData.BaseStiffTypes.pinnComplStiffType;
			int num = pinnComplStiffType;
			switch (num)
			{
			case 7:
				rEXCompoundSolid.AddSolid(GetDiagonalStiffenerSolid());
				rEXCompoundSolid.AddSolid(GetMirroredDiagonalSolid());
				break;
			case 8:
				rEXCompoundSolid.AddSolid(GetDiagonalStiffenerSolid());
				break;
			case 9:
				rEXCompoundSolid.AddSolid(GetMirroredDiagonalSolid());
				break;
			case 10:
				rEXCompoundSolid.AddSolid(GetWebStiffenerSolids());
				rEXCompoundSolid.AddSolid(GetBackStiffenerSolids());
				break;
			case 11:
				rEXCompoundSolid.AddSolid(GetBackStiffenerSolids());
				break;
			case 12:
				rEXCompoundSolid.AddSolid(GetWebStiffenerSolids());
				break;
			default:
				return null;
			}
			return rEXCompoundSolid;
		}

		/// <summary>
		/// With get false the material name comes from the connection's labels; with get true the
		/// fixed label is returned.
		/// </summary>
		public override string GetMaterial(bool get)
		{
			if (!get)
			{
				return connection.Labels.GetMaterial(get);
			}
			return materialName;
		}
	}
}
