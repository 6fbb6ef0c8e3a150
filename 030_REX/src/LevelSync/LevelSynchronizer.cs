/*
 * Mirrors a list of reference levels onto the storeys and horizontal planes of a formwork model,
 * and reads them back as reference levels. The constructor takes the storey, plane and building
 * services from the formwork service. The query methods resolve a level to its plane and then find
 * which storeys hold that plane. SynchronizeLevels sorts levels by elevation, turns the gaps
 * between them into storey heights and records each level's unique id. GetReferenceLevels rebuilds
 * named levels from every plane with a readable absolute offset, converting elevations with the
 * shared unit converter.
 */
using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Formwork.Enums;
using Autodesk.SOLRADEX.Root;
using REX.ModelSynch;
using REX.ModelSynch.SolradexFrm.Main;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;

namespace LevelSync
{
	internal class LevelSynchronizer
	{
		#region Instance Data

		/// <summary>
		/// Collects exceptions and read failures instead of aborting the calling operation.
		/// </summary>
		private readonly SolradexErrorStatus errorStatus;
		private readonly IRbctDotRcad   solradex;

		/// <summary>
		/// Turns a model element id (a storey's top or bottom plane) into the unique id stored on a
		/// RefLevel.
		/// </summary>
		private readonly Identity.Mapping.UniqueIdMapper idMapper;

		/// <summary>
		/// Converts in both directions: FromInternal turns RefLevel elevations into model values,
		/// and ToInternal converts back.
		/// </summary>
		private readonly UnitConverter          unitConverter;
		/// <summary>
		/// Resolves a RefLevel to the model plane id used by all storey lookups.
		/// </summary>
		private readonly LevelPlanes.LevelPlaneResolver levelPlaneResolver;

		public readonly IRbcxDotStoreyService StoreyService;
		public readonly IRbcxDotPlaneService  PlaneService;
		private readonly IRbcxDotBuildingService buildingService;
		#endregion


		#region Construction

		internal LevelSynchronizer(SolradexErrorStatus A_ES, IRbctDotRcad A_Solradex, Identity.Mapping.UniqueIdMapper A_IdU, UnitConverter A_UU, LevelPlanes.LevelPlaneResolver A_LU)
		{
			errorStatus = A_ES;
			solradex     = A_Solradex;
			idMapper     = A_IdU;
			unitConverter    = A_UU;
			levelPlaneResolver     = A_LU;

			StoreyService   = solradex.GetFormworkService().GetStoreyService();
			PlaneService      = solradex.GetFormworkService().GetPlaneService();
			buildingService = solradex.GetFormworkService().GetBuildingService();
		}

		#endregion

		#region Query Data
		
		/// <summary>
		/// Scans storeys in service order and returns the first two that contain the plane,
		/// stopping at the second. Zero means "none", so a storey whose id is 0 counts as absent.
		/// The result is false only when no storey holds the plane.
		/// </summary>
		private bool FindStoreysContainingPlane(int planeId, out int firstStorey, out int secondStorey)
		{
			firstStorey = 0; secondStorey = 0;
			
			List<int> storeys = StoreyService.GetStoreys();
			
			foreach (var storey in storeys)
			{
				var planes = StoreyService.GetStoreyPlanes(storey);
			
				if (planes.Contains(planeId))
				{
					if (firstStorey == 0)
					{
						firstStorey = storey;
					}
					else
					{
						secondStorey = storey;
						return true;
					}
				}
			}
			if (firstStorey == 0 && secondStorey == 0)
				return false;
				
			return true;
		}

		/// <summary>
		/// Plane id 0 from the resolver simply yields no storey. With preferFirst false, the second
		/// storey is used when one exists; otherwise the first is used. storeyId stays 0 when
		/// nothing matched.
		/// </summary>
		internal bool TryGetStoreysForLevel(RefLevel level, bool preferFirst, out int planeId, out int storeyId)
		{
			planeId = levelPlaneResolver.FindPlaneId(level);
			
			int first,second;
			
			bool found = FindStoreysContainingPlane(planeId, out first, out second);
			
			if (!preferFirst)
			{
				if (second != 0)
					storeyId = second;
				else
					storeyId = first;
			}
			else
				storeyId = first;
			
			return found;
		}

