/*
 * Extension data that marks itself as the Data kind when constructed.
 */
namespace REX.Common
{
	using System.Windows.Forms;

	public class REXData : REXExtensionData
	{
		public REXData(REXExtension Ext) : base(Ext) 
		{
			DataTypeVal = DataType.Data;
		}
	}
}
