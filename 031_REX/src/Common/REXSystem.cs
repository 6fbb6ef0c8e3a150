using Autodesk.REX.Common;

namespace REX.Common
{
	public class REXSystem
	{
		public enum DataOperationType
		{
			Data = 0,
			Results,
			All
		}
	}
}
