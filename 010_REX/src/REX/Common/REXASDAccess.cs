/*
 * Connects an extension to a host CAD session over COM. REXASDAccess only passes the application
 * to its REXRCADAccess base. REXASDCOMAccess reads the host's language and unit preferences when
 * Initialize runs. REXASDDotAccess answers each access call with success and does nothing else.
 */
namespace REX.Common
{
	using System;
	using Autodesk.REX.Common;

	public class REXASDAccess : REXRCADAccess
	{
		public REXASDAccess(REXApplication App) : base(App) {}
	}

	public class REXASDCOMAccess : IREXExtensionAccess, IREXExtensionAccess2
	{
		/// <summary>
		/// The RCAD access this adapter reads its host object and context from.
		/// </summary>
		private REXRCADAccess RCADAccess;

		public REXASDCOMAccess(REXRCADAccess RCADAccess) { this.RCADAccess = RCADAccess; }
		public bool Event(REXAccess.REXAccessEvent Ev)
		{
			return true;
		}

		public void Initialize()
		{
			// An explicit cast, so a host object of another type throws InvalidCastException; a
			// null host passes the cast and the check below skips all the work.
			RBCTCOMSERVERLib.RbctRcad Rc = (RBCTCOMSERVERLib.RbctRcad)RCADAccess.ThisExtension.RCAD.RCad;
			if (Rc != null)
			{
				RBCTCOMSERVERLib.ERbctAppplication App = RBCTCOMSERVERLib.ERbctAppplication.ERBCT_APP_RCAD;
				RBCTCOMSERVERLib.IRbctPreferencesData data = Rc.GetPreferencesData(App);
				// The language is read from the RCad preferences before App is narrowed below, so
				// it never depends on which database kind is open.
				int value = data.GetLongValue("RBCT_INTERNATIONAL", "RBCT_LANG");
				RCADAccess.ThisContext.Control.Language = value;
				// The culture name is derived from the language just stored, so these two
				// assignments must stay in this order.
				RCADAccess.ThisContext.Control.CultureInfoName = Autodesk.Common.AResourcesControl.Manager.GetCultureInfoName(RCADAccess.ThisContext.Control.Language);

				// Each later check overrides the earlier ones, so if several report 1 the ROBOT
				// application wins.
				if (Rc.IsCurDbRbcr() == 1)	App = RBCTCOMSERVERLib.ERbctAppplication.ERBCT_APP_ESOP;
				if (Rc.IsCurDbRbcs() == 1)	App = RBCTCOMSERVERLib.ERbctAppplication.ERBCT_APP_CBS;
				if (Rc.IsCurDbRbcx() == 1)	App = RBCTCOMSERVERLib.ERbctAppplication.ERBCT_APP_ROBOT;

				// The unit mode comes from the narrowed App, and the engine's units are then set
				// to match the control's units.
				Boolean bImperial = (Rc.GetUnitUtil(App).IsImperialUnitModeOn() == 1) ? true : false;
				RCADAccess.ThisContext.Control.UnitsSystem = bImperial ? REXUnitsSystemType.Imperial : REXUnitsSystemType.Metric;
				RCADAccess.ThisContext.Engine.Units.UnitsSystem = RCADAccess.ThisContext.Control.UnitsSystem;
			}
		}

		public bool Create() { return true; }
		public void Update() {}
		public bool Destroy() { return true; }
	}
	public class REXASDDotAccess : IREXExtensionAccess, IREXExtensionAccess2
	{
		private REXRCADAccess RCADAccess;

		public REXASDDotAccess(REXRCADAccess RCADAccess) { this.RCADAccess = RCADAccess; }
		public bool Event(REXAccess.REXAccessEvent Ev)
		{
			return true;
		}
		public void Initialize()
		{
		}
		public bool Create() { return true; }
		public void Update() {}
		public bool Destroy() { return true; }
	}
}
