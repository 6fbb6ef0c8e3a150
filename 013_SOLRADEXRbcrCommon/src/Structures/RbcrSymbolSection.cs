using System;
using System.Collections.Generic;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Root;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// SectionSymbol is used to record the information of the Section from the UI of the Autocad drawing, and synthetic it to the calculation of the reinforcement, which can be used to search the position of the section in the drawings.
	/// </summary>
	public class RbcrSymbolSection : RbcrAcadEntity
	{
		#region private members

		private RbcrPointArray Pts;
		private RbcrPoint InsertPt;
		private string SecName;

		private SOLRADEX.RbcrCommon.Drawing.SectionPolyline SectionMark;
		private SOLRADEX.RbcrCommon.Drawing.SectionMark SectionLabel;

		private List<RbcrEntity> Cpt;

		string markArea;
		string labelArea;

		#endregion

		#region public access
		/// <summary>
		/// The RbcrAreaSymbol will be drawn as the section symbol's Area property.(The property is the reference of the section symbol in database and the calculate of the reinforcement which belongs to the section.)
		/// </summary>
		public string MarkArea { get { return markArea; } set { markArea = value; } }

		/// <summary>
		/// The RbcrAreaSymbol will be drawn as the section symbol's Area property.(The property is the reference of the section symbol in database and the calculate of the reinforcement which belongs to the section.)
		/// </summary>
		public string LabelArea { get { return labelArea; } set { labelArea = value; } }

		/// <summary>
		/// The Area property is used to record correspond sections or areas, and calculate the reinforcement of the element.( Elements may link several sections or areas. )
		/// <para>The Area property is the reference of the areasymbol in database and the calculate of the reinforcement which belongs to the area.</para>
		/// </summary>
		new public string Area
		{
			get { return base.Area; }
			// Setting Area also resets both child areas, overwriting any value set earlier through
			// MarkArea or LabelArea.
			set { base.Area = value; LabelArea = value; MarkArea = value; }
		}

		/// <summary>
		/// The SectionSymbol's id of markline type in Autocad database.
		/// </summary>
		public int MarkId
		{
			// Returns 0 until Draw has created the mark.
			get { return SectionMark == null ? 0 : SectionMark.Id; }
		}

		/// <summary>
		/// The SectionSymbol's id of wordLabel type in Autocad database.
		/// </summary>
		public int LabelId
		{
			get { return SectionLabel == null ? 0 : SectionLabel.Id; }
		}

		/// <summary>
		///  The SectionSymbol's boundary of markline type in Autocad database.
		/// </summary>
		public RbcrBoundary MarkBoundary
		{
			// Null until Draw has created the mark.
			get { return SectionMark == null ? null : SectionMark.Boundary; }
		}

		/// <summary>
		///  The SectionSymbol's boundary of wordlabel type in Autocad database.
		/// </summary>
		public RbcrBoundary LabelBoundary
		{
			get { return SectionLabel == null ? null : SectionLabel.Boundary; }
		}

		#endregion

		#region public methods

		/// <summary>
		/// SectionSymbol is used to record the information of the Section from the UI of the Autocad drawing, and synthetic it to the calculation of the reinforcement, which can be used to search the position of the section in the drawings.
		/// <para>The SectionSymbol includes two kinds of symbols: markline, and SectionLabel. </para>
		/// </summary>
		/// <param name="markpts"> The points of the markline type symbol </param>
		/// <param name="labelpt"> The points of the SectionLabel type symbol </param>
		/// <param name="label">  The descriptive text of the section symbol,such as A-A,B-B,D-D and so on </param>
		public RbcrSymbolSection(RbcrPointArray markpts, RbcrPoint labelpt, string label)
		{
			if (!RbcrSectionSymbol_Initialize(markpts, labelpt, label))
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.NoName, RbcrError.Code);
		}

		#endregion

		#region protected methods
		/// <summary>
		/// It is used to initialize the SectionSymbol when it is created for the first time.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <param name="c"></param>
		/// <returns></returns>
		private bool RbcrSectionSymbol_Initialize(RbcrPointArray a, RbcrPoint b, string c)
		{
			// The cast to Rbcr3DItem makes the null test use the epsilon-aware == operator defined
			// on Rbcr3DItem.
			if (null == a || null == ((Rbcr3DItem)b) || null == c)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			// A mark line needs at least two points. Too few points is reported as
			// IndexOutOfRange, unlike the axis, which reports ParameterZero.
			if (a.Count < 2)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}
			if (c.Length < 1)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}
			try
			{
				// Points and the insert point are copied so the caller's objects can change
				// afterwards.
				Pts = new RbcrPointArray(a);
				InsertPt = new RbcrPoint(b);
				// Both child areas start from the area inherited at construction time. They only
				// change later through the Area, MarkArea or LabelArea setters.
				markArea = Area;
				labelArea = Area;
				SecName = c;
				return true;
			}
			catch
			{
				return false;
			}
		}
		/// <summary>
		/// It is used to set the SectionSymbol's Boundary.
		/// </summary>
		/// <returns></returns>
		protected override bool SetBoundary()
		{
			try
			{
				return base.SetBoundary(Cpt);
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculateBoundary;
				return false;
			}
		}

		/// <summary>
		/// It is used to draw the SectionSymbol on the Autocad drawing.
		/// </summary>
		/// <returns></returns>
		public override bool Draw()
		{
			try
			{
				// Children are rebuilt on every Draw, so the boundary covers only the newest mark
				// and label.
				Cpt = new List<RbcrEntity>();
				SectionMark = new SOLRADEX.RbcrCommon.Drawing.SectionPolyline(Pts, SecName);
				SectionMark.Area = markArea;
				bool ret = SectionMark.Draw();
				Cpt.Add(SectionMark);
				// The label is created from the mark's id, so the mark must be drawn first to have
				// a valid Id.
				SectionLabel = new SOLRADEX.RbcrCommon.Drawing.SectionMark(SectionMark.Id, InsertPt, SecName);
				SectionLabel.Area = labelArea;
				ret &= SectionLabel.Draw();
				Cpt.Add(SectionLabel);
				// The symbol is flagged as drawn even if a child Draw returned false. The boundary
				// result is not included in the return value.
				ObjIsDrawn = true;
				SetBoundary();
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
