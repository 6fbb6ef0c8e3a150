/*
 * Valid marks that a settings file set Supported, which defaults true.
 */
namespace REX.Shared.Common
{
	public class REXExtensionSettingsUserInterface
	{
		public bool Valid = false;
		public bool Supported = true;
	}
}
