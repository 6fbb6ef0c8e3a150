using System;
using System.Collections.Generic;

using Autodesk.Revit.ApplicationServices;
using Autodesk.REX.Common;

using REX.Common;

namespace REX.Common
{
	/// <summary>
	/// Holds the connectors for the linked applications under fixed keys and passes each lifecycle
	/// call to all of them.
	/// </summary>
	public class REXAccess : IREXExtensionAccess, IREXExtensionAccess2, IREXExtensionAccess3
	{
		public enum REXAccessEvent { LoadRegionalSettings, SaveRegionalSettings, LoadJournalingData, SaveJournalingData };

		private REXApplication m_dApplication = null;

		private Dictionary<string, IREXExtensionAccess> m_Data = new Dictionary<string, IREXExtensionAccess>();

		public REXAccess(REXApplication App)
		{
			m_dApplication = App;

			// The keys are the names that Access looks up; Dictionary.Add throws on a duplicate
			// key.
			m_Data.Add("Revit", new REXRevitAccess( m_dApplication ));
			m_Data.Add("ESOP", new REXESOPAccess( m_dApplication ));
			m_Data.Add("SOLRADEX", new REXASDAccess( m_dApplication ));
			m_Data.Add("Robot", new REXRobotAccess( m_dApplication ));
		}

		public bool Event(REXAccessEvent Ev)
		{
			bool Result = true;
			// Only connectors that implement IREXExtensionAccess2 get the event; the others are
			// skipped without changing the result.
			foreach (string i in m_Data.Keys)
			{
				IREXExtensionAccess2 i2 = m_Data[i] as IREXExtensionAccess2;
				if (i2 != null)
					Result &= i2.Event(Ev);
			}
			return Result;
		}

		/// <summary>
		/// Allows the custom initializations of the REK engine, where the REKExtension
		/// is being composed.
		/// </summary>
		public void Initialize()
		{
			foreach (string i in m_Data.Keys)
				m_Data[i].Initialize();
		}

		/// <summary>
		/// Allows the creation of the REK, when its sub-extensions are being arranged.
		/// If Create methods of the sub-extensions are not allowed to be run or 
		/// method returns with an error the REK cannot be fully created.
		/// </summary>
		/// <returns>Logical value displaying, if all sub-extensions were created.</returns>
		public bool Create()
		{
			bool Result = true;

			foreach (string i in m_Data.Keys)
				Result &= m_Data[i].Create();

			return Result;
		}

		/// <summary>
		/// Allows the custom arrangements to be run, when all subsidiary extensions are
		/// being built (their intermediate stage).
		/// </summary>
		public void Update()
		{
			foreach (string i in m_Data.Keys)
				m_Data[i].Update();
		}

		/// <summary>
		/// Allows the destruction of the REK subordinate extensions.
		/// </summary>
		/// <returns>Logical value displaying whether all subordinate extensions could
		/// be removed.</returns>
		public bool Destroy()
		{
			bool Result = true;

			foreach (string i in m_Data.Keys)
				Result &= m_Data[i].Destroy();

			return Result;
		}

		/// <summary>
		/// Allows to do any actions before the extension can be fully removed.
		/// </summary>
		public void Detach()
		{
			foreach (string i in m_Data.Keys)
			{
				// Only connectors that implement IREXExtensionAccess3 can be detached.
				IREXExtensionAccess3 i3 = m_Data[i] as IREXExtensionAccess3;
				if (i3 != null)
					i3.Detach();
			}
		}

		/// <summary>
		/// To provide an access to the custom sub-extension instance.
		/// </summary>
		/// <param name="Interface">String relating to the sub-extension instance
		/// required.</param>
		/// <returns>An instance relating to the string provided.</returns>
		public IREXExtensionAccess Access(string Interface)
		{
			// An unknown key returns null, not an exception.
			if (m_Data.ContainsKey(Interface))
				return m_Data[Interface];

			return null;
		}

		public Dictionary<string, IREXExtensionAccess> Interfaces { get { return m_Data; } }
	}
}
