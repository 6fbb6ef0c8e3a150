/*
 * Holds the distinct bar records that FindOrAddBarEntry matches or appends.
 */
namespace RebarData
{
	//鉄筋曲げDB用構造体
	internal struct BarLayout
	{
		/// <summary>
		/// Set to the Segments length after each append.
		/// </summary>
		public int Index; //登録番号
		public ParameterValues.ParameterRecord[] Segments;
	}
}
