/*
 * Builds the solid for the simple stiffeners of a column base: thin rectangular ribs spread evenly
 * around a round column, standing on the lower plate. GetSolid picks the layout from the
 * column-base data, BuildRadialStiffeners places each rib by its angle, and GetStiffenerLevel
 * gives the height shared by all ribs.
 */
using System;
using System.Runtime.CompilerServices;

using static REX.DSteelConnColumnB.Data;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;

namespace SteelStiffenerConnections {
	internal sealed class ColumnBaseStiffener : ConnectionBase.ConnectElementBase, IConnectElement {
		public ColumnBaseStiffener(SteelConnections.SteelColumnConnection conn)
			: base(conn) {
			materialName = "Material - stiff simple";
		}
		[SpecialName]
		public StiffParams SimpleStiffenerParams() {
			return base.connection.ColumnData.Stiffeners.simpleStiff;
		}
		public double GetStiffenerLevel() {
			// Ribs start on top of the lower plate, at the anchor elevation plus that plate's
			// thickness.
			return base.connection.Anchors.GetElevation() + base.connection.Anchors.DownPlate().thick;
		}
		internal REXSolid BuildRadialStiffeners(double startAngle, int count) {
			double radius = base.connection.ColumnData.Column.Dimens.rad;
			// Ribs are spaced evenly over the full turn, so 4 ribs starting at 0 sit at 0°, 90°,
			// 180° and 270°.
			double step = 2.0 * Math.PI / (double)count;
			// Length is the tip-to-tip span across the column, so each rib gets half of what is
			// left outside it: length 400 and radius 100 give 0.5·(400−200) = 100.
			double ribLength = 0.5 * (SimpleStiffenerParams().length - radius * 2.0);
			double height = SimpleStiffenerParams().height;
			double halfThick = SimpleStiffenerParams().thick * 0.5;
			REXCompoundSolid compoundSolid = new REXCompoundSolid();
			for (int i = 0; i < count; i++) {
				double cos = Math.Cos(startAngle);
				double sin = Math.Sin(startAngle);
				REXxyz dir = new REXxyz(cos, sin);
				REXxyz dir2 = new REXxyz(0.0, 0.0, 1.0);
				REXxyz dir3 = new REXxyz(0.0 - sin, cos, 0.0);
				// dir3 is dir turned 90° in plan, and stepping back half the thickness along it
				// centres the rib on its radial line at the column face.
				REXxyz org = new REXxyz(radius * cos - dir3.x * halfThick, radius * sin - dir3.y * halfThick, GetStiffenerLevel());
				REXSolid ribSolid = base.connection.Ribs.BuildStiffenerSolid(org, dir, dir2, dir3, ribLength, height);
				if (null != ribSolid) {
					compoundSolid.AddSolid(ribSolid);
				}
				startAngle += step;
			}
			return compoundSolid;
		}
		public REXSolid GetSolid() {
			// Layout 0 gives 2 ribs at 0° and 180°, 1 gives 4 on the axes, 2 gives 4 turned by
			// 45°, and 3 gives 8 every 45°. Any other value falls through to Loads.GetSolid.
			int pinnComplStiffType = (base.connection.ColumnData.Global.columnBaseType == 0) ? ((int)SimpleStiffenerParams().subType) : ((int)base.connection.ColumnData.BaseStiffTypes.pinnComplStiffType);
			switch (pinnComplStiffType) {
				case 0:
					return BuildRadialStiffeners(0.0, 2);
				case 1:
					return BuildRadialStiffeners(0.0, 4);
				case 2:
					return BuildRadialStiffeners(Math.PI / 4.0, 4);
				case 3:
					return BuildRadialStiffeners(0.0, 8);
				default:
					return base.connection.Loads.GetSolid();
			}
		}
		public override string GetMaterial(bool bPat) {
			if (!bPat) {
				return base.connection.Labels.GetMaterial(bPat);
			}
			return materialName;
		}
	}
}
