namespace Rcad.Common.Reinforcement
{
	/// <summary>
	/// enum typu stupně sponky
	/// </summary>
	public enum EStirrupType
	{

		/// <summary>
		/// obdélník
		/// </summary>
		Rectangular = 1,

		/// <summary>
		/// kruh
		/// </summary>
		Round = 2,

		/// <summary>
		/// The numbering starts at one, so zero is not a named stirrup type.
		/// </summary>
		FreeShape = 3,

		/// <summary>
		/// točená, spirála
		/// </summary>
		Spring = 4
	}

}
