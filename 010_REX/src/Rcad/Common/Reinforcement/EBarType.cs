namespace Rcad.Common.Reinforcement
{
	/// <summary>
	/// Typ výztuže
	/// </summary>
	public enum EBarType
	{
		/// <summary>
		/// tažené kotvené, stabilizační a jiné pruty
		/// </summary>
		Bar = 1,

		/// <summary>
		/// stupně a spony
		/// </summary>
		Stirrup = 2,

        /// <summary>
        /// speciální pruty, trny, anuloidy a pod
        /// </summary>
		Special = 3,

        /// <summary>
        /// ostatní např. sítě atd.
        /// </summary>
		Other = 4

	}
}
