using System;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// It is used to simply record the data of the reinforcement calculation of a beam.
	/// </summary>
	public class RbcrRnfTableDataBeam : RbcrRnfTableData
	{
		/// <summary>
		/// Section Height.
		/// </summary>
		public double SectionHeight = -1.0;
		/// <summary>
		/// Section Width.
		/// </summary>
		public double SectionWidth = -1.0;
		/// <summary>
		/// Element's Name.
		/// </summary>
		public string Name;
		/// <summary>
		/// How many Quantity had been reinforced.
		/// </summary>
		public int Quantity;
		/// <summary>
		/// Bar's Id.
		/// </summary>
		public int[] BarId;
		/// <summary>
		/// The Bar's Type is using for the check box.
		/// <para> if BarType of [0,1,2,3,4,5,6,7] value is 0 , the checkbox status is unchecked. </para>
		/// <para> if BarType of [0,1,2,3,4,5,6,7] value is 1 , the checkbox status is unchanged. </para>
		/// <para> if BarType of [0,1,2,3,4,5,6,7] value is 2 , the checkbox status is checked. </para>
		/// <para> if BarType of [0,1,2,3,4,5,6,7] value is 3 , the checkbox status is ThreeState.</para>
		/// </summary>
		public int[] BarType;
		/// <summary>
		/// the boolean is true when the bar need continuous.
		/// </summary>
		public bool[] BarContinuous;
		/// <summary>
		/// Stir Id.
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
		/// Stir Spacing.
		/// </summary>
		public double[] StirSpacing;
		/// <summary>
		/// How many StirSpacing has been stirred.
		/// </summary>
		public int[] SpacingNum;
		/// <summary>
		/// Remarks.
		/// </summary>
		public string Remarks;
	}
}
