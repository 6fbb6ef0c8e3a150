using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// Element of reinforcement table. It belong to Concrete Reinforcement's family with RbcrRnfTableColumn and RbcrRnfTableSteel.
	/// </summary>
	public class RbcrRnfTableElement : RbcrRnfTable
	{
		#region private members
		/// <summary>
		/// It represents set of element that need to summarize.
		/// </summary>
		protected int[] ObjIdCollection;
		#endregion

		#region constructors

		/// <summary>
		/// It is the Element reinforcement table's constructor.
		/// </summary>
		/// <param name="pt"></param>
		/// <param name="ids"></param>
		public RbcrRnfTableElement(RbcrPoint pt, int[] ids)
			: base(pt)
		{
			// A null id array fails here with ParameterNull. An empty array is accepted and gives
			// a table with no elements.
			if (!RbcrRnfTableElement_Initialize(ids))
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

		private bool RbcrRnfTableElement_Initialize(int[] a)
		{
			if (null == a)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				ObjRnfType = eRBCR_OBJ.RBCR_REINFORCED_ELEM_TABLE_ELEMENT;
				// The ids are copied into a new array, so later changes to the caller's array do
				// not change the set summarized by this table.
				ObjIdCollection = new int[a.Length];
				a.CopyTo(ObjIdCollection, 0);
				return true;
			}
			catch { return false; }
		}


		#endregion

		#region protected methods

		/// <summary>
		/// It is used to write the reinforcement table information into Autocad database( which can be used to show the table, or to analyse the reinforced objects’ information, such as consumption, reinforcing bar, or stirrup, etc.. ).
		/// </summary>
		/// <param name="data"></param>
		/// <returns></returns>
		protected override bool DrawSetTableData(IRbcrDotData data)
		{
			if (null == data)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// A new table writes its own ids. When an existing table is refreshed, an empty id
				// set is written instead.
				if (RefreshExisting == false)
					return ED_SetTableIdCollection(data, ObjIdCollection);
				return ED_SetTableIdCollection(data, new int[0]);
			}
			catch { return false; }
		}

		#endregion

	}
}
