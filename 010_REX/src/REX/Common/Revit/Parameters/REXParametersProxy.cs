namespace REX.Common.Revit.Parameters
{
	/// <summary>
	/// Provides access to the proxy class.
	/// </summary>
	public class REXParametersProxy
	{
		/// <summary>
		/// Stores the wrapped parameter set class instance.
		/// </summary>
		private REXParameters m_paramInstance = null;
		/// <summary>
		/// Provides the singleton instance.
		/// </summary>
		public REXParameters Parameters
		{
			get
			{
				// The instance is created on first use, not locked; the proxy holds one instance
				// for its own lifetime.
				if(m_paramInstance == null)
				{
					m_paramInstance = new REXParameters();
				}
				return m_paramInstance;
			}
		}
	}
}