		/// <summary>
		/// offset is never computed here; it is always 0.0 on return.
		/// </summary>
		internal bool TryGetStoreysForDataLevel(DataLevel level, bool preferFirst, out int planeId, out double offset, out int storeyId)
		{
			planeId = 0;
			offset = 0.0;
			storeyId = 0;
			
			if (level == null)
				return false;
			if (level.LevelRef == null)
				return false;

			return TryGetStoreysForLevel(level.LevelRef, preferFirst, out planeId, out storeyId);
		}

		/// <summary>
		/// Both planes must lie in at least one storey, or nothing is returned.
		/// </summary>
		internal bool TryGetLevelRelation(RefLevel bottomRefLvl, RefLevel topRefLvl, out int bottomStoreyId, out double bottomOffs, out int topStoreyId, out double topOffs, out int bldGroupId)
		{
			bottomStoreyId = 0;
			bottomOffs = 0.0;

			topStoreyId = 0;
			topOffs = 0.0;

			bldGroupId = 0;

			double op0 = 0.0;

			bool bOk = true;
			
			int bottomId  = levelPlaneResolver.FindPlaneId(bottomRefLvl);
			int t1, b1;
			bOk &= FindStoreysContainingPlane(bottomId, out t1, out b1);
				
			int topId = levelPlaneResolver.FindPlaneId(topRefLvl);
			int t2, b2;
			bOk &= FindStoreysContainingPlane(topId, out t2, out b2);

			if (!bOk)
			{
				return false;
			}

			// A nonzero storey shared by both planes' storey pairs means both levels bound the
			// same storey. The bottom and top ids are then the two plane ids, with zero offsets.
			if (t1 == t2 && t1 != 0 ||
				t1 == b2 && t1 != 0 ||
				b1 == t2 && b1 != 0 ||
				b1 == b2 && b1 != 0)
			{
				int ll = 0;

				if (t1 == t2 && t1 != 0)
					ll = t1;
				else if (t1 == b2 && t1 != 0)
					ll = t1;
				else if (b1 == t2 && b1 != 0)
					ll = b1;
				else if (b1 == b2  && b1 != 0)
					ll = b1;

				bottomStoreyId = bottomId;
				topStoreyId    = topId;
				bottomOffs = 0.0;
				topOffs = 0.0;
				bldGroupId = ll;
				
				
				return true;
			}
			else
			{
				// With no shared storey, the bottom plane's second storey is used if present, else
				// its first. Its top plane becomes the reference for the top offset.
				int w = t1;
				int t = 0;

				if (b1 != 0)
				{
					w = b1;
					
					int bt = 0;
					StoreyService.GetTopAndBottomStoreyPlanes(w, ref t, ref bt);
				}
				else
				{
					int bt = 0;
					StoreyService.GetTopAndBottomStoreyPlanes(w, ref t, ref bt);
				}
	
				double topOffRef = topRefLvl.m_elevation;

				bool bPln = levelPlaneResolver.PlaneService.GetHorizontalPlaneAbsoluteOffset(t, ref op0);


				bottomStoreyId = bottomId;
				topStoreyId    = t;
				bottomOffs = 0.0;
				// Example: a top level converting to 12.0 over a plane whose absolute offset is
				// 9.0 gives topOffs 3.0.
				topOffs = unitConverter.FromInternal(topOffRef) - op0;
				bldGroupId = w;

				return true;
			}
		}
	 
		#endregion

		#region Action Data
		
