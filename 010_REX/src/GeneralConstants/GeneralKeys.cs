/*
 * Holds a single string constant, CategoryName, in a static class.
 */
namespace GeneralConstants
{
	internal static class GeneralKeys
	{

		#region Constants 

        internal const string CategoryName = "RBCR_GENERAL";

		#endregion

		#region Constructors 

		static GeneralKeys()
		{
		}

		#endregion
	}
}
