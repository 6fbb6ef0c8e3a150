using System;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Root;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// AxisSymbol is used to record the information of the Axis from the UI of the Autocad drawing, and synthetic it to the calculation of the reinforcement, which can be used to search the position of the Axis in the drawings.
	/// </summary>
	public class RbcrSymbolAxis : RbcrAcadEntity
	{
		private RbcrPointArray Pts;
		private string Name;

		#region public access

		/// <summary>
		/// RbcrSymbolAxis is used to record the information of the Axis from the UI of the Autocad drawing, and synthetic it to the calculation of the reinforcement, which can be used to search the position of the Axis in the drawings.
		/// <para>The RbcrSymbolAxis includes one kind symbol: Axis. </para>
		/// </summary>
		/// <param name="pts">Axis Position</param>
		/// <param name="lbl">Axis name</param>
		public RbcrSymbolAxis(RbcrPointArray pts, string lbl)
		{
			if (!RbcrAxisSymbol_Initialize(pts, lbl))
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

		#endregion

		#region protected methods
		/// <summary>
		/// Draw a RbcrSymbolAxis on the Autocad drawing.
		/// </summary>
		/// <returns></returns>
		public override bool Draw()
		{
			IRbctDotDbEditor drewEntityInDb = null;
			try
			{
				// Pts always has at least two points after initialization. This guard stops
				// drawing if the array was changed afterwards.
				if (Pts.Count < 2 || Name.Length < 0)
				{
					RbcrError.Code = ERbcrErrorCode.CanNotDraw;
					return false;
				}
				// Once the entity is created, ObjId holds its database id. From here on, the
				// editor must be closed on every path.
				if (!CreateNewInRbctEd(out drewEntityInDb, out ObjId))
				{
					return false;
				}


				// The steps are independent: each result is ANDed into ret, so one failure does
				// not skip the others. Close and Finalize still run before returning.
				IRbctDotData data = drewEntityInDb.GetData();
				bool ret = DrawSetAttText(data, Name);
				// Only the first two points are written as the axis line.
				ret &= ED_SetPoints(data, eRBCT_ATT.RBCT_ATT_MLINE_PTS, Pts, 2);
				ret &= DrawSetMarkData(data, Pts);
				drewEntityInDb.Close();
				Finalize();
				return ret;

			}
			catch (Exception e)
			{
				// The editor is closed before rethrowing, so a failed draw does not leave the
				// entity open.
				if (null != drewEntityInDb)
				{
					drewEntityInDb.Close();
				}
				throw new RbcrException(MethodBase.GetCurrentMethod(), e, ERbcrErrorCode.CanNotDraw);
			}
		}

		#endregion

		#region private methods
		/// <summary>
		/// It is used to initialize the AxisSymbol when it is created for the first time.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <returns></returns>
		private bool RbcrAxisSymbol_Initialize(RbcrPointArray a, string b)
		{
			if (null == a || null == b)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			// An axis needs at least two points and a non-empty label; otherwise the constructor
			// throws with ParameterZero.
			if (a.Count < 2 || b.Length < 1)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}
			try
			{
				// The points are copied, so later edits to the caller's array do not move the
				// axis.
				Pts = new RbcrPointArray(a);
				Name = b;
				ObjType = eRBCT_OBJ.RBCT_MLINE_AXIS;
				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		/// <summary>
		/// The method is used to Set Boundary fot the AxisSymbol.
		/// </summary>
		/// <param name="data"></param>
		/// <param name="points"></param>
		/// <returns></returns>
		private bool DrawSetMarkData(IRbctDotData data, RbcrPointArray points)
		{
			if (null == data || null == points)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			if (points.Count < 2)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}
			try
			{
				bool ret = true;
				// Index 0 sets the start mark and index 1 sets the end mark. Points beyond the
				// second are ignored.
				for (int i = 0; i < 2; i++)
				{
					IRbctDotAttribute att = null;
					att = data.GetAttribute(i == 0 ? eRBCT_ATT.RBCT_ATT_MLINE_PT_START : eRBCT_ATT.RBCT_ATT_MLINE_PT_END, -1);
					ret &= att.SetPoint3dValue(eRBCT_PAR.RBCT_PAR_MARK_PT, points[i].asDotPoint3d());
				}
				return ret;
			}
			catch
			{
				return false;
			}

		}

		/// <summary>
		/// The method is used to Set Name fot the AxisSymbol.
		/// </summary>
		/// <param name="data"></param>
		/// <param name="name"></param>
		/// <returns></returns>
		private bool DrawSetAttText(IRbctDotData data, string name)
		{
			if (null == data || null == name)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			if (name.Length < 1)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}
			try
			{
				bool numret = true;
				bool letret = true;
				bool ret = true;
				IRbctDotAttribute att = data.GetAttribute(eRBCT_ATT.RBCT_ATT_DESC_UTP, -1);
				IRbctDotData desctext = att.GetDataPointerValue(eRBCT_PAR.RBCT_PAR_LABEL_DATA, -1);
				att = desctext.GetAttribute("RBCT_ATT_DESC_TEXT", -1);
				// A label counts as numeric only if long.Parse accepts the whole string. For
				// example, "12" is numeric, while "1A" or a value beyond the long range is not.
				try
				{
					long.Parse(name);
				}
				catch
				{
					numret = false;
				}
				if (numret == true)
				{
					// Numeric labels get alignment 0.
					ret &= att.SetLongValue(eRBCT_PAR.RBCT_PAR_TEXT_ALIGNMENT, 0);
				}
				else
				{
					// Stops at the first non-letter. "AB" keeps letret true and gets alignment 1;
					// "A1" or "A-" gets alignment 6.
					for (int i = 0; i < name.Length && letret != false; letret = char.IsLetter(name[i++])) ;
					ret &= att.SetLongValue(eRBCT_PAR.RBCT_PAR_TEXT_ALIGNMENT, letret ? 1 : 6);
				}
				// The label text is stored in the description string attribute, whatever alignment
				// was chosen.
				att = data.GetAttribute(eRBCT_ATT.RBCT_ATT_DESC_STRING, -1);
				ret &= att.SetStringValue("RBCT_PAR_NUMBER", name);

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
