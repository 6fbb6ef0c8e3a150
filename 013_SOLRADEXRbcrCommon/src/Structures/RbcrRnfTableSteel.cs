using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// Steel reinforcement table. It belong to Concrete Reinforcement's family with RbcrRnfTable, RbcrRnfTableBeam and RbcrRnfTableWall.
	/// </summary>
	public class RbcrRnfTableSteel : RbcrRnfTableElement
	{
		/// <summary>
		/// It is the Steel reinforcement table's constructor.
		/// </summary>
		/// <param name="pt">It passes the insert point of the Steel reinforcement table's.</param>
		/// <param name="ids">It passes the Ids of the Steel that is needed to summarize in Steel reinforcement table's.</param>
		public RbcrRnfTableSteel(RbcrPoint pt, int[] ids)
			: base(pt, ids)
		{
			// Runs after the element constructor has copied the ids. It only replaces the object
			// type with the steel table type.
			if (!RbcrRnfTableSteel_Initialize())
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

		/// <summary>
		/// It is used to initialize the Steel reinforcement table.
		/// </summary>
		/// <returns></returns>
		private bool RbcrRnfTableSteel_Initialize()
		{
			try
			{
				// This overrides the generic element type that the base constructor set.
				ObjRnfType = eRBCR_OBJ.RBCR_REINFORCED_ELEM_TABLE_STEEL;
				return true;
			}
			catch { return false; }
		}
	}
}
