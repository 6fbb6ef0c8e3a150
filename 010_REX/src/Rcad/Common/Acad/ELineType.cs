namespace Rcad.Common.Acad
{
	/// <summary>
	/// typ čáry
	/// </summary>
	public enum ELineType
	{
		/// <summary>
		/// plná čára
		/// </summary>
		CONTINUOUS,
		
		/// <summary>
		/// přeškrtnutá čára
		/// </summary>
		ACAD_ISO10W100,
		
		/// <summary>
		/// přerušovaná čára
		/// </summary>
		ACAD_ISO03W100,
		
		/// <summary>
		/// dle vrstvy
		/// </summary>
		ByLayer
	}
}
