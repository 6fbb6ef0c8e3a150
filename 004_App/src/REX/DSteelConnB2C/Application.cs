using Autodesk.REX.Common;
using REX.Common;

namespace REX.DSteelConnB2C
{
	/// <summary>
	/// The module's start object: hands the engine the beam-to-column shear connection extension and its texts.
	/// </summary>
	public class Application : REXApplication
	{
		private readonly App.Extensions.SteelConnectionExtension m_Extension;

		public Application()
		{
			this.m_Extension = new App.Extensions.SteelConnectionExtension(this);
		}

		public override REXExtension GetExtension()
		{
			return this.m_Extension;
		}

		public override string GetText(string Name)
		{
			return this.m_Extension.OnGetText(Name);
		}

		/// <summary>Every version the engine asks for is the module assembly's version.</summary>
		public override string GetVersion(REXVersionType Version)
		{
			return this.GetType().Assembly.GetName().Version.ToString();
		}
	}
}
