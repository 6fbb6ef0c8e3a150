using System;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// It is used to simply record the data of the reinforcement calculation of a column.
	/// </summary>
	public class RbcrRnfTableDataColumn : RbcrRnfTableData
	{
		/// <summary>
		/// The layer name at the bottom of the column.
		/// </summary>
		public string LayerNameBottom = "";
		/// <summary>
		/// The layer name at the top of the column.
		/// </summary>
		public string LayerNameTop = "";
		/// <summary>
		/// The height of the column's section.
		/// </summary>
		public double SectionHeight = -1.0;
		/// <summary>
		/// The width of the column's section.
		/// </summary>
		public double SectionWidth = -1.0;
		/// <summary>
		/// The diameter of the column's section.
		/// </summary>
		public double SectionDiameter = -1.0;
		/// <summary>
		/// The height of the column.
		/// </summary>
		public double ColumnHeight = -1.0;
		/// <summary>
		/// The name of the column.
		/// </summary>
		public string Name;
		/// <summary>
		/// How many the column has been reinforced.
		/// </summary>
		public int Quantity;
		/// <summary>
		/// The bottom level of the column.
		/// </summary>
		public double LevelBottom;
		/// <summary>
		/// The bottom OffsetLevel of the column.
		/// </summary>
		public double LevelBottomOffset;
		/// <summary>
		/// The top level of the column.
		/// </summary>
		public double LevelTop;
		/// <summary>
		/// The top OffsetLevel of the column.
		/// </summary>
		public double LevelTopOffset;
		/// <summary>
		/// The column's Id that had been reinforced.
		/// </summary>
		public int[] BarId;
		/// <summary>
		/// the column's stir Id that had been reinforced.
		/// </summary>
		public int[] StirId;
		/// <summary>
		/// The Stir's Type is using for the check box.
		/// <para> if StirType of [0,1,2,3,4,5,6,7] value is 0 , the checkbox status is unchecked. </para>
		/// <para> if StirType of [0,1,2,3,4,5,6,7] value is 1 , the checkbox status is unchanged. </para>
		/// <para> if StirType of [0,1,2,3,4,5,6,7] value is 2 , the checkbox status is checked. </para>
		/// <para> if StirType of [0,1,2,3,4,5,6,7] value is 3 , the checkbox status is ThreeState.</para>
		/// </summary>
		public int[] StirType;
		/// <summary>
		/// the spacing of the stir.
		/// </summary>
		public double[] StirSpacing;
		/// <summary>
		/// how many stir's spacing had been stirred.
		/// </summary>
		public int[] SpacingNum;
	}
}
