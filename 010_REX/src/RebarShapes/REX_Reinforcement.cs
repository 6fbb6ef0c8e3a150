/*
 * Holds the data needed to create or update a Revit rebar on a host element: side state,
 * extensions, angle, end points, point list, bar/hook types, hook styles, length and bend radius.
 * It also maps a hook style to the orientation Revit expects.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Common.Geometry;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace RebarShapes
{
	//異形鉄筋作成及び登録用データ保持クラス
	internal class RebarBase
	{
		public Autodesk.Revit.DB.Element HostElement;       //変更・生成対象Element(Host)
		public App.States.StateKind Side;
		public double LeftExtension;
		public double RightExtension;
		public double Angle;
		public XYZ StartPoint;
		public XYZArray Points;
		public Autodesk.Revit.DB.Structure.RebarBarType[] BarTypes;
		public Autodesk.Revit.DB.Structure.RebarHookType[] HookTypes;
		public App.ItemKinds.ItemKind[] HookStyles;
		public XYZ EndPoint;
		public double BarLength;
		public double BendRadius;
		/// <summary>
		/// Array fields start as null, so callers must assign BarTypes, HookTypes and HookStyles
		/// before indexing them.
		/// </summary>
		public RebarBase()
		{
			Angle = 0.0;
			Side = App.States.StateKind.New;
			StartPoint = new XYZ();
			Points = new XYZArray();
			BarTypes = null;
			HookTypes = null;
			HookStyles = null;
			LeftExtension = 0.0;
			RightExtension = 0.0;
			EndPoint = new XYZ();
			BarLength = 0.0;
			BendRadius = 0;
		}
		/// <summary>
		/// Requires HookStyles to be set and a to be a valid index. None or Absorb gives Right;
		/// every other style gives Left, so index 0 set to None yields Right.
		/// </summary>
		public RebarHookOrientation GetHookOrientation(int a)
		{
			if (HookStyles[a] == App.ItemKinds.ItemKind.None || HookStyles[a] == App.ItemKinds.ItemKind.Absorb)
			{
				return RebarHookOrientation.Right;
			}
			else
			{
				return RebarHookOrientation.Left;
			}
		}
	}

}
