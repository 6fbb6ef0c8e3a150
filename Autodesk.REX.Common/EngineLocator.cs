// Where a module finds the REX engine (Autodesk.REX.Common): the engine's version (service) name,
// which REXEnvironment is made with. It comes from the installation's configuration.
using System.Reflection;

namespace Autodesk.REX.Common
{
	public static partial class EngineLocator
	{
		/// <summary>The version name used when the configuration names none.</summary>
		public const string DefaultVersionName = "2011";

		/// <summary>
		/// The engine's version name from REXConfiguration.xml, or DefaultVersionName.
		/// </summary>
		public static string GetEngineVersionName()
		{
			REXConfiguration.Initialize(Assembly.GetExecutingAssembly());
			if (string.IsNullOrEmpty(REXConfiguration.Control.VersionName))
				return DefaultVersionName;
			return REXConfiguration.Control.VersionName;
		}

		/// <summary>The engine's name for a module of the gusset bracing family (007).</summary>
		public static string GetGussetBracingEngineName()
		{
			return GetEngineVersionName();
		}

		/// <summary>The engine's name for a module of the column connection family (012).</summary>
		public static string GetColumnConnectionEngineName()
		{
			return GetEngineVersionName();
		}

		/// <summary>The engine's name for a module of the tube truss family (027).</summary>
		public static string GetTubeTrussEngineName()
		{
			return GetEngineVersionName();
		}

		public static string GetEngine()
		{
			return GetEngineVersionName();
		}

		/// <summary>The engine's name for a module of the reinforcement family (022).</summary>
		public static string GetEngineName()
		{
			return GetEngineVersionName();
		}

		public static string GetProductId()
		{
			return GetEngineVersionName();
		}

		public static string GetBeamReinforcementEngineName()
		{
			return GetEngineVersionName();
		}
	}
}