		/// <summary>
		/// Returns false when any elevation is duplicated, any storey height or add call fails, or
		/// any level throws. The failures are still processed, so the return value is a summary.
		/// </summary>
		public bool SynchronizeLevels(ref List<RefLevel> levels)
		{
			bool o = true;
			// The SortedList drops levels with exactly equal elevations and iterates the rest in
			// ascending order.
			var t2RefLevels = new SortedList<double, RefLevel>();

			foreach (var refLvl in levels)
			{
				var rl = refLvl;

				if (t2RefLevels.ContainsKey(rl.m_elevation))
				{
					o = false;

				}
				else
				{
					t2RefLevels.Add(rl.m_elevation, rl);
				}
	
			}


			// Storeys are fetched once, so storeys added below are not part of this list.
			var storeys = StoreyService.GetStoreys();
			var lvls    = t2RefLevels.Values;

			int i = 0;
			double prevLevel = 0.0;

			foreach (var level in lvls)
			{
				var refLvl = level;
				

				try
				{
					// The lowest level sets the building offset and maps to the first storey's
					// bottom plane; it sets no height.
					if (i == 0)
					{
						buildingService.SetBuildingOffset(unitConverter.FromInternal(refLvl.m_elevation));
						
						var idSt = storeys[0];
						
						int idTop = 0, idBot = 0;
						StoreyService.GetTopAndBottomStoreyPlanes(idSt, ref idTop, ref idBot);

						refLvl.UnId = idMapper.GetUniqueIdForElement(idBot);
					}
					else
					{

						if (i == 1)
						{
							var idSt = storeys[0];

							// Each later level sets a storey height to its gap above the previous
							// level, then maps to that storey's top plane.
							o &= StoreyService.SetStoreyHeight(idSt, unitConverter.FromInternal(refLvl.m_elevation - prevLevel));

							int idTop = 0, idBot = 0;
							StoreyService.GetTopAndBottomStoreyPlanes(idSt, ref idTop, ref idBot);

							refLvl.UnId = idMapper.GetUniqueIdForElement(idTop);
						}
						else
						{
							// Level index i uses existing storey i-1 while one exists; beyond
							// that, a new storey is added. Example: elevations 0, 3 and 6 with one
							// storey set the offset to 0, set storey 1 to height 3, then add a
							// storey of height 3.
							if (storeys.Count < i)
							{
								var idSt = StoreyService.AddStorey(unitConverter.FromInternal(refLvl.m_elevation - prevLevel));

								if (idSt == 0)
									o = false;

								

								int idTop = 0, idBot = 0;
								StoreyService.GetTopAndBottomStoreyPlanes(idSt, ref idTop, ref idBot);
								
								refLvl.UnId = idMapper.GetUniqueIdForElement(idTop);
							}
							else
							{
								var idSt =  storeys[i-1];

								o &= StoreyService.SetStoreyHeight(idSt, unitConverter.FromInternal(refLvl.m_elevation - prevLevel));

								int idTop = 0, idBot = 0;
								StoreyService.GetTopAndBottomStoreyPlanes(idSt, ref idTop, ref idBot);

								refLvl.UnId = idMapper.GetUniqueIdForElement(idTop);
							}
						}
					}

					// The previous elevation advances even when no id is found, so the next gap is
					// measured from this level.
					prevLevel = refLvl.m_elevation;
				
					if (refLvl.UnId.IsNull())
					{
						refLvl.CreationFailed = true;
						continue;
					}
				}
				catch (Exception e)
				{
					// A throwing level is marked failed, but the index still advances.
					errorStatus.AddError(e);
					refLvl.CreationFailed = true;
					o = false;
				}

				i++;
			}
	

			return o;
		}
		
		/// <summary>
		/// Points the shared editor at the object, reads its parent level id and closes the editor
		/// again. It returns 0 and logs an error when the value cannot be read.
		/// </summary>
		public int GetParentLevelId(IRbcxDotIDataEditor editor, int id)
		{
			int h = 0;
			
			IRbcxDotIDataEditor m = editor;

			m.SetId(id);
            m.Open(false);
        
			IRbcxDotData x = m.GetData();
			bool y = true;
			
			y &= x.GetObjectIdValue(eRBCX_ATT.ATN_RASDLEVEL_PARENT, 
				eRBCX_PAR.PAN_RASDLEVEL_ID, ref h);

			if (!y)
                errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlyGet);

            m.Close();
			
			return h;
		}

		internal void SetActiveStorey(int storeyId)
		{
			StoreyService.SetActiveStorey(storeyId);
		}

