/*
 * Builds the trapezoid stiffener solid for a column connection by choosing, from the stiffener
 * subtype, which stiffener solids the connection's Dimensions object builds. Subtype 0 gives
 * flange stiffeners only, subtype 1 adds web stiffeners, and any other value gives null.
 */
namespace TrapezoidConnections
{
	using REX.Common.Geometry;
	using REX.Common.Revit.Steel.Connections;
	using static REX.DSteelConnColumnB.Data;
	using ConnectionBase;
	using SteelConnections;
	
	internal sealed class TrapezoidStiffenerConnection : ConnectElementBase, IConnectElement
	{
		public TrapezoidStiffenerConnection(SteelColumnConnection conn) : base(conn)
		{
			materialName = "Material - stiff trapezoid";
		}

		[System.Runtime.CompilerServices.SpecialName]
		public StiffParams GetStiffener()
		{
			return connection.ColumnData.Stiffeners.trapezoidStiff;
		}

		internal REXSolid GetSingleTrapezoidSolid()
		{
			return connection.Dimensions.BuildFlangeStiffeners();
		}

		/// <summary>
		/// Flange stiffeners are added before web stiffeners into one compound solid.
		/// </summary>
		internal REXSolid GetTrapezoidSolids()
		{
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			rEXCompoundSolid.AddSolid(connection.Dimensions.BuildFlangeStiffeners());
			rEXCompoundSolid.AddSolid(connection.Dimensions.BuildWebStiffeners());
			return rEXCompoundSolid;
		}

		public REXSolid GetSolid()
		{
			REXCompoundSolid rEXCompoundSolid = new REXCompoundSolid();
			int subType = (int)GetStiffener().subType;
            int num = subType;
			switch (num)
			{
			case 0:
				rEXCompoundSolid.AddSolid(GetSingleTrapezoidSolid());
				break;
			case 1:
				rEXCompoundSolid.AddSolid(GetTrapezoidSolids());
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
