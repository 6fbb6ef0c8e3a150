/*
 * Builds the base plate of a steel column connection as a rectangular solid centred on the column
 * axis, and reports its material name. The plate's size comes from the column data held by the
 * connection given to the constructor. The plate is placed at a level taken from the connection's
 * welds.
 */
namespace BasePlateConnections
{
	using REX.Common.Geometry;
	using REX.Common.Revit.Steel.Connections;
	using static REX.DSteelConnColumnB.Data;
	using ConnectionBase;
	using SteelConnections;
	
	internal class BasePlateConnection : ConnectElementBase, IConnectElement
	{
		public BasePlateConnection(SteelColumnConnection conn) : base(conn)
		{
			materialName = "Material - base plate";
		}

		[System.Runtime.CompilerServices.SpecialName]
		public bool HasBasePlate()
		{
			return connection.ColumnData.Plates.isBasePlate;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public PlateParams GetBasePlate()
		{
			return connection.ColumnData.Plates.Base;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public void SetBasePlate(PlateParams value)
		{
			connection.ColumnData.Plates.Base = value;
		}
		/// <summary>
		/// Starts from the weld level and adds the foot weld value tg only when welds are active;
		/// for example, level 0.0 with tg 0.01 gives 0.01.
		/// </summary>
		public double GetPlateLevel()
		{
			double num = connection.Welds.GetLevel();
			if (connection.Welds.isActive)
			{
				num += connection.Welds.Foot.tg;
			}
			return num;
		}

		public REXSolid GetSolid()
		{
			if (!HasBasePlate())
			{
				return null;
			}
			// Shifting the origin by half the length and half the width centres the plate on the
			// column axis, with length along X, width along Y and thickness along Z.
			REXxyz origin = new REXxyz(-0.5 * GetBasePlate().length, -0.5 * GetBasePlate().width, GetPlateLevel());
			RectanglePlate rectanglePlate = new RectanglePlate(new REXxyz(1.0, 0.0, 0.0), new REXxyz(0.0, 1.0, 0.0), new REXxyz(0.0, 0.0, 1.0), origin, GetBasePlate().length, GetBasePlate().width, GetBasePlate().thick);
			REXSolid rEXSolid = rectanglePlate.GetSolid();
			if (rEXSolid != null)
			{
				rEXSolid.SetMaterial(materialName);
			}
			return rEXSolid;
		}

		/// <summary>
		/// With get false the name comes from the plate parameters; with get true the fixed label
		/// set in the constructor is returned.
		/// </summary>
		public override string GetMaterial(bool get)
		{
			if (!get)
			{
				return GetBasePlate().materialName;
			}
			return materialName;
		}
	}
}
