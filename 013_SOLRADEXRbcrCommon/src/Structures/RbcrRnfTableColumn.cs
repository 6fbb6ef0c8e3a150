using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// Column reinforcement table. It belong to Concrete Reinforcement's family with RbcrRnfTable, RbcrRnfTableBeam and RbcrRnfTableWall.
	/// </summary>
	public class RbcrRnfTableColumn : RbcrRnfTableElement
	{
		/// <summary>
		/// It is the Column reinforcement table's constructor.
		/// </summary>
		/// <param name="pt">It passes the insert point of the Column reinforcement table's.</param>
		/// <param name="ids">It passes the Ids of the Column that is needed to summarize in Column reinforcement table's.</param>
		public RbcrRnfTableColumn(RbcrPoint pt, int[] ids)
			: base(pt, ids)
		{
			// Runs after the base constructor, so the column type overwrites the element type that
			// the base set. Failure is reported through the error code already stored in
			// RbcrError.
			if (!RbcrRnfTableColumn_Initialize())
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

		/// <summary>
		/// It is used to initialize the Column reinforcement table.
		/// </summary>
		/// <returns></returns>
		private bool RbcrRnfTableColumn_Initialize()
		{
			try
			{
				// This is the only difference from RbcrRnfTableElement. The ids were already
				// copied by the base constructor.
				ObjRnfType = Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ.RBCR_REINFORCED_ELEM_TABLE_COLUMN;
				return true;
			}
			catch { return false; }
		}
	}
}
