namespace Rcad.Common.Reinforcement
{
	/// <summary>
	/// směr popisu žebírek
	/// </summary>
	public enum EDescDirection
	{
		/// <summary>
		/// vodorovný popis
		/// </summary>
		HORIZONTAL,

		/// <summary>
		/// svislý popis
		/// </summary>
		VERTICAL,

		/// <summary>
		/// kolmý popis
		/// </summary>
		PERPENDICULAR
	}
}
