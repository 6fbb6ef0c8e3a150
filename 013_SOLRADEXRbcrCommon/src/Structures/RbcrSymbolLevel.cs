using System;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Root;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// LevelSymbol is used to record the information of the Level from the UI of the Autocad drawing, and synthetic it to the calculation of the reinforcement, which can be used to search the position of the level in the drawings.
	/// </summary>
	public class RbcrSymbolLevel : RbcrAcadEntity
	{

		#region private members

		private RbcrPointArray Pts;
		private double Value;

		#endregion

		#region public member

		/// <summary>
		/// RbcrSymbolLevel is used to record the information of the Level from the UI of the Autocad drawing, and synthetic it to the calculation of the reinforcement, which can be used to search the position of the level in the drawings.
		/// <para>The RbcrSymbolLevel includes one kind symbol: Level mark. </para>
		/// </summary>
		/// <param name="pts"> The cordinates of a level mark</param>
		/// <param name="lvl"> The information of a level mark</param>
		public RbcrSymbolLevel(RbcrPointArray pts, double lvl)
		{
			if (!RbcrSymbolLevel_Initialize(pts, lvl))
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

		#endregion

		#region private methods

		/// <summary>
		/// It is used to initialize the LevelSymbol when it is created for the first time.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <returns></returns>
		private bool RbcrSymbolLevel_Initialize(RbcrPointArray a, double b)
		{
			// Only null is rejected. An empty point array passes here, but Draw then returns
			// false.
			if (null == a)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The points are copied, so the caller's array can change without moving the level
				// mark.
				Pts = new RbcrPointArray(a);
				Value = b;
				ObjType = eRBCT_OBJ.RBCT_MLINE_COTE;
				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		#endregion

		#region public methods

		/// <summary>
		/// Draw a RbcrSymbolLevel on the Autocad drawing.
		/// </summary>
		/// <returns></returns>
		public override bool Draw()
		{
			IRbctDotDbEditor drewEntityInDb = null;
			try
			{
				// Fails without setting an error code, unlike the other draw guards.
				if (Pts.Count < 1)
				{
					return false;
				}
				if (!CreateNewInRbctEd(out drewEntityInDb, out ObjId))
				{
					return false;
				}


				IRbctDotData data = drewEntityInDb.GetData();
				bool ret = DrawSetCoteData(data, Pts, Value);
				// The entity is refreshed before it is closed, so the new cote data is applied
				// while the editor is still open.
				ret &= drewEntityInDb.Refresh();
				drewEntityInDb.Close();
				ret &= Finalize();
				return ret;

			}
			catch (Exception e)
			{
				if (null != drewEntityInDb)
				{
					drewEntityInDb.Close();
				}
				// The editor is closed before rethrowing, so the entity is not left open.
				throw new RbcrException(MethodBase.GetCurrentMethod(), e, ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// The method is used to Set Boundary fot the LevelSymbol.
		/// </summary>
		/// <param name="data"></param>
		/// <param name="points"></param>
		/// <param name="value"></param>
		/// <returns></returns>
		private bool DrawSetCoteData(IRbctDotData data, RbcrPointArray points, double value)
		{
			if (null == data || null == points)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool ret = true;
				IRbctDotAttribute att = null;
				// Creates one single-cote attribute per point before they are filled. For example,
				// three points give indices 0 to 2.
				data.SetAttributeNumber("RBCT_ATT_SINGLE_COTE", points.Count);
				for (int i = 0; i < points.Count; i++)
				{
					att = data.GetAttribute("RBCT_ATT_SINGLE_COTE", i);
					ret &= att.SetPoint3dValue(eRBCT_PAR.RBCT_PAR_LEADER_PT, points[i].asDotPoint3d());
					// Only the first point carries the level value and is marked as the main cote.
					// The other points are leader points only.
					if (i == 0)
					{
						ret &= att.SetDoubleValue("RBCT_PAR_COTE_LEVEL", value);
						ret &= att.SetLongValue("RBCT_PAR_COTE_ISMAIN", 1);
					}
					att = data.GetAttribute("RBCT_ATT_COTE_IGNORE_MOVE", -1);
					ret &= att.SetLongValue(eRBCT_PAR.RBCT_PAR_COTE_PERFMOVE, 1);
				}
				return ret;
			}
			catch
			{
				return false;
			}

		}
		#endregion

	}
}
