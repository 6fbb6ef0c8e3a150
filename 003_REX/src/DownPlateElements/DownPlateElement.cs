/*
 * Builds the down plate as a rectangular solid centred in plan on the origin and stacked on the
 * highest element beneath it, tagging the solid with this element's material label.
 */
namespace DownPlateElements
{
	using ConnectionBase;
	using SteelConnections;
	using REX.Common.Geometry;
	using REX.Common;
	using REX.Common.Revit.Steel.Connections;
	using static REX.DSteelConnColumnB.Data;

	internal class DownPlateElement : ConnectElementBase, IConnectElement
	{
		public DownPlateElement(SteelColumnConnection conn) : base(conn)
		{
            this.materialName = "Material - down plate";
		}

		public PlateParams DownPlate()
		{
			return base.connection.ColumnData.Plates.Down;
		}

		public double GetElevation()
		{
			// The checks run from the top of the stack down: a bearing wins over a base plate,
			// which wins over the welds. For example, a base level of 0.0 with a 0.02 bearing puts
			// the plate at 0.02.
			if (base.connection.Records.HasBearing())
			{
				return base.connection.Records.GetBaseLevel() + base.connection.Records.GetBearing().thick; 
			}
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
			REXxyz lhsCorner	= new REXxyz(-0.5 * this.DownPlate().length, -0.5 * this.DownPlate().width, (this.GetElevation()));
			RectanglePlate rectanglePlate;
			REXxyz dirX = new REXxyz(1.0, 0.0, 0.0);
			REXxyz dirY = new REXxyz(0.0, 1.0, 0.0);
			REXxyz dirZ = new REXxyz(0.0, 0.0, 1.0);

			rectanglePlate = new RectanglePlate(dirX, dirY, dirZ, lhsCorner, DownPlate().length, DownPlate().width, DownPlate().thick);
			REXSolid solid = rectanglePlate.GetSolid();
			// The material is set only when RectanglePlate produced a solid; a null result is
			// returned as it is.
			if (solid != null)
			  solid.SetMaterial(materialName);
			return solid;
		}
		
		public override string GetMaterial(bool honly) 
		{
			// When honly is false, the material chosen in the plate data is returned; when true,
			// the fixed label from the constructor.
			if (!honly)
			{
				return DownPlate().materialName;
			}
			return materialName;        
		}
	}
}
