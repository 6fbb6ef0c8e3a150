namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// It is used to simply record the data of the reinforcement calculation.
	/// </summary>
	public abstract class RbcrRnfTableData
	{
		/// <summary>
		/// Default constructor.
		/// </summary>
		protected RbcrRnfTableData()
		{}
	}
}
