/*
 * Matches reference-model levels to formwork database objects by comparing unique ids built from
 * object handles, and adds a horizontal plane for a level.
 */
#region Namespaces

using System.Collections.Generic;

using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Root;
using REX.ModelSynch;
using REX.ModelSynch.Model;

#endregion

namespace LevelPlanes
{
	internal class LevelPlaneResolver
	{
		#region Fields

		private readonly IRbcxDotService iRbcx;
		private readonly UnitConverter iCoordTranslator;
		private readonly IRbctDotUtilService iUtilSrv;
		public readonly IRbcxDotPlaneService PlaneService;

		#endregion //

		#region Constructors

		public LevelPlaneResolver(IRbctDotRcad A_Solradex,
		                          UnitConverter A_UU)
		{
			this.iRbcx = A_Solradex.GetFormworkService();
			this.iCoordTranslator = A_UU;
			this.iUtilSrv = A_Solradex.GetSolradexUtilService();
			this.PlaneService = iRbcx.GetPlaneService();
		}

		#endregion //

		#region Level editor methods

		/// <summary>
		/// Every level is checked, so when several share an id the last match wins; returns null if
		/// none matches.
		/// </summary>
		public RefLevel FindLevel(List<RefLevel> levels, int SOLRADEX_Id)
		{
			RefLevel retLevel = null;
			string handle = this.iUtilSrv.GetObjectHandle(SOLRADEX_Id);
			SolradexUniqueId solradexUId = new SolradexUniqueId(handle);
			foreach (RefLevel LL in levels)
			{
				if (solradexUId.IsEqual(LL.UnId))
					retLevel = LL;
			}
			return retLevel;
		}

		public int FindPlaneId(RefLevel L)
		{
			bool includeDead = false;
			// Only live planes are searched; the first plane whose handle matches the level's id
			// is returned, or 0 if none does.
			List<int> planes = this.PlaneService.GetPlanes(includeDead);
			foreach (int planeId in planes)
			{
				string handle = this.iUtilSrv.GetObjectHandle(planeId);
				SolradexUniqueId solradexUId = new SolradexUniqueId(handle);
				if (solradexUId.IsEqual(L.UnId))
					return planeId;
			}
			return 0;
		}

		public int CreateHorizontalPlane(RefLevel L)
		{
			IRbcxDotStoreyService storeySrv = this.iRbcx.GetStoreyService();
			List<int> availStoreys = storeySrv.GetStoreys();
			if (availStoreys.Count == 0)
				return 0;
			// New planes go on the first storey reported; with no storeys nothing is created and 0
			// is returned.
			int structId = availStoreys[0];
			//
			string levelDesc = L.LevelName;
			double elev = this.iCoordTranslator.FromInternal(L.m_elevation);
			return this.PlaneService.AddHorizontalPlane(structId, levelDesc, elev);
		}
		
		#endregion //
	}
}