		/// <summary>
		/// Builds a map from plane ids to storey names first, then names the planes from it.
		/// </summary>
		internal List<RefLevel> GetReferenceLevels()
		{
			var result = new List<RefLevel>();
			
			var dSls = new Dictionary<int, string>();
			
			var idGnd = StoreyService.GetGroundStorey();

			List<int> sts = StoreyService.GetStoreys();

			bool b = true;

			int top = 0, bot = 0;

			// Storeys before the ground storey, in service order, are named by their bottom plane.
			// From the ground storey on, they are named by their top plane. Dictionary.Add throws
			// if two storeys yield the same plane id.
			foreach (var st in sts)
			{
				if (st == idGnd)
					b = false;
						
				StoreyService.GetTopAndBottomStoreyPlanes(st, ref top, ref bot);
				
				var sl = top;
				if (b)
					sl = bot;

				var name = StoreyService.GetStoreyName(st);
				if (sl != 0 && name != null)
					dSls.Add(sl, name);
			}
			
			// The ground storey's bottom plane is labelled "Ref".
			StoreyService.GetTopAndBottomStoreyPlanes(idGnd, ref top, ref bot);
				
			var nSl = "Ref";
			if (bot != 0 && nSl != null)
				dSls.Add(bot, nSl);


			bool getPlanesBool = false;


			var pl = PlaneService.GetPlanes(getPlanesBool);


			foreach (var plane in pl)
			{
				var id = plane;
				var LvlRef = "";
				
				Autodesk.SOLRADEX.Formwork.Enums.Plane.Type type = default(Autodesk.SOLRADEX.Formwork.Enums.Plane.Type);

				var pe = PlaneService.GetPlaneEditor();
				
					pe.Open(id, false);
					
					var pd = pe.GetData();

					IRbcxDotAttribute attr = null;
					
					bool bOk = true;
					
					string rlName      = ""; 
					string storeyName = "";
				
					attr = pd.GetAttribute(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.ATN_RASDLEVEL_NAME);
					bOk &= attr.GetStringValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.PAN_RASDLEVEL_NAME, ref rlName, -1);
				
					attr = pd.GetAttribute(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.ATN_PLNASDLEVEL_PARENT);
					bOk &= attr.GetStringValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.PAN_RASDLEVEL_NAME, ref storeyName, -1);
				
					attr = pd.GetAttribute(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.ATN_RASDLEVEL_TYPE);
					var ctmp = (int) type;
					bOk &= attr.GetLongValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.PAN_RASDLEVEL_VALUE, ref ctmp, -1);
					type = (Autodesk.SOLRADEX.Formwork.Enums.Plane.Type) ctmp;

					pe.Close();

					LvlRef = rlName;
					
					double op = 0.0;

					// Planes without an absolute offset are left out of the result.
					bool ok = PlaneService.GetHorizontalPlaneAbsoluteOffset(id, ref op);

					if (!ok)
					{
						continue;
					}

					// A non-empty storey name from the map overrides the plane's own level name.
					var nr = "";
					if (dSls.TryGetValue(id, out nr))
					{
						if (nr.Length > 0)
							LvlRef = nr;
					}

					// Text from the first '(' on is cut, e.g. "Level 2 (Slab)" becomes "Level 2".
					// A name starting with '(' is kept whole because its prefix is empty.
					int j = LvlRef.IndexOf('(');
					
					if (j != -1)
					{
						var lVal = LvlRef.Substring(0, j).Trim();
						if (lVal.Length > 0) LvlRef = lVal;
					}
					
					var rlLine = new RefLevel();

					var uService = solradex.GetSolradexUtilService();
					var handStr  = uService.GetObjectHandle(id);

					// The level's unique id is built from the plane's object handle, not from
					// idMapper.
					rlLine.UnId = new SolradexUniqueId(handStr);

					rlLine.LevelName        = LvlRef;
					rlLine.m_elevation = unitConverter.ToInternal(op);

					result.Add(rlLine);
			}

			return result;
		}

		#endregion
	}
}
