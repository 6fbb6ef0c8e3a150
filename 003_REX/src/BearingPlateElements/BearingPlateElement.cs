/*
 * Builds the bearing plate as a rectangular solid centred in plan on the origin and resting on
 * whatever lies directly below it.
 */
namespace BearingPlateElements
{
	using ConnectionBase;
	using SteelConnections;
	using REX.Common;
	using REX.Common.Geometry;
	using REX.Common.Revit.Steel.Connections;
	using static REX.DSteelConnColumnB.Data;

	internal sealed class BearingPlateElement : ConnectElementBase, IConnectElement
	{
		public BearingPlateElement(SteelColumnConnection conn)
			: base(conn)
        {
            this.materialName = "Material - bearing plate";
		}


		public BearParams Plate()
		{
			return base.connection.ColumnData.Bearing.Plate;
		}

		public double GetElevation()
		{
			// With a base plate, the elevation is its level plus its thickness, so a level of 0.0
			// and a thickness of 0.02 give 0.02. Without a base plate, the weld level is raised by
			// the foot weld size, but only when the welds are active.
			if (base.connection.Plates.HasBasePlate())
			{
				return base.connection.Plates.GetPlateLevel() + base.connection.Plates.GetBasePlate().thick;
			}
			double num = base.connection.Welds.GetLevel();
			if (base.connection.Welds.isActive)
			{
				num += base.connection.Welds.Foot.tg;
			}
			return num;
		}

		public REXSolid GetSolid()
		{
			// Half the length and half the width offset the corner, so a 0.4 by 0.3 plate spans x
			// from -0.2 to 0.2 and y from -0.15 to 0.15.
			REXxyz lhsCorner = new REXxyz(-0.5 * this.Plate().length, -0.5 * this.Plate().width,
				(this.GetElevation()));
			REXxyz dirX = new REXxyz(1.0, 0.0);
			REXxyz dirY = new REXxyz(0.0, 1.0);
			REXxyz dirZ = new REXxyz(0.0, 0.0, 1.0);

			RectanglePlate rectanglePlate = new RectanglePlate(dirX, dirY, dirZ, lhsCorner, Plate().length, Plate().width, Plate().thick);
			return rectanglePlate.GetSolid();
		}

		public override string GetMaterial(bool honly) 
		{
			if (!honly)
			{
				return Plate().materialName;
			}
			return materialName;
        }
	}
}
