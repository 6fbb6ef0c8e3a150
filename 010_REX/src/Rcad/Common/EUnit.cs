namespace Rcad.Common
{
	/// <summary>
	/// jednotky
	/// </summary>
	public enum EUnit
	{
		/// <summary>
		/// nezadáno
		/// </summary>
		NOT_SET,

		/// <summary>
		/// milimetr
		/// </summary>
		MM,

		/// <summary>
		/// centimetr
		/// </summary>
		CM,

		/// <summary>
		/// decimetr
		/// </summary>
		DM,

		/// <summary>
		/// metr
		/// </summary>
		M,

		/// <summary>
		/// palec
		/// </summary>
		IN,

		/// <summary>
		/// stopa
		/// </summary>
		FT,

		/// <summary>
		/// plocha v metrech čtverečných
		/// </summary>
		M2,

		/// <summary>
		/// plocha v centimetrech čtverečných
		/// </summary>
		CM2,

		/// <summary>
		/// plocha v milimetrech čtverečných
		/// </summary>
		MM2,

		/// <summary>
		/// plocha v palcích čtverečných
		/// </summary>
		IN2,

		/// <summary>
		/// plocha ve stopách čtverečných
		/// </summary>
		FT2,

		/// <summary>
		/// hmotnost kilogram
		/// </summary>
		KG,

		/// <summary>
		/// hmotnost tuna
		/// </summary>
		T,

		/// <summary>
		/// hmotnost libra
		/// </summary>
		LB,

		/// <summary>
		/// hmotnost US tuna
		/// </summary>
		USTONS


	}
}
