/*
 * Draws the reinforcement drawing of a multi-span beam. It produces a formwork elevation in the
 * "VIEW" group and one cross-section per slot in groups named "SECT"+index. It then adds bars,
 * stirrups, point distributions, dimensions, descriptions, pulled bars, a header, an optional
 * element designation and a reinforcement table. Draw runs the steps in a fixed order because
 * later steps read fields filled earlier (sections, sectionCutPoints, supportAxes, the description
 * managers) and query objects back by group name through rcad.Trash. Position numbers handed out
 * while describing bars travel through a SortedList keyed "UPBAR0", "DOWNBAR0", "STIRRUP0" and so
 * on, and pulled bars read them back from it. Input lengths are in the caller's unit and drawing
 * lengths in millimetres.
 */
using System;
using System.Collections;
using Rcad.Common;
using Rcad.Common.Acad;
using Rcad.Common.Reinforcement;
using BarModels;
using DesignModes;
using DrawingViews;
using HookModels;
using ShrinkageModels;
using StirrupModels;

using TPT					= Rcad.Common.RCADPoint;
using TPA					= Rcad.Common.RCADPointArray;

namespace BeamDrawing
{
    using PlacementModels;
	/// <summary>
	/// A DrawingView that builds one beam drawing per Draw call; its fields are filled
	/// progressively by the Draw steps, so members other than Draw assume the earlier steps have
	/// run.
	/// </summary>
	internal class BeamReinforcementDrawer : DrawingView
	{
		#region Constant

		private const int k_HOOKPLACE_LEFT = 5;
		private const int k_HOOKPLACE_RIGHT = 5;

		#endregion

		#region Variables
		/// <summary>
		/// Drawing system through which every object is created; its Trash groups created objects
		/// by name, and later steps read those groups back.
		/// </summary>
		private RCADSystem rcad;
		/// <summary>
		/// True when the host product interface type is 3; it selects unique element naming and
		/// table type 31.
		/// </summary>
		private bool _mmInsert;
		/// <summary>
		/// True when the host product interface type is 1; it forces element creation and a name
		/// with the suffix "B".
		/// </summary>
		private bool _createSelected;
		private BarLists.SteelParameters arParSteel;
		private GeometryModels.GeometryParams arParGeom;
		private StirrupParameters arParStirr;
		private BarParameters arParBar;
		private ShrinkageParams arParShrink;
		private ExportModels.ReinforcementObject prRebarData;
		private REX.Drawing.RCADDrawingData DrawingData;
		/// <summary>
		/// Bar database records indexed by BarRecordIndex; their diameters are in millimetres.
		/// </summary>
		private RCAD_DB_Bar[] DbBars;
		private double sectionHeight;
		/// <summary>
		/// Unit of all incoming geometry and reinforcement data; outUnit is the drawing unit, fixed
		/// to millimetres in the constructor.
		/// </summary>
		private EUnit unit;
		private EUnit outUnit;
		/// <summary>
		/// Right end of the formwork at the bottom line, set by CreateFormwork and used as the last
		/// point of the span dimension chain.
		/// </summary>
		private TPT ptEnd;
		/// <summary>
		/// Support axis points in drawing units, one per support, with Y and Z zero; filled by
		/// CreateFormwork.
		/// </summary>
		private TPA supportAxes;
		/// <summary>
		/// One two-point line per span, running along the bottom from the inner face of the left
		/// support to the inner face of the right support.
		/// </summary>
		private TPA[] spanLines;
		private double[] supportWidths;
		private TPA sectionOutline;
		/// <summary>
		/// Three cut points per span (near the left support, mid-span, near the right support), so
		/// index k matches section slot k.
		/// </summary>
		private TPA sectionCutPoints;
		/// <summary>
		/// Boundary of the view measured while a temporary section symbol is present; its Y limits
		/// position span dimensions and view description managers.
		/// </summary>
		private RCADBoundary rBoundSec;
		private double flangeWidthRight;
		private double flangeWidthLeft;
		private double flangeHeight;
		private RCADFormwork formwork;
		/// <summary>
		/// Section polylines, three slots per span; a slot is null when its section is hidden by
		/// the span flags.
		/// </summary>
		private RCADPolyline[] sections;
		/// <summary>
		/// Index of the first visible section; stirrup descriptions and pulled stirrups are placed
		/// there, and the table is anchored below it.
		/// </summary>
		private int mainSectionIndex;
		private RCADRnfStir[] arRnfStrMain;
		private RCADRnfDistrLinearZone[] stirrupZones;
		private RCADRnfBar[] arRnfBarTop;
		private RCADRnfBar[] arRnfBarBot;
		private RCADRnfBar shrinkBar;
		/// <summary>
		/// Number of longitudinal bar groups, taken from the length of BottomLayerBars.
		/// </summary>
		private int barGroupCount;
		private int topBarCount;
		private int bottomBarCount;
		private int shrinkBarCount;
		private RCADRnfBar[] arParAdditionalRebarTop;
		private RCADRnfBar[] arParAdditionalRebarBot;
		private int[] addTopBarCounts;
		private int[] addBottomBarCounts;
		/// <summary>
		/// Point distributions per bar group, each holding one entry per section in the range that
		/// group spans, with null for hidden sections.
		/// </summary>
		private RCADRnfDistrPtFreeBar[][] topBarPoints;
		private RCADRnfDistrPtFreeBar[][] bottomBarPoints;
		private RCADRnfDistrPtFreeBar[] shrinkBarPoints;
		private RCADRnfDistrPtFreeBar[][] addTopBarPoints;
		private RCADRnfDistrPtFreeBar[][] addBottomBarPoints;
		private RCADRnfTable rnfTable;
		private RCADText headerText;
		/// <summary>
		/// Description managers for the elevation, splitting the view width into equal strips.
		/// </summary>
		private RCADDescriptionManager[] n_valStatis;
		/// <summary>
		/// One description manager per section slot, indexed like sections.
		/// </summary>
		private RCADDescriptionManager[] arValStatis;
		/// <summary>
		/// Per-span records for the beam table, created by BarCalculat and filled by the section,
		/// zone and description steps.
		/// </summary>
		private sRnfTableBeamPar[] arParBeam;
		private bool _drawReinforcement = true;
		private bool _drawDimensions = true;
		private TPT ptStart = new TPT(0d, 0d, 0d);

		/// <summary>
		/// Stores the parameters, sets every unit and starts the progress bar. SortedList returns
		/// null for a missing key, so an absent GEOMPARAM entry makes the formworkOnly read below
		/// throw.
		/// </summary>
		public BeamReinforcementDrawer(RCADSystem _sys, SortedList _param, EUnit _unit, EUnit _massunit, REX.Common.REXExtensionObject ext) : base(ext)
		{
			// Parameters
			rcad = _sys;
			unit = _unit;
			// All drawing output is in millimetres, whatever input unit is passed.
			outUnit = EUnit.MM;
			rcad.Pref.Unit.User = outUnit;
			// Bar database lengths are reported in the input unit and masses in the given mass
			// unit.
			rcad.Database.GetBarDatabase().LengthUnit = _unit;
			rcad.Database.GetBarDatabase().MassUnit = _massunit;
			//
			arParGeom = (GeometryModels.GeometryParams)_param["GEOMPARAM"];		// geometrical parameters
			arParStirr = (StirrupParameters)_param["STIRPARAM"];						// stirup parameters
			arParBar = (BarParameters)_param["BARPARAM"];						// main reinforcement
			arParShrink = (ShrinkageParams)_param["SHRINKPARAM"];	// shrinkage reinforcement
			arParSteel = (BarLists.SteelParameters)_param["STEELPARAM"];		// steel
			prRebarData = (ExportModels.ReinforcementObject)_param["REINFOBJ"];
			DrawingData = (REX.Drawing.RCADDrawingData)_param["DRAWINGDATA"];
			DbBars = (RCAD_DB_Bar[])_param["BARDBASE"];
			// InitProgress has to run after DrawingData is assigned, because it reads
			// DrawPulledBars and AddElem.
			InitProgress();
			//
			_mmInsert = AppHost.ThisApplication.Context2.Product.Type == (Autodesk.REX.Common.REXInterfaceType)3;
			_createSelected = AppHost.ThisApplication.Context2.Product.Type == (Autodesk.REX.Common.REXInterfaceType)1;
			_drawReinforcement = !arParGeom.formworkOnly;
			// Formwork-only drawings always get dimensions; otherwise the RBCR preference decides.
			_drawDimensions = !_drawReinforcement || rcad.Pref.RBCR.DrawDimensions;
		}
		#endregion

		#region Resources
		private void InitProgress()
		{
			// The step count is 13, plus 1 when pulled bars are drawn and 1 when an element is
			// added; with both flags set the bar expects 15 steps.
			StartProgress(REX.DReinfBeam.Resources.Strings.Texts.ProgressHeader(), 13 + ((DrawingData.DrawPulledBars) ? 1 : 0) + ((DrawingData.AddElem) ? 1 : 0));
		}

		/// <summary>
		/// Отображение пояснительного текста
		/// </summary>
		/// <param name="num_Step"></param>
		public void ReportProgress(int num_Step)
		{
			// Numbers 1 to 14 each advance the bar with their own resource text; any other number
			// leaves it unchanged. If the resource lookup throws, the step still advances with a
			// fixed fallback text.
			try
			{
				if (num_Step == 1) GetProgress().Step(RCADTXT.Qy2AMuO0sj());
				else if (num_Step == 2) GetProgress().Step(RCADTXT.M8nASJCXSP());
				else if (num_Step == 3) GetProgress().Step(RCADTXT.ye());
				else if (num_Step == 4) GetProgress().Step(RCADTXT.yd());
				else if (num_Step == 5) GetProgress().Step(RCADTXT.UoEZH0StT());
				else if (num_Step == 6) GetProgress().Step(RCADTXT.xMjAh96ELZ());
				else if (num_Step == 7) GetProgress().Step(RCADTXT.wZiAV40Vn6());
				else if (num_Step == 8) GetProgress().Step(RCADTXT.VrMAEe9K7m());
				else if (num_Step == 9) GetProgress().Step(RCADTXT.F4IAGPH1KL());
				else if (num_Step == 10) GetProgress().Step(RCADTXT.YXeAyQmkkC());
				else if (num_Step == 11) GetProgress().Step(RCADTXT.GYqFF0YY9());
				else if (num_Step == 12) GetProgress().Step(RCADTXT.mLsApq1jWy());
				else if (num_Step == 13) GetProgress().Step(RCADTXT.s92AWaw6RW());
				else if (num_Step == 14) GetProgress().Step(RCADTXT.r0eANDwkUi());
			}
			catch
			{
				GetProgress().Step("Resources error!");
			}
		}
		#endregion

		#region Process
		#region Engine

		/// <summary>
		/// Runs the whole drawing in dependency order; reordering the calls breaks the reads of
		/// fields and groups that earlier steps create.
		/// </summary>
		public override void Draw()
		{
			ReportProgress(1);

			// Quantity 0 or less still gives a multiplier of 1.
			rcad.Rcad.PositionMultiplier = Math.Max(DrawingData.ElementQuantity, 1);
			// First free position number; bar and stirrup descriptions count upward from it, and
			// the table covers the range from here to the last number used.
			int posnInit = rcad.Rcad.GetPositionNumber();
			// BarCalculat has to run before CreateSections, because CreateSectionPolylines writes
			// section sizes into arParBeam.
			BarCalculat();
			// Sets the span flags and mainSectionIndex before any section is drawn, because
			// visibility and the main section depend on them.
			InitSectionFlags();
			CreateSections();
			rcad.Tool.ZoomCurrent();

			// The boundary includes a temporary section symbol 2.5 times the section text size
			// tall, so dimensions and descriptions keep clear of the real symbols drawn later.
			rBoundSec = SecDescPlaceBoundary(rcad.Tool.OnScreenLen(2.5 * rcad.Pref.Convert(rcad.Pref.Symbol.SectTxtSize, rcad.Pref.Unit.Work, outUnit)));
			ReportProgress(7);
			if (_drawDimensions) CreateSectionHeightDimensions();
			if (_drawReinforcement)
			{
				// Stirrups come before their zones, which take the stirrup IDs, and main bars come
				// before their point distributions, which take the bar IDs and extents.
				ReportProgress(2); CreateStirrups();
				ReportProgress(3); CreateStirrupZones();
				ReportProgress(4); CreateMainBars();
				ReportProgress(6); CreateBarPointDistributions();
			}
			ReportProgress(7); if (_drawDimensions) CreateSpanDimensions();
			// The managers need sections, rBoundSec and the finished view, so they are built after
			// the geometry.
			ReportProgress(8); CreateDescriptionManagers();
			ReportProgress(9);
			SortedList param = new SortedList();
			int arRnfNum = 0;
			// Fills param with each bar and stirrup position number and returns the last number
			// used, which closes the table range.
			if (_drawReinforcement) arRnfNum = CreateTables(posnInit, ref param);
			ReportProgress(7); if (_drawDimensions) CreateSectionWidthDimensions();
			CreateSectionSymbols(rcad.Tool.OnScreenLen(2.5 * rcad.Pref.Convert(rcad.Pref.Symbol.SectTxtSize, rcad.Pref.Unit.Work, outUnit)));
			double arPosDescSize;
			// Pulled bars read position numbers from param, so they are drawn only when
			// reinforcement descriptions were created.
			if (DrawingData.DrawPulledBars == true && _drawReinforcement == true)
			{
				ReportProgress(13);
				arPosDescSize = rcad.Tool.OnScreenLen(5);
				PullBars(param, arPosDescSize);
				PullStirrups(param, arPosDescSize);
			}

			double tTxtSize   = rcad.Tool.OnScreenLen(15);
			string itemNumber = DrawingData.ElementName;
			string txt        = DrawingData.ElementName;
			string txt2       = DrawingData.Position;
			// Creating from a selection always adds an element, whatever DrawingData said.
			if (_createSelected == true) DrawingData.AddElem = true;
			if (DrawingData.AddElem == true)
			{
				// Multi-member insert makes the element name unique, and selection mode derives it
				// from the position with the suffix "B"; the header shows the resulting name.
				if (_mmInsert == true)
				{
					txt = rcad.Tool.steelDraw.UniqueElementName(txt);
					itemNumber = txt;
				}
				else if (_createSelected == true)
				{
					txt = rcad.Tool.steelDraw.UniqueElementNameWithSuffix(txt2, "B");
					itemNumber = txt;
				}
			}
			CreateSecHeader(itemNumber, tTxtSize / 3);
			int arMainCntRnf = 0;
			if (DrawingData.AddElem == true)
			{
				ReportProgress(14);
				// In selection mode the span rows are named after the position text, otherwise
				// after the unique element name; a return of 0 means no element was created.
				arMainCntRnf = CreateElementDesignate(txt, (_createSelected == true) ? txt2 : txt);
			}
			ReportProgress(11);
			TPT labl;
			// Moves the sections beside the view and returns the point below the main section
			// where the table is placed.
			PlaceElement(tTxtSize, out labl);
			if (_drawReinforcement == true)
			{
				ReportProgress(10);
				CreateRnfTable(labl, posnInit, arRnfNum, arMainCntRnf);
			}
			ReportProgress(12);
			GetProgress().Hide();
		}

		/// <summary>
		/// Задача начальных значений и разметка массива параметров арматуры
		/// </summary>
		private void BarCalculat()
		{
			// Gives each span seven bar slots with BarId -1 meaning unset and fixed type codes,
			// plus one stirrup slot. CreateBarDescriptions later fills slots 0 to 4 and
			// CreateStirrupDescriptions fills the stirrup slot.
			arParBeam = new sRnfTableBeamPar[arParGeom.spanCount];
			for (int i = 0; i < arParBeam.Length; i++)
			{
				arParBeam[i] = new sRnfTableBeamPar();
				arParBeam[i].BarContinuous = new bool[7];
				arParBeam[i].BarId = new int[7];
				arParBeam[i].BarType = new int[7];
				for (int j = 0; j < 7; j++)
				{
					arParBeam[i].BarContinuous[j] = false;
					arParBeam[i].BarId[j] = -1;
				}
				arParBeam[i].BarType[0] = 3;
				arParBeam[i].BarType[1] = 1;
				arParBeam[i].BarType[2] = 2;
				arParBeam[i].BarType[3] = 4;
				arParBeam[i].BarType[4] = 1;
				arParBeam[i].BarType[5] = 5;
				arParBeam[i].BarType[6] = 6;
				arParBeam[i].StirId = new int[1];
				arParBeam[i].StirId[0] = -1;
				arParBeam[i].StirType = new int[1];
			}
		}
		#endregion

	#region Создание элемента

	#region Продольная арматура

		/// <summary>
		/// Создание объекта стержня с прямыми концами.
		/// </summary>
		/// <param name="arBarBar"></param>
		/// <param name="arLocation"></param>
		/// <returns></returns>
		private RCADRnfBar BarCut(BarHookData arBarBar, TPT arLocation)
		{
			// Passes false for arDescHook, so points and hook angles keep their start-to-end
			// order.
			return GetBarCutAblation(arBarBar, arLocation, false);
		}
		/// <summary>
		/// Создание объекта продольного стержня с различными типами анкеровки
		/// </summary>
		/// <param name="arBarBar"></param>
		/// <param name="arLabLoc"></param>
		/// <param name="arDescHook"></param>
		/// <returns></returns>
		private RCADRnfBar GetBarCutAblation(BarHookData arBarBar,
			TPT arLabLoc, bool arDescHook)
		{
			// Returns null for a bar with no steel grade or zero diameter; every caller stores the
			// null and later loops skip it.
			if (arBarBar.SteelGrade == null || arBarBar.ShapeDiameter == 0)
			{
				return null;
			}
			SortedList arBarParam = new SortedList();
			// Points are converted to millimetres, then each point's Z is copied into X, so the
			// coordinate along the beam becomes the drawing X before Z is cleared.
			TPA pt = new TPA(rcad.Pref.Convert(arBarBar.BarPoints, unit, outUnit));
			for (int i = 0; i < pt.Count; i++) pt[i].X = pt[i].Z;
			pt.Z = 0;
			// Offsets the points by the label location: the view origin moved by the section's
			// minimum Z and lifted by the section height.
			pt.AddVal(arLabLoc);
			// Reversing the points also swaps the hook angles a few lines below, so each hook
			// stays on its own end.
			if (arDescHook == true) pt.Reverse();
			arBarParam.Add("POINTS",		pt);
			arBarParam.Add("ONAXIS",		true);
			// The diameter comes from the bar database in millimetres, while the cover comes from
			// the input data in the input unit; both end in drawing units.
			arBarParam.Add("DIAMETER",		rcad.Pref.Convert(DbBars[arBarBar.BarRecordIndex].Diameter, EUnit.MM, outUnit));// diameter
			arBarParam.Add("COVER",			rcad.Pref.Convert(arBarBar.Cover, unit, outUnit));	// защитный слой
			arBarParam.Add("STEEL",			DbBars[arBarBar.BarRecordIndex].Steel);
			if (arDescHook == true) arBarParam.Add("HOOKANGLES", new int[] {arBarBar.ShapeEndHookAngle, arBarBar.ShapeStartHookAngle});
			else arBarParam.Add("HOOKANGLES", new int[] {arBarBar.ShapeStartHookAngle, arBarBar.ShapeEndHookAngle});
			//
			RCADRnfBar bar = rcad.Rcad.Bar(arBarParam, "SECT");
			bar.Draw();
			return bar;
		}
		/// <summary>
		/// Создание объектов продольной арматуры на виде
		/// </summary>
		private void CreateMainBars()
		{
			// Label origin shared by every longitudinal bar drawn in the view.
			TPT arBarLab = new TPT(ptStart + new TPT(-sectionOutline.Min.Z, sectionOutline.LenY, 0));
			//
			barGroupCount = prRebarData.BottomLayerBars.Length;
			topBarCount = prRebarData.BottomLayerBars[0].Length;
			//
			arRnfBarTop = new RCADRnfBar[barGroupCount];
			for (int i = 0; i < barGroupCount; i++)
			{
				// Only the first bar of each group is drawn in the elevation; the others appear as
				// points in the sections.
				arRnfBarTop[i] = BarCut(prRebarData.BottomLayerBars[i][0], arBarLab);
			}
			//
			arRnfBarBot = new RCADRnfBar[barGroupCount];
			bottomBarCount = prRebarData.TopLayerBars[0].Length;
			for (int i = 0; i < barGroupCount; i++)
			{
				arRnfBarBot[i] = BarCut(prRebarData.TopLayerBars[i][0], arBarLab);
			}
			//
			if (prRebarData.EndSectionBars != null)
			{
				shrinkBarCount = prRebarData.EndSectionBars.Length;
				shrinkBar = BarCut(prRebarData.EndSectionBars[0], arBarLab);
			}
			//
			arParAdditionalRebarTop = new RCADRnfBar[prRebarData.AdditionalTopBars.Length];
			addTopBarCounts = new int[prRebarData.AdditionalTopBars.Length];
			for (int i = 0; i < arParAdditionalRebarTop.Length; i++)
			{
				// A null additional group leaves a null bar and a zero count, and later steps skip
				// it.
				if (prRebarData.AdditionalTopBars[i] != null)
				{
					addTopBarCounts[i] = prRebarData.AdditionalTopBars[i].Length;
					arParAdditionalRebarTop[i] = BarCut(prRebarData.AdditionalTopBars[i][0], arBarLab);
				}
			}
			arParAdditionalRebarBot = new RCADRnfBar[prRebarData.AdditionalBottomBars.Length];
			addBottomBarCounts = new int[prRebarData.AdditionalBottomBars.Length];
			for (int i = 0; i < arParAdditionalRebarBot.Length; i++)
			{
				if (prRebarData.AdditionalBottomBars[i] != null)
				{
					addBottomBarCounts[i] = prRebarData.AdditionalBottomBars[i].Length;
					arParAdditionalRebarBot[i] = BarCut(prRebarData.AdditionalBottomBars[i][0], arBarLab);
				}
			}
		}

		/// <summary>
		/// Создание точечных распределений продольной арматуры в сечениях
		/// </summary>
		private void CreateBarPointDistributions()
		{
			// For each drawn bar group, finds the range of section cut points that lie within the
			// bar's X extent in the elevation, then creates point distributions in those sections.
			int first = 0;
			int last = 0;
			double shift = 0;
			if (arRnfBarTop != null)
			{
				topBarPoints = new RCADRnfDistrPtFreeBar[arRnfBarTop.Length][];
				for (int i = 0; i < arRnfBarTop.Length; i++)
				{
					if (arRnfBarTop[i] != null)
					{
						// Half the difference between the displayed point diameter and the real
						// diameter, converted back to the input unit because it is applied to
						// input-unit points. Example: real 16, displayed 20 gives a shift of 2.
						shift = rcad.Pref.Convert(0.5 * (rcad.Rcad.RealPtDiameter(arRnfBarTop[i].Diameter) - arRnfBarTop[i].Diameter), outUnit, unit);
						// first is the first cut point right of the bar start. The second loop
						// stops at the first cut point right of the bar end, and the decrement
						// pulls last back inside. Example: cuts at 250, 3000, 5750 and a bar from
						// 0 to 3500 give first 0 and last 1.
						for (first = 0; first < sectionCutPoints.Count; first++)
						{
							if (arRnfBarTop[i].GetBoundary().Min.X < sectionCutPoints[first].X) break;
						}
						for (last = first; last < sectionCutPoints.Count; last++)
						{
							if (arRnfBarTop[i].GetBoundary().Max.X < sectionCutPoints[last].X) break;
						}
						// When first equals last nothing is decremented, so the section at first
						// is still used.
						if (first < last) last--;
						// Point 2 of each bar's point list is the one projected into the sections.
						topBarPoints[i] = BarPointDistributed(prRebarData.BottomLayerBars[i], 2, first, last, arRnfBarTop[i].ID, shift);
					}
				}
			}
			if (arRnfBarBot != null)
			{
				bottomBarPoints = new RCADRnfDistrPtFreeBar[arRnfBarBot.Length][];
				for (int i = 0; i < arRnfBarBot.Length; i++)
				{
					if (arRnfBarBot[i] != null)
					{
						shift = rcad.Pref.Convert(0.5 * (rcad.Rcad.RealPtDiameter(arRnfBarBot[i].Diameter) - arRnfBarBot[i].Diameter), outUnit, unit);
						for (first = 0; first < sectionCutPoints.Count; first++)
						{
							if (arRnfBarBot[i].GetBoundary().Min.X < sectionCutPoints[first].X) break;
						}
						for (last = first; last < sectionCutPoints.Count; last++)
						{
							if (arRnfBarBot[i].GetBoundary().Max.X < sectionCutPoints[last].X) break;
						}
						if (first < last) last--;
						bottomBarPoints[i] = BarPointDistributed(prRebarData.TopLayerBars[i], 2, first, last, arRnfBarBot[i].ID, shift);
					}
				}
			}
			if (shrinkBar != null)
			{
				shift = rcad.Pref.Convert(0.5 * (rcad.Rcad.RealPtDiameter(shrinkBar.Diameter) - shrinkBar.Diameter), outUnit, unit);
				// End-section bars use their first point and cover every section slot.
				shrinkBarPoints = BarPointDistributed(prRebarData.EndSectionBars, 1, 0, sections.Length - 1, shrinkBar.ID, shift);
			}
			if (arParAdditionalRebarTop != null)
			{
				addTopBarPoints = new RCADRnfDistrPtFreeBar[arParAdditionalRebarTop.Length][];
				for (int i = 0; i < arParAdditionalRebarTop.Length; i++)
				{
					if (arParAdditionalRebarTop[i] != null)
					{
						shift = rcad.Pref.Convert(0.5 * (rcad.Rcad.RealPtDiameter(arParAdditionalRebarTop[i].Diameter) - arParAdditionalRebarTop[i].Diameter), outUnit, unit);
						for (first = 0; first < sectionCutPoints.Count; first++)
						{
							if (arParAdditionalRebarTop[i].GetBoundary().Min.X < sectionCutPoints[first].X) break;
						}
						for (last = first; last < sectionCutPoints.Count; last++)
						{
							if (arParAdditionalRebarTop[i].GetBoundary().Max.X < sectionCutPoints[last].X) break;
						}
						if (first < last) last--;
						addTopBarPoints[i] = BarPointDistributed(prRebarData.AdditionalTopBars[i], 2, first, last, arParAdditionalRebarTop[i].ID, shift);
					}
				}
			}
			if (arParAdditionalRebarBot != null)
			{
				addBottomBarPoints = new RCADRnfDistrPtFreeBar[arParAdditionalRebarBot.Length][];
				for (int i = 0; i < arParAdditionalRebarBot.Length; i++)
				{
					if (arParAdditionalRebarBot[i] != null)
					{
						shift = rcad.Pref.Convert(0.5 * (rcad.Rcad.RealPtDiameter(arParAdditionalRebarBot[i].Diameter) - arParAdditionalRebarBot[i].Diameter), outUnit, unit);
						for (first = 0; first < sectionCutPoints.Count; first++)
						{
							if (arParAdditionalRebarBot[i].GetBoundary().Min.X < sectionCutPoints[first].X) break;
						}
						for (last = first; last < sectionCutPoints.Count; last++)
						{
							if (arParAdditionalRebarBot[i].GetBoundary().Max.X < sectionCutPoints[last].X) break;
						}
						if (first < last) last--;
						addBottomBarPoints[i] = BarPointDistributed(prRebarData.AdditionalBottomBars[i], 2, first, last, arParAdditionalRebarBot[i].ID, shift);
					}
				}
			}
		}

		/// <summary>
		/// Создание объекта распределенного прутка стержня
		/// </summary>
		/// <param name="arLocation"></param>
		/// <param name="arPointDynamic"></param>
		/// <param name="arBarDef"></param>
		/// <returns></returns>
		private RCADRnfDistrPtFreeBar GetBarPointDistributedAsPath (TPA arLocation, int arPointDynamic, long arBarDef)
		{
			// Translates the bar points to the section's top centre, at its horizontal middle and
			// top edge, and creates the distribution in that section's group, whose name
			// FillPointDistributionParams later parses.
			SortedList arBarParam = new SortedList();									// parameter_array
			TPA pt_array = new TPA(arLocation);
			pt_array.AddVal(new TPT((sections[arPointDynamic].GetBoundary().Min.X + 0.5 * sections[arPointDynamic].GetBoundary().LenX),
				(sections[arPointDynamic].GetBoundary().Min.Y + sections[arPointDynamic].GetBoundary().LenY), 0));
			pt_array.Z = 0;																// all points to be at Z = 0
			arBarParam.Add("POINTS", pt_array);
			arBarParam.Add("BARID", arBarDef);
			return rcad.Rcad.PointDistrFreeBar(arBarParam, "SECT" + arPointDynamic.ToString());
		}
		/// <summary>
		/// Создание распределенных точечно объектов продольной арматуры
		/// </summary>
		/// <param name="arLabLoc"></param>
		/// <param name="arPointIndex"></param>
		/// <param name="arPointDynamic"></param>
		/// <param name="arPointStatic"></param>
		/// <param name="arBarDef"></param>
		/// <param name="arBndValue"></param>
		/// <returns></returns>
		private RCADRnfDistrPtFreeBar[] BarPointDistributed(BarHookData[] arLabLoc, int arPointIndex, int arPointDynamic, int arPointStatic, long arBarDef, double arBndValue)
		{
			// Returns null when there is no bar data or no bar ID, which the description step
			// skips.
			if (arLabLoc == null || arBarDef == 0) return null;
			//
			RCADRnfDistrPtFreeBar[] arRelRnf = new RCADRnfDistrPtFreeBar[arPointStatic - arPointDynamic + 1];
			TPA temppt = new TPA();
			TPT p_cn;
			for (int i = 0; i < arLabLoc.Length; i++)
			{
				// Takes the arPointIndex-th point (counting from 1) from the flat XYZ list; index
				// 2 reads elements 3, 4 and 5.
				p_cn = new TPT(arLabLoc[i].BarPoints[(arPointIndex - 1) * 3], arLabLoc[i].BarPoints[(arPointIndex - 1) * 3 + 1], arLabLoc[i].BarPoints[(arPointIndex - 1) * 3 + 2]);
				p_cn.Z = 0;
				// Moves the point along the bar's direction vector by the diameter shift before
				// converting to millimetres.
				if (arBndValue != 0) p_cn = p_cn + new TPT(arLabLoc[i].Directions) * arBndValue;
				temppt.Add(rcad.Pref.Convert(p_cn, unit, outUnit));
			}
			//
			int part_cPoint = arPointDynamic; int partIndex = 0;
			while (part_cPoint <= arPointStatic)
			{
				// Hidden sections leave a null slot, so the index keeps its link to the section.
				if (sections[part_cPoint] != null)
				{
					arRelRnf[partIndex] = GetBarPointDistributedAsPath(temppt, part_cPoint, arBarDef);
					arRelRnf[partIndex].Draw();
				}
				part_cPoint += 1; partIndex += 1;
			}
			return arRelRnf;
		}
		#endregion

	#region Поперечная арматура
		/// <summary>
		/// Создание объекта поперечного стержня во всех сечениях
		/// </summary>
		/// <param name="arhStirrupSetup"></param>
		/// <param name="stirrupMode"></param>
		/// <returns></returns>
		private RCADRnfStir CreateStirrup(RebarPlacement arhStirrupSetup, DesignMode stirrupMode)
		{
			// Parameters are shared by all sections; only POINTS changes per section and is
			// removed after each use, because SortedList.Add throws on a duplicate key.
			SortedList arStirrupParam = new SortedList();
			//
			int idf = arhStirrupSetup.BarRecordIndex;
			double dia = rcad.Pref.Convert(DbBars[idf].Diameter, EUnit.MM, outUnit);
			arStirrupParam.Add("DIAMETER", dia);															// reinforcement diameter
			double cover = rcad.Pref.Convert(arhStirrupSetup.Cover, unit, outUnit);
			arStirrupParam.Add("COVER", cover);																// защитный слой
			arStirrupParam.Add("STEEL", DbBars[idf].Steel);											// steel class
			arStirrupParam.Add("HOOKANGLES", new int[] {arhStirrupSetup.ShapeStartHookAngle, arhStirrupSetup.ShapeEndHookAngle});
			arStirrupParam.Add("ISCLOSED", false);
			TPA pt = new TPA(rcad.Pref.Convert(arhStirrupSetup.OutlinePoints, unit, outUnit));
			//
			RCADRnfStir str_out = null;
			bool atype = false;
			for (int i = 0; i < sections.Length; i++)
			{
				if (sections[i] != null)
				{
					TPA temppt = new TPA(pt);
					// Places the stirrup outline at the top centre of each visible section,
					// matching the bar points.
					temppt = temppt + new TPT(sections[i].GetBoundary().Min.X + 0.5 * sections[i].GetBoundary().LenX,
						(sections[i].GetBoundary().Min.Y + sections[i].GetBoundary().LenY), 0);
					temppt.Z = 0;
					arStirrupParam.Add("POINTS", temppt);
					if (atype == false)
					{
						// Default2 and PinStirrup use the free-shape stirrup; every other mode
						// uses the rectangular one.
						str_out = (stirrupMode == DesignMode.Default2 || stirrupMode == DesignMode.PinStirrup) ? rcad.Rcad.Stirrup(arStirrupParam, "SECT" + i.ToString()) :
							rcad.Rcad.StirrupRectangular(arStirrupParam, "SECT" + i.ToString());
						str_out.Draw();
						// Only the first created stirrup is returned and kept; the copies in the
						// other sections are drawn but not stored.
						atype = true;
					}
					else
					{
						RCADRnfStir temp_str = (stirrupMode == DesignMode.Default2 ||
							stirrupMode == DesignMode.PinStirrup) ? rcad.Rcad.Stirrup(arStirrupParam, "SECT" + i.ToString()) :
							rcad.Rcad.StirrupRectangular(arStirrupParam, "SECT" + i.ToString());
						temp_str.Draw();
					}
					arStirrupParam.Remove("POINTS");
				}
			}
			return str_out;
		}
		/// <summary>
		/// Создание хомутов
		/// </summary>
		private void CreateStirrups()
		{
			// Stirrups fill the first StirrupPlacementCount slots and links follow them, so later
			// index-based lookups split the array at that count.
			arRnfStrMain = new RCADRnfStir[prRebarData.StirrupPlacementCount + prRebarData.LinkPlacementCount];
			for (int i = 0; i < prRebarData.StirrupPlacementCount; i++)
			{
				arRnfStrMain[i] = CreateStirrup(prRebarData.StirrupPlacements[i], arParStirr.StirrupLayoutMode);
			}
			for (int i = 0; i < prRebarData.LinkPlacementCount; i++)
			{
				// Links are always drawn in the Default2 shape, whatever layout mode the stirrups
				// use.
				arRnfStrMain[prRebarData.StirrupPlacementCount + i] = CreateStirrup(prRebarData.LinkPlacements[i], DesignMode.Default2);
			}
		}

		/// <summary>
		/// Задача распределенных но линейных объектов поперечной арматуры
		/// </summary>
		private void CreateStirrupZones()
		{
			// Beam length from the outer face of the first support to the outer face of the last
			// one. Example: axes at 0 and 6000 with widths 300 and 400 give 6000 + 200 - 0 + 150 =
			// 6350.
			double arMlLen = supportAxes[supportAxes.Count - 1].X + 0.5 * supportWidths[supportWidths.Length - 1] - supportAxes[0].X + 0.5 * supportWidths[0];	// length along the beam central line
			stirrupZones = new RCADRnfDistrLinearZone[arRnfStrMain.Length];
			for (int i = 0; i < arRnfStrMain.Length; i++)
			{
				SortedList arStirrupParam = new SortedList();
				TPA hathpoint = new TPA();
				long stirId = arRnfStrMain[i].ID;
				TPT anotherPT = new TPT(ptStart.X, ptStart.Y, ptStart.Z);
				// The zone line runs along the top of the stirrup, raised by the concrete cover,
				// from the view origin over the full beam length.
				anotherPT.AddVal(0, arRnfStrMain[i].GetBoundary().Max.Y + rcad.Pref.Convert(arParStirr.ConcreteCover, unit, outUnit), 0);
				hathpoint.Add(new TPT(anotherPT));
				anotherPT.AddVal(arMlLen, 0d, 0d);
				hathpoint.Add(new TPT(anotherPT));
				arStirrupParam.Add("BARID",		stirId);
				arStirrupParam.Add("BOUNDARY",	hathpoint);
				arStirrupParam.Add("VIEWTYPE",	EViewType.I_VIEW_X);
				double startX = ptStart.X;
				object zoneGroups = null;
				// Indexes below StirrupZones.Length take stirrup zone groups; higher indexes take
				// link zone groups, offset back to 0.
				if (i < prRebarData.StirrupZones.Length) zoneGroups = prRebarData.StirrupZones[i];
				else zoneGroups = prRebarData.LinkZones[i - prRebarData.StirrupZones.Length];
				// Zones are laid out from the view origin in X and converted from the input unit.
				RCADDistrZone[] zonArray = RcadConversion.REXAbsBeamReinforcement.BuildDistrZonesFromGroups(zoneGroups, rcad, startX, unit, outUnit);
				arStirrupParam.Add("ZONE", zonArray);
				stirrupZones[i] = rcad.Rcad.DistrLinearZone(arStirrupParam, "VIEW");
				stirrupZones[i].Draw();
			}
			// The beam table takes spacings from the first stirrup's zone groups; group i + 1
			// belongs to span i, so group 0 is not used here.
			for (int i = 0; i < arParGeom.spanCount; i++)
			{
				arParBeam[i].StirSpacing = new double[prRebarData.StirrupZones[0][i + 1].Length];
				arParBeam[i].SpacingNum = new int[prRebarData.StirrupZones[0][i + 1].Length];
				for (int j = 0; j < arParBeam[i].StirSpacing.Length; j++)
				{
					arParBeam[i].StirSpacing[j] = rcad.Pref.Convert(prRebarData.StirrupZones[0][i + 1][j].Spacing, unit, outUnit);
					// Stores intervals rather than bars: 11 stirrups in a zone give 10 spacings.
					arParBeam[i].SpacingNum[j] = prRebarData.StirrupZones[0][i + 1][j].BarCount - 1;
				}
			}
		}
		#endregion

	#region Вытянутые стержни
		/// <summary>
		/// Pulls bars out below the view in a fixed order: top, additional top, end-section,
		/// additional bottom, bottom. Each pull is placed against the boundary of the previous one,
		/// so they stack without overlapping.
		/// </summary>
		private void PullBars(SortedList param, double distance)
		{
			SortedList arBarParam = new SortedList();
			RCADRnfPullBar pull = null;
			RCADBoundary border = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			for (int i = 0; i < arRnfBarTop.Length; i++)
			{
				if (arRnfBarTop[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", (int)arRnfBarTop[i].ID);
					// Reads the position number given in CreateBarDescriptions; a missing key
					// unboxes null and throws.
					arBarParam.Add("POSITION", (int)param["UPBAR" + i.ToString()]);
					arBarParam.Add("DESCSIDE", ESide.TOP);
					arBarParam.Add("BYSIDE", true);
					arBarParam.Add("PULLSIDE", ESide.BOTTOM);
					arBarParam.Add("DISTANCE", distance);
					arBarParam.Add("BORDER", border);
					arBarParam.Add("HAVENUMBER", true);
					arBarParam.Add("BARCOUNT", topBarCount);
					pull = rcad.Rcad.PullBar(arBarParam, "VIEW");
					pull.Draw();
					border = pull.GetBoundary();
				}
			}
			// Additional groups use their own counts, unlike main groups, which all use the count
			// of group 0.
			for (int i = 0; i < arParAdditionalRebarTop.Length; i++)
			{
				if (arParAdditionalRebarTop[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", (int)arParAdditionalRebarTop[i].ID);
					arBarParam.Add("POSITION", (int)param["ADDUPBAR" + i.ToString()]);
					arBarParam.Add("DESCSIDE", ESide.TOP);
					arBarParam.Add("BYSIDE", true);
					arBarParam.Add("PULLSIDE", ESide.BOTTOM);
					arBarParam.Add("DISTANCE", distance);
					arBarParam.Add("BORDER", border);
					arBarParam.Add("HAVENUMBER", true);
					arBarParam.Add("BARCOUNT", addTopBarCounts[i]);
					pull = rcad.Rcad.PullBar(arBarParam, "VIEW");
					pull.Draw();
					border = pull.GetBoundary();
				}
			}
			if (shrinkBar != null)
			{
				arBarParam.Clear();
				arBarParam.Add("ID", (int)shrinkBar.ID);
				arBarParam.Add("POSITION", (int)param["SHRINKBAR"]);
				arBarParam.Add("DESCSIDE", ESide.BOTTOM);
				arBarParam.Add("BYSIDE", true);
				arBarParam.Add("PULLSIDE", ESide.BOTTOM);
				arBarParam.Add("DISTANCE", distance);
				arBarParam.Add("BORDER", border);
				arBarParam.Add("HAVENUMBER", true);
				arBarParam.Add("BARCOUNT", shrinkBarCount);
				pull = rcad.Rcad.PullBar(arBarParam, "VIEW");
				pull.Draw();
				border = pull.GetBoundary();
			}
			for (int i = 0; i < arParAdditionalRebarBot.Length; i++)
			{
				if (arParAdditionalRebarBot[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", (int)arParAdditionalRebarBot[i].ID);
					arBarParam.Add("POSITION", (int)param["ADDDOWNBAR" + i.ToString()]);
					arBarParam.Add("DESCSIDE", ESide.BOTTOM);
					arBarParam.Add("BYSIDE", true);
					arBarParam.Add("PULLSIDE", ESide.BOTTOM);
					arBarParam.Add("DISTANCE", distance);
					arBarParam.Add("BORDER", border);
					arBarParam.Add("HAVENUMBER", true);
					arBarParam.Add("BARCOUNT", addBottomBarCounts[i]);
					pull = rcad.Rcad.PullBar(arBarParam, "VIEW");
					pull.Draw();
					border = pull.GetBoundary();
				}
			}
			for (int i = 0; i < arRnfBarBot.Length; i++)
			{
				if (arRnfBarBot[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", (int)arRnfBarBot[i].ID);
					arBarParam.Add("POSITION", (int)param["DOWNBAR" + i.ToString()]);
					arBarParam.Add("DESCSIDE", ESide.BOTTOM);
					arBarParam.Add("BYSIDE", true);
					arBarParam.Add("PULLSIDE", ESide.BOTTOM);
					arBarParam.Add("DISTANCE", distance);
					arBarParam.Add("BORDER", border);
					arBarParam.Add("HAVENUMBER", true);
					arBarParam.Add("BARCOUNT", bottomBarCount);
					pull = rcad.Rcad.PullBar(arBarParam, "VIEW");
					pull.Draw();
					border = pull.GetBoundary();
				}
			}
		}

		/// <summary>
		/// Pulls each stirrup out of the main section, starting from that section's boundary and
		/// chaining on each previous pull.
		/// </summary>
		private void PullStirrups(SortedList param, double distance)
		{
			SortedList arBarParam = new SortedList();
			RCADBoundary border = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("SECT" + mainSectionIndex.ToString()));
			for (int i = 0; i < arRnfStrMain.Length; i++)
			{
				arBarParam.Clear();
				arBarParam.Add("ID", (int)arRnfStrMain[i].ID);
				arBarParam.Add("POSITION", (int)param["STIRRUP" + i.ToString()]);
				arBarParam.Add("DESCSIDE", ESide.BOTTOM);
				arBarParam.Add("BYSIDE", true);
				arBarParam.Add("PULLSIDE", ESide.BOTTOM);
				arBarParam.Add("DISTANCE", distance);
				arBarParam.Add("BORDER", border);
				arBarParam.Add("HAVENUMBER", true);
				// The bar count shown is the number of stirrups in the matching zone.
				arBarParam.Add("BARCOUNT", stirrupZones[i].Count());
				// In these two modes the first stirrup is pulled without any description. The
				// second is placed by an explicit offset rather than beside the previous pull,
				// moved down by its distance from the border bottom plus half its height, and
				// shows twice the zone count. It is shifted right by a quarter of its width only
				// in Default2.
				if (arParStirr.StirrupLayoutMode == DesignMode.Default2 || arParStirr.StirrupLayoutMode == DesignMode.ClosedStirrupGroups)
				{
					if (i == 0)
					{
						arBarParam.Add("HAVEDESCRIPTION", false);
						arBarParam.Add("SEGMENTDESCRIPTION", false);
					}
					else if (i == 1)
					{
						arBarParam["BYSIDE"] = false;
						arBarParam.Add("OFFSET", new TPT(arParStirr.StirrupLayoutMode == DesignMode.Default2 ? 0.25 * arRnfStrMain[i].GetWidth() : 0d,
							-(arRnfStrMain[i].GetBoundary().Min.Y - border.Min.Y + 0.5 * arRnfStrMain[i].GetHeight()), 0d));
						arBarParam["BARCOUNT"] = 2 * (int)arBarParam["BARCOUNT"];
					}
				}
				RCADRnfPullBar pull = rcad.Rcad.PullBar(arBarParam, "SECT" + mainSectionIndex.ToString());
				pull.Draw();
				// A copy of the pull boundary becomes the border for the next pull.
				border = new RCADBoundary(pull.GetBoundary().Min, pull.GetBoundary().Max);
			}
		}
		#endregion

	#region Опалубка и сечения
		/// <summary>
		/// Построение контура сечения, опалубки и сечений
		/// </summary>
		private void CreateSections()
		{
			// Converts the section outline; flanged sections get it rebuilt from its bounding box.
			sectionOutline = new TPA(rcad.Pref.Convert(arParGeom.outline, unit, outUnit));
			if (arParGeom.section != REX.DReinfBeam.eBeamSection.Rectangular)
			{
				flangeWidthRight = rcad.Pref.Convert(arParGeom.leftFlange, unit, outUnit);
				flangeWidthLeft = rcad.Pref.Convert(arParGeom.rightFlange, unit, outUnit);
				flangeHeight = rcad.Pref.Convert(arParGeom.flangeHeight, unit, outUnit);
				BuildFlangedOutline(ref sectionOutline, flangeWidthRight, flangeWidthLeft, flangeHeight);
			}
			// Closes the outline by repeating its first point.
			sectionOutline.Add(sectionOutline[0]);
			sectionHeight = sectionOutline.LenY;
			// The formwork has to be created first, because the section polylines read
			// supportAxes, supportWidths and spanLines, which it fills.
			CreateFormwork(out formwork, ptStart);
			double gap = rcad.Tool.OnScreenLen(15);
			double symbolSize = rcad.Tool.OnScreenLen(2.5 * rcad.Pref.Convert(rcad.Pref.Symbol.SectTxtSize, rcad.Pref.Unit.Work, outUnit));
			// Sections start one gap right of the formwork with spacing five gaps wide;
			// PlaceElement moves them again later.
			CreateSectionPolylines(out sections, new TPT(formwork.GetBoundary().Max.X + gap, 0, 0), 5 * gap, symbolSize);
		}

		/// <summary>
		/// Replaces the outline with an open eight-point polygon built from its bounding box. Up to
		/// flangeHeight above the bottom it keeps the box width; from there to the top it widens by
		/// leftWidth and rightWidth. Example: box 300 × 500, flangeHeight 350, both widths 200
		/// gives a 700-wide band from 350 to 500.
		/// </summary>
		public static void BuildFlangedOutline(ref TPA outline, double rightWidth, double leftWidth, double flangeHeight)
		{
			TPT min = new TPT(outline.Min);
			TPT max = new TPT(outline.Max);
			outline = new TPA();
			outline.Add(new TPT(min.X, min.Y, min.Z));
			outline.Add(new TPT(min.X, min.Y + flangeHeight, min.Z));
			outline.Add(new TPT(min.X - leftWidth, min.Y + flangeHeight, min.Z));
			outline.Add(new TPT(min.X - leftWidth, max.Y, min.Z));
			outline.Add(new TPT(max.X + rightWidth, max.Y, min.Z));
			outline.Add(new TPT(max.X + rightWidth, min.Y + flangeHeight, min.Z));
			outline.Add(new TPT(max.X, min.Y + flangeHeight, min.Z));
			outline.Add(new TPT(max.X, min.Y, min.Z));
		}

		public static bool IsFlagSet(bool[] flags, int index)
		{
			// A null flag array shows every section; an index past its end is hidden.
			if (flags == null) return true;
			return index < flags.Length && flags[index];
		}

		private bool IsSectionVisible(int index)
		{
			return IsFlagSet(arParGeom.spanFlags, index);
		}

		private void CreateSectionPolylines(out RCADPolyline[] polylines, TPT offset, double spacing, double symbolSize)
		{
			// Three slots per span. The outline is moved so its lower-left corner sits at the
			// origin plus spacing, then shifted by offset.
			polylines = new RCADPolyline[3 * arParGeom.spanCount];
			TPA outline = sectionOutline + new TPT(ptStart.X - sectionOutline.Min.X + spacing, ptStart.Y - sectionOutline.Min.Y, 0);
			outline += offset;
			outline.Z = 0;
			// Only visible sections advance the outline, so hidden ones leave no gap.
			TPT step = new TPT(outline.LenX + spacing, 0, 0);
			for (int i = 0; i < polylines.Length; i++)
			{
				if (IsSectionVisible(i))
				{
					polylines[i] = rcad.Acad.Polyline(outline, "SECT" + i.ToString());
					polylines[i].Draw();
					outline += step;
				}
			}
			sectionCutPoints = new TPA();
			for (int i = 0; i < arParGeom.spanCount; i++)
			{
				// Cut points sit symbolSize inside each support face and at mid-span. Example:
				// axis 0, support width 300, symbol 100 gives a left cut at X = 250.
				sectionCutPoints.Add(supportAxes[i] + new TPT(0.5 * supportWidths[i] + symbolSize, 0, 0));
				sectionCutPoints.Add(spanLines[i].Min + new TPT(0.5 * spanLines[i].LenX, 0, 0));
				sectionCutPoints.Add(supportAxes[i + 1] + new TPT(-0.5 * supportWidths[i + 1] - symbolSize, 0, 0));
				// Every span records the same section width and height, because all sections share
				// one outline.
				arParBeam[i].SectionWidth = outline.LenX;
				arParBeam[i].SectionHeight = outline.LenY;
			}
		}

		private void InitSectionFlags()
		{
			// Without flags every section is shown and mainSectionIndex keeps its default of 0.
			if (arParGeom.spanFlags == null)
			{
				arParGeom.spanFlags = new bool[3 * arParGeom.spanCount];
				for (int i = 0; i < arParGeom.spanFlags.Length; i++) arParGeom.spanFlags[i] = true;
				return;
			}
			bool found = false;
			// The loop stops after the first true flag, leaving mainSectionIndex on it; flags
			// {false, false, true} give 2.
			for (int i = 0; i < arParGeom.spanFlags.Length && !found; i++)
			{
				found = arParGeom.spanFlags[i];
				mainSectionIndex = i;
			}
			// When no flag is set, section 0 is turned on and becomes the main section, so at
			// least one section is always drawn.
			if (!found)
			{
				arParGeom.spanFlags[0] = true;
				mainSectionIndex = 0;
			}
		}

		/// <summary>
		/// Labels count only visible sections, so the letters run on with no gaps. Every third
		/// slot, the one near the right support, gets a reversed cut line.
		/// </summary>
		private void CreateSectionSymbols(double size)
		{
			double height = sectionOutline.LenY;
			int label = 0;
			for (int i = 0; i < sectionCutPoints.Count; i++)
			{
				if (sections[i] != null) CreateSectionSymbol(sectionCutPoints[i], sections[i], i, label++, height, size, (i + 1) % 3 == 0);
			}
		}

		/// <summary>
		/// Создание символа сечения на виде
		/// </summary>
		private RCADSymbolSection CreateSectionSymbol(TPT arrernPT, RCADPolyline arrern,
			int sectionIndex, int labelIndex, double arBndValue, double offset, bool last)
		{
			SortedList arStirrupParam = new SortedList();									// parameter_array
			TPA pt_array = new TPA();
			// The cut line runs from offset above the section height down to offset below the beam
			// bottom.
			pt_array.Add(arrernPT + new TPT(0, (arBndValue + offset), 0));
			pt_array.Add(arrernPT + new TPT(0, -offset, 0));
			if (last == true) pt_array.Reverse();
			arStirrupParam.Add("SECTIONPOINTS", pt_array);
			RCADBoundary sec_bnd = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("SECT" + sectionIndex.ToString()));
			// The label sits above the section group's boundary, centred on the section polyline.
			TPT p1 = new TPT(arrern.GetBoundary().Max.X - 0.5 * arrern.GetWidth(), sec_bnd.Max.Y + offset, sec_bnd.Max.Z);
			arStirrupParam.Add("DESCRIPTIONPOINT", p1);															// starting point for a text
			// Indexes 0 to 24 give the letters A to Y; from 25 the label is "A" plus (index - 25),
			// so 27 gives "A2".
			arStirrupParam.Add("LABEL", (labelIndex < 25) ? ((char)(65 + labelIndex)).ToString() : ("A" + (labelIndex - 25).ToString()));	// label
			// The symbol goes into the VIEW group and is linked to its section group.
			RCADSymbolSection section = rcad.Rcad.Section(arStirrupParam, "VIEW", "SECT" + sectionIndex.ToString());
			section.Draw();
			return section;
		}

		private void CreateFormwork(out RCADFormwork fw, TPT origin)
		{
			// Draws the elevation: left end edge, bottom and top lines of each span between
			// support faces, a symbol per support, right end edge, then the support axes.
			// supportPositions needs spanCount + 1 entries.
			fw = new RCADFormwork(rcad, "VIEW");
			double height = sectionOutline.LenY;
			REX.DReinfBeam.eBeamSupport[] supports = REX.DReinfBeam.SolradexBeamSupport.GetSupportTypeFromConnectionType((REX.DReinfBeam.TypeSupportConnect[])arParGeom.supportConnections);
			TPT halfWidth = null;
			double supportDepth = rcad.Tool.OnScreenLen(8);
			spanLines = new TPA[arParGeom.spanCount];
			supportAxes = new TPA();
			supportWidths = new double[arParGeom.supportWidths.Length];
			TPA edge = new TPA();
			TPT start = new TPT(origin);
			edge.Add(start);
			edge.Add(start + new TPT(0, height, 0));
			fw.AddPolyline(edge);
			int i = 0;
			// Each span line starts at the previous support's face, using the old halfWidth, and
			// ends at the current support's face after halfWidth is updated. Example: axes 0
			// (width 300) and 6000 (width 400) give a span from 150 to 5800.
			for (; i < arParGeom.supportPositions.Length; i++)
			{
				supportAxes.Add(new TPT(rcad.Pref.Convert(arParGeom.supportPositions[i], unit, outUnit), 0, 0));
				supportWidths[i] = rcad.Pref.Convert(arParGeom.supportWidths[i], unit, outUnit);
				if (i > 0)
				{
					spanLines[i - 1] = new TPA();
					spanLines[i - 1].Add(start + supportAxes[i - 1] + halfWidth);
				}
				halfWidth = new TPT(0.5 * supportWidths[i], 0, 0);
				if (i > 0)
				{
					spanLines[i - 1].Add(start + supportAxes[i] - halfWidth);
					fw.AddPolyline(spanLines[i - 1]);
					fw.AddPolyline(spanLines[i - 1] + new TPT(0, height, 0));
				}
				AddSupport(fw, supports[i], start + supportAxes[i], supportWidths[i], height, supportDepth, i, arParGeom.spanCount);
			}
			// The right end lies half the last support width past the last axis.
			ptEnd = new TPT(supportAxes[i - 1] + halfWidth);
			edge = new TPA();
			edge.Add(ptEnd);
			edge.Add(ptEnd + new TPT(0, height, 0));
			fw.AddPolyline(edge);
			// The formwork is drawn before the axes are added, because AddSupportAxes sizes them
			// from the VIEW boundary that includes it; the second Draw adds the axes.
			fw.Draw();
			AddSupportAxes(fw, supportAxes + start, supportWidths);
			fw.Draw();
		}

		private void AddSupportAxes(RCADFormwork fw, TPA axes, double[] widths)
		{
			// Dash-dot axis lines run 2.5 screen units beyond the view boundary at top and bottom;
			// zero-width supports get none.
			RCADBoundary viewBound = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			double overhang = rcad.Tool.OnScreenLen(2.5);
			for (int i = 0; i < axes.Count; i++)
			{
				if (arParGeom.supportWidths[i] != 0)
				{
					TPA axis = new TPA();
					axis.Add(new TPT(axes[i].X, viewBound.Min.Y - overhang, axes[i].Z));
					axis.Add(new TPT(axes[i].X, viewBound.Max.Y + overhang, axes[i].Z));
					fw.AddPolyline(axis, ELineType.ACAD_ISO10W100);
				}
			}
		}

		/// <summary>
		/// Plain line across the support width at the corner height.
		/// </summary>
		private void AddFreeEdge(RCADFormwork fw, TPT corner, double width)
		{
			TPA line = new TPA();
			line.Add(corner);
			line.Add(corner + new TPT(width, 0, 0));
			fw.AddPolyline(line);
		}

		/// <summary>
		/// U-shaped outline hanging depth from the corner; direction -1 draws below, 1 above.
		/// </summary>
		private void AddBeamSupport(RCADFormwork fw, TPT corner, double width, double depth, int direction)
		{
			TPA line = new TPA();
			line.Add(corner);
			line.Add(corner + new TPT(0, direction * depth, 0));
			line.Add(corner + new TPT(width, direction * depth, 0));
			line.Add(corner + new TPT(width, 0, 0));
			fw.AddPolyline(line);
		}

		/// <summary>
		/// Two vertical sides of length depth, plus a dashed line across their far ends that
		/// extends overhang past both sides.
		/// </summary>
		private void AddConnectedSupport(RCADFormwork fw, TPT corner, double width, double depth, double overhang, int direction)
		{
			TPA line = new TPA();
			line.Add(corner);
			line.Add(corner + new TPT(0, direction * depth, 0));
			fw.AddPolyline(line);
			line = new TPA();
			line.Add(corner + new TPT(width, direction * depth, 0));
			line.Add(corner + new TPT(width, 0, 0));
			fw.AddPolyline(line);
			line = new TPA();
			line.Add(corner + new TPT(-overhang, direction * depth, 0));
			line.Add(corner + new TPT(width + overhang, direction * depth, 0));
			fw.AddPolyline(line, ELineType.ACAD_ISO03W100);
		}

		/// <summary>
		/// Draws the face line, then a hatched rectangle depth deep starting one overhang away from
		/// the face. Its outline is drawn with open sides. Removing index 3 before index 0 keeps
		/// the indexes valid; point 3 is the right side's far end and point 0 the left side's.
		/// </summary>
		private void AddWallSupport(RCADFormwork fw, TPT corner, double width, double depth, double overhang, bool closeLeft, bool closeRight, int direction)
		{
			TPA line = new TPA();
			line.Add(corner);
			line.Add(corner + new TPT(width, 0, 0));
			fw.AddPolyline(line);
			line = new TPA();
			line.Add(corner + new TPT(0, direction * overhang + direction * depth, 0));
			line.Add(corner + new TPT(0, direction * overhang, 0));
			line.Add(corner + new TPT(width, direction * overhang, 0));
			line.Add(corner + new TPT(width, direction * overhang + direction * depth, 0));
			line.Add(line[0]);
			fw.AddHatch(line);
			line.RemoveAt(4);
			if (!closeRight) line.RemoveAt(3);
			if (!closeLeft) line.RemoveAt(0);
			fw.AddPolyline(line);
		}

		/// <summary>
		/// Zero or negative width draws nothing. The bottom gets a symbol chosen by support type,
		/// and unknown types draw nothing there. Only ConnectedBoth gets a connected symbol on top;
		/// every other type gets a plain top edge.
		/// </summary>
		private void AddSupport(RCADFormwork fw, REX.DReinfBeam.eBeamSupport supportType, TPT axis, double width, double height, double depth, int index, int lastIndex)
		{
			if (width <= 0) return;
			TPT corner = new TPT(axis);
			corner.X -= 0.5 * width;
			double overhang = rcad.Tool.OnScreenLen(2.5);
			// A raw value of 0 is treated the same as Free.
			if (supportType == REX.DReinfBeam.eBeamSupport.Free || (int)supportType == 0)
				AddFreeEdge(fw, corner, width);
			else if (supportType == REX.DReinfBeam.eBeamSupport.Beam)
				AddBeamSupport(fw, corner, width, depth, -1);
			else if (supportType == REX.DReinfBeam.eBeamSupport.Connected || supportType == REX.DReinfBeam.eBeamSupport.ConnectedBoth)
				AddConnectedSupport(fw, corner, width, depth, overhang, -1);
			else if (supportType == REX.DReinfBeam.eBeamSupport.NotConnected)
				AddWallSupport(fw, corner, width, depth, overhang, index != 0, index != lastIndex, -1);
			corner.Y += height;
			if (supportType != REX.DReinfBeam.eBeamSupport.ConnectedBoth)
			{
				AddFreeEdge(fw, corner, width);
				return;
			}
			AddConnectedSupport(fw, corner, width, depth, overhang, 1);
		}
		#endregion

	#region Размеры
		/// <summary>
		/// Размеры ширины сечений
		/// </summary>
		private void CreateSectionWidthDimensions()
		{
			// Puts a width dimension along the bottom of each visible section. Flanged sections
			// first get a row with the flange widths, separated when both exist, then a new row
			// with the web width between the flanges. Example: 700 top with 200 flanges gives 200
			// and 200, then 300.
			SortedList arBarParam = new SortedList();
			RCADBoundary fw_bnd = null; RCADVector ddd = null;
			RCADDimension dimension = null;
			bool flanged = arParGeom.section != REX.DReinfBeam.eBeamSection.Rectangular;
			for (int kk = 0; kk < sections.Length; kk++)
			{
				if (sections[kk] != null)
				{
					arBarParam.Clear();
					fw_bnd = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("SECT" + kk.ToString()));
					ddd = new RCADVector(fw_bnd.Min, new TPT(sections[kk].GetBoundary().Max.X, fw_bnd.Min.Y, fw_bnd.Min.Z));
					arBarParam.Add("VECTOR", ddd);
					dimension = rcad.Acad.Dimension(arBarParam, "SECT" + kk.ToString());					// create a dimension object
					if (flanged == true)
					{
						if (flangeWidthLeft > 0)
						{
							dimension.Add(sections[kk].GetBoundary().Min); dimension.Add(sections[kk].GetBoundary().Min + new TPT(flangeWidthLeft, 0, 0));
						}
						//
						if (flangeWidthRight > 0)
						{
							if (flangeWidthLeft > 0) dimension.Add(EDimCtrl.SPACE);
							dimension.Add(sections[kk].GetBoundary().Max - new TPT(flangeWidthRight, 0, 0));
							dimension.Add(sections[kk].GetBoundary().Max);
						}
						dimension.Add(EDimCtrl.NEWLINE);
					}
					dimension.Add(sections[kk].GetBoundary().Min + new TPT(flanged == true ? flangeWidthLeft : 0, 0, 0));
					dimension.Add(sections[kk].GetBoundary().Max - new TPT(flanged == true ? flangeWidthRight : 0, 0, 0));
					dimension.Draw();
				}
			}
		}

		/// <summary>
		/// Размеры пролетов и опор на виде
		/// </summary>
		private void CreateSpanDimensions()
		{
			// Draws the dimension below the view. Row one chains the formwork ends and every span
			// end point where X changes, so the coincident faces of zero-width supports appear
			// once; row two chains the support axes.
			SortedList arBarParam = new SortedList();					// parameter_array
			RCADVector ddd = new RCADVector(new TPT(ptStart.X, rBoundSec.Min.Y, ptStart.Z),
				new TPT(ptEnd.X, rBoundSec.Min.Y, ptEnd.Z));
			arBarParam.Add("VECTOR", ddd);

			RCADDimension dimension = rcad.Acad.Dimension(arBarParam, "VIEW");				// create a dimension object
			dimension.Add(ptStart);																// edge of the formwork
			double lastX = ptStart.X;
			for (int x = 0; x < spanLines.Length; x++)												// place dimension chains
			{
				for (int y = 0; y < spanLines[x].Count; y++)
				{
					if (spanLines[x][y].X != lastX)
					{
						lastX = spanLines[x][y].X;
						dimension.Add(spanLines[x][y]);
					}
				}
			}
			if (ptEnd.X != lastX) dimension.Add(ptEnd);
			dimension.Add(EDimCtrl.NEWLINE);														// transfer to another line
			for (int x = 0; x < supportAxes.Count; x++)
			{
				dimension.Add(supportAxes[x]);
			}
			dimension.Draw();
		}

		/// <summary>
		/// Создание размеров высоты сечений
		/// </summary>
		private void CreateSectionHeightDimensions()
		{
			// Vertical dimension on the right of each visible section: flanged sections first
			// measure from the flange step to the top, then the full height.
			for (int i = 0; i < sections.Length; i++)
			{
				if (sections[i] != null)
				{
					SortedList arBarParam = new SortedList();										// array parameter
					RCADBoundary sec_bnd = sections[i].GetBoundary();
					RCADVector ddd = new RCADVector(new TPT(sec_bnd.Max.X, sec_bnd.Min.Y, sec_bnd.Min.Z), sec_bnd.Max);
					arBarParam.Add("VECTOR", ddd);

					RCADDimension dimension = rcad.Acad.Dimension(arBarParam, "SECT" + i.ToString());		// create a new dimension
					if (arParGeom.section != REX.DReinfBeam.eBeamSection.Rectangular)
					{
						dimension.Add(sec_bnd.Min + new TPT(0, flangeHeight, 0));
						dimension.Add(sec_bnd.Max);
						dimension.Add(EDimCtrl.NEWLINE);
					}
					dimension.Add(sec_bnd.Min);
					dimension.Add(sec_bnd.Max);
					dimension.Draw();
				}
			}
		}
		#endregion

	#region Сечение путями и рисование таблиц по раскладке арматуры
		/// <summary>
		/// Определения размера секции для таблиц
		/// </summary>
		/// <param name="a"></param>
		/// <returns></returns>
		private RCADBoundary SecDescPlaceBoundary(double a)
		{
			// Draws the main section's symbol only to measure the VIEW boundary with it in place,
			// then deletes it; the symbol is in VIEW, so the boundary grows by its height.
			RCADSymbolSection sec_temp = CreateSectionSymbol(
				sectionCutPoints[mainSectionIndex], sections[mainSectionIndex], mainSectionIndex, 0,
				sections[mainSectionIndex].GetHeight(), a, false);
			RCADBoundary viewBound = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			rcad.Trash.Delete(sec_temp.ID);
			return viewBound;
		}
		/// <summary>
		/// Расчет ширины описания стержня
		/// </summary>
		/// <returns></returns>
		private double MeasureBarDescriptionWidth()
		{
			// Draws a throwaway 2000-long bar with the first database diameter and a sample
			// description with ten bars, keeps the description's width, and deletes both objects.
			SortedList arBarParam = new SortedList();						// parameter_array
			TPA pt_array = new TPA();
			pt_array.Add(new TPT(0, 0, 0));
			pt_array.Add(new TPT(2000, 0, 0));
			arBarParam.Add("POINTS", pt_array);													// temporary bar
			arBarParam.Add("ONAXIS", true);														// temporary bar
			arBarParam.Add("DIAMETER", rcad.Pref.Convert(DbBars[0].Diameter, EUnit.MM, outUnit));	// diameter
			arBarParam.Add("STEEL", DbBars[0].Steel);											// steel
			//
			RCADRnfBar rnf_str = rcad.Rcad.Bar(arBarParam);			// create rebar object
			rnf_str.Draw();
			arBarParam.Clear();																	// clear arBarParam not to mix
			pt_array = new TPA();
			pt_array.Add(new TPT(1000, 100, 0));
			pt_array.Add(new TPT(1000, 600, 0));
			pt_array.Add(new TPT(1000 + rcad.Tool.OnScreenLen(10), 600, 0));
			arBarParam.Add("POINTS", pt_array);													// points of temporary description
			arBarParam.Add("ID", rnf_str.ID);													// identifier
			arBarParam.Add("POSITIONCOUNT", true);												// number of repetitions has to be displayed
			arBarParam.Add("POSITIONNUMBER", 1);
			arBarParam.Add("TEXTPOSITION", 3);
			arBarParam.Add("DIAMETERHAVE", true);												// diameter
			arBarParam.Add("BARNUMHAVE", true);
			arBarParam.Add("BARNUM", 10);
			arBarParam.Add("STEELHAVE", true);													// steel_class
			RCADRnfBarDescription po_temp = rcad.Rcad.BarDescription(arBarParam);
			po_temp.Draw();
			double arMlLen = po_temp.GetBoundary().LenX;													// fixing X-dimension of the description
			rcad.Trash.Delete(po_temp.ID);															// deleting actual description
			rcad.Trash.Delete(rnf_str.ID);															// delete actual bar
			return arMlLen;																		// возвращаем размер описания
		}
		/// <summary>
		/// Создание менеджеров описаний для сечений и вида
		/// </summary>
		private void CreateDescriptionManagers()
		{
			SortedList arBarParam = new SortedList();													// parameter_array
			RCADBoundary fw_bnd = null;
			double arMlLen = rcad.Tool.OnScreenLen(2.5);
			double temp_e = rcad.Tool.OnScreenLen(10);
			// One manager per section slot, framed by that section group's boundary.
			arValStatis = new RCADDescriptionManager[sections.Length];
			for (int i = 0; i < arValStatis.Length; i++)
			{
				arBarParam.Clear();
				fw_bnd = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("SECT" + i.ToString()));
				arBarParam.Add("SCALE", rcad.Pref.Scale);
				arBarParam.Add("TABLETSPACING", arMlLen);
				arBarParam.Add("TABLETSHIFT", temp_e);
				arBarParam.Add("XRIGHT", fw_bnd.Max.X);
				arBarParam.Add("UPRIGHT", fw_bnd.Max.Y);
				arBarParam.Add("LOWRIGHT", fw_bnd.Min.Y);
				arBarParam.Add("XLEFT", fw_bnd.Min.X);
				arBarParam.Add("UPLEFT", fw_bnd.Max.Y);
				arBarParam.Add("LOWLEFT", fw_bnd.Min.Y);
				arValStatis[i] = rcad.Rcad.DescriptionManager(arBarParam, "SECT" + i.ToString());
			}
			// View strips are at least twice the measured description width. Example: view 12000,
			// width 1500 gives four strips of 3000; a view narrower than one strip still gets one
			// manager.
			double temp_a = 2 * MeasureBarDescriptionWidth();
			fw_bnd = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			double pak = fw_bnd.LenX;																	// length of the view
			//
			int managerCount = Math.Max((int)(pak / temp_a), 1);
			n_valStatis = new RCADDescriptionManager[managerCount];
			temp_a = pak / managerCount;
			// Vertical offsets alternate between neighbouring strips so their descriptions are
			// staggered; the start is chosen by parity, so the last strip always gets the shift.
			bool shifted = (managerCount % 2) == 0;
			// Reads the BAR distance from the first section manager, so at least one section slot
			// must exist.
			double s_wid = arValStatis[0].GetDist("BAR");				// width of description
			for (int i = 0; i < n_valStatis.Length; i++)
			{
				double managerMinX = fw_bnd.Min.X + i * temp_a;
				double managerShiftY = shifted ? 0 : (0.5 * s_wid + arMlLen * rcad.Pref.ScaleFactor);		// shift in -Y
				shifted = !shifted;
				arBarParam.Clear();
				arBarParam.Add("SCALE", rcad.Pref.Scale);
				arBarParam.Add("TABLETSPACING", arMlLen);
				arBarParam.Add("TABLETSHIFT", temp_e);
					arBarParam.Add("XRIGHT",   (managerMinX      + temp_a));
					arBarParam.Add("UPRIGHT",  (rBoundSec.Max.Y  + managerShiftY));
					arBarParam.Add("LOWRIGHT", (fw_bnd.Min.Y     - managerShiftY));
					//
					arBarParam.Add("XLEFT",    managerMinX);
					arBarParam.Add("UPLEFT",   (rBoundSec.Max.Y  + managerShiftY));
					arBarParam.Add("LOWLEFT",  (fw_bnd.Min.Y     - managerShiftY));
				n_valStatis[i] = rcad.Rcad.DescriptionManager(arBarParam, "VIEW");
			}
		}
		/// <summary>
		/// Выбор менеджера описаний и стороны размещения описания стержня
		/// </summary>
		private int FindDescriptionManager(long barId, double segmentPosition, int segmentNumber, bool isTop, out ESide side)
		{
			// Finds the point on the bar at the given segment and relative position, then picks
			// the view strip that contains its X, with the left edge inside and the right edge
			// outside.
			RebarEntity calculator = new RebarEntity(rcad, barId);
			TPT p = calculator.GetCoverPoint(segmentNumber, segmentPosition);
			int managerIndex = 0;
			side = ESide.TOP_RIGHT;
			for (int i = 0; i < n_valStatis.Length; i++)
			{
				if (p.X >= n_valStatis[i].XInitLeft && p.X < n_valStatis[i].XInitRight)
				{
					managerIndex = i;
					// Strips after the first take side code 2 for top or 4 for bottom. In the
					// first strip a point nearer the left edge takes 8 or 6 instead. If no strip
					// contains the point, strip 0 with TOP_RIGHT is returned.
					if (i > 0)
					{
						side = (ESide)(isTop ? 2 : 4);
						break;
					}
					if (Math.Abs(p.X - n_valStatis[i].XInitLeft) < Math.Abs(p.X - n_valStatis[i].XInitRight))
					{
						side = (ESide)(isTop ? 8 : 6);
						break;
					}
					side = (ESide)(isTop ? 2 : 4);
					break;
				}
			}
			return managerIndex;
		}
		#endregion

		#region Раскладка арматуры по секциям
		/// <summary>
		/// Bar descriptions run before stirrups so position numbers continue without a break; the
		/// point and zone descriptions then read the numbers stored in param. Returns the last
		/// number used.
		/// </summary>
		private int CreateTables(int StirPosnCnt, ref SortedList param)
		{
			StirPosnCnt = CreateBarDescriptions(StirPosnCnt, ref param);
			StirPosnCnt = CreateStirrupDescriptions(StirPosnCnt, ref param);
			CreatePointDistributionDescriptions(param);
			CreateStirrupZoneDescriptions(param);
			return StirPosnCnt;
		}

		private void CreateStirrupZoneDescriptions(SortedList param)
		{
			SortedList arBarParam = new SortedList();
			RCADBoundary viewBound = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			// Every zone description goes to the last view manager, starting below the view by
			// half that manager's DISTRIBUTION distance.
			double shift = 0.5 * n_valStatis[0].GetDist("DISTRIBUTION", 0);
			for (int i = 0; i < stirrupZones.Length; i++)
			{
				if (stirrupZones[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", stirrupZones[i].ID);
					arBarParam.Add("PLACEMENT", ESide.BOTTOM_RIGHT);
					arBarParam.Add("STARTPOINT", new TPT(ptStart.X, viewBound.Min.Y - shift, ptStart.Z));
					arBarParam.Add("STYLE", 0);
					arBarParam.Add("POSITIONCOUNT", true);
					arBarParam.Add("POSITIONNUMBER", (int)param["STIRRUP" + i.ToString()]);
					arBarParam.Add("TEXTPOSITION", 3);
					arBarParam.Add("DIAMETERHAVE", true);
					arBarParam.Add("BARNUMHAVE", true);
					n_valStatis[n_valStatis.Length - 1].Create(EDescObj.VIEWDISTRIBUTION, arBarParam);
				}
			}
		}

		private void FillPointDistributionParams(ref SortedList arBarParam, RCADRnfDistrPtFreeBar bar, int position, ESide side, double bending, out int sectionIndex)
		{
			FillPointDistributionParams(ref arBarParam, bar, position, side, bending, 0, out sectionIndex);
		}

		/// <summary>
		/// Replaces arBarParam with a new list. The section index is parsed from the group name, so
		/// "SECT4" gives 4. Top placements start at the section's top edge and the others at its
		/// bottom edge.
		/// </summary>
		private void FillPointDistributionParams(ref SortedList arBarParam, RCADRnfDistrPtFreeBar bar, int position, ESide side, double bending, double shiftX, out int sectionIndex)
		{
			arBarParam = new SortedList();
			arBarParam.Add("ID", bar.ID);
			arBarParam.Add("PLACEMENT", side);
			arBarParam.Add("BENDING", bending);
			string group = rcad.Trash.GetName(bar.ID);
			sectionIndex = int.Parse(group.Substring("SECT".Length, group.Length - "SECT".Length));
			if (side == ESide.TOP_LEFT || side == ESide.TOP_RIGHT)
				arBarParam.Add("STARTPOINT", new TPT(bar.Points[0].X + shiftX, sections[sectionIndex].GetBoundary().Max.Y, sections[sectionIndex].GetBoundary().Max.Z));
			else
				arBarParam.Add("STARTPOINT", new TPT(bar.Points[0].X + shiftX, sections[sectionIndex].GetBoundary().Min.Y, sections[sectionIndex].GetBoundary().Min.Z));
			arBarParam.Add("POSITIONCOUNT", false);
			arBarParam.Add("POSITIONNUMBER", position);
			arBarParam.Add("TEXTPOSITION", RCADDescriptionManager.TablePosition(side));
			arBarParam.Add("DIAMETERHAVE", true);
			arBarParam.Add("BARNUMHAVE", true);
			arBarParam.Add("STYLE", 3);
			arBarParam.Add("ORIENTATION", EDescDirection.HORIZONTAL);
		}

		private void CreatePointDistributionDescriptions(SortedList param)
		{
			SortedList arBarParam = null;
			double bending = rcad.Tool.OnScreenLen(5);
			int sectionIndex;
			for (int i = 0; i < topBarPoints.Length; i++)
			{
				if (topBarPoints[i] != null)
				{
					for (int j = 0; j < topBarPoints[i].Length; j++)
					{
						if (topBarPoints[i][j] != null)
						{
							FillPointDistributionParams(ref arBarParam, topBarPoints[i][j], (int)param["UPBAR" + i.ToString()], ESide.TOP_RIGHT, bending, out sectionIndex);
							// Each description goes to the manager of the section its distribution
							// belongs to.
							arValStatis[sectionIndex].Create(EDescObj.POINTDISTRIBUTION, arBarParam);
						}
					}
				}
			}
			if (shrinkBarPoints != null)
			{
				for (int i = 0; i < shrinkBarPoints.Length; i++)
				{
					if (shrinkBarPoints[i] != null)
					{
						// End-section descriptions start two screen units to the right so they
						// stay clear of the others.
						FillPointDistributionParams(ref arBarParam, shrinkBarPoints[i], (int)param["SHRINKBAR"], ESide.BOTTOM_RIGHT, bending, rcad.Tool.OnScreenLen(2), out sectionIndex);
						arValStatis[sectionIndex].Create(EDescObj.POINTDISTRIBUTION, arBarParam);
					}
				}
			}
			for (int i = 0; i < bottomBarPoints.Length; i++)
			{
				if (bottomBarPoints[i] != null)
				{
					for (int j = 0; j < bottomBarPoints[i].Length; j++)
					{
						if (bottomBarPoints[i][j] != null)
						{
							FillPointDistributionParams(ref arBarParam, bottomBarPoints[i][j], (int)param["DOWNBAR" + i.ToString()], ESide.BOTTOM_RIGHT, bending, out sectionIndex);
							arValStatis[sectionIndex].Create(EDescObj.POINTDISTRIBUTION, arBarParam);
						}
					}
				}
			}
			if (addTopBarPoints != null)
			{
				for (int i = 0; i < addTopBarPoints.Length; i++)
				{
					if (addTopBarPoints[i] != null)
					{
						for (int j = 0; j < addTopBarPoints[i].Length; j++)
						{
							if (addTopBarPoints[i][j] != null)
							{
								FillPointDistributionParams(ref arBarParam, addTopBarPoints[i][j], (int)param["ADDUPBAR" + i.ToString()], ESide.TOP_RIGHT, bending, out sectionIndex);
								arValStatis[sectionIndex].Create(EDescObj.POINTDISTRIBUTION, arBarParam);
							}
						}
					}
				}
			}
			if (addBottomBarPoints != null)
			{
				for (int i = 0; i < addBottomBarPoints.Length; i++)
				{
					if (addBottomBarPoints[i] != null)
					{
						for (int j = 0; j < addBottomBarPoints[i].Length; j++)
						{
							if (addBottomBarPoints[i][j] != null)
							{
								FillPointDistributionParams(ref arBarParam, addBottomBarPoints[i][j], (int)param["ADDDOWNBAR" + i.ToString()], ESide.BOTTOM_RIGHT, bending, out sectionIndex);
								arValStatis[sectionIndex].Create(EDescObj.POINTDISTRIBUTION, arBarParam);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Описания хомутов в сечении
		/// </summary>
		private int CreateStirrupDescriptions(int StirPosnCnt, ref SortedList param)
		{
			// Gives each stirrup a position number and a description in the main section. By
			// default the label sits on segment 3 at 0.4. The last stirrup, when end sections are
			// on, uses segment 0 at 0.5.
			SortedList arBarParam = new SortedList();
			double bending = rcad.Tool.OnScreenLen(5);
			for (int i = 0; i < arRnfStrMain.Length; i++)
			{
				if (arRnfStrMain[i] != null)
				{
					long MuRnflKey = arRnfStrMain[i].ID;
					int segmentNumber = 3;																// stirrup segment number for writing
					int nextPosition = StirPosnCnt + 1;
					double segmentPosition = 0.4;														// segment position
					if (arParShrink.EndSectionOn && i == arRnfStrMain.Length - 1)
					{
						segmentNumber = 0;
						segmentPosition = 0.5;
					}
					else
					{
						switch (arParStirr.StirrupLayoutMode)
						{
							// The first two stirrups share a number: stirrup 0 leaves the counter
							// unchanged. Example: starting at 5 both get 5 and the method returns
							// 5.
							case DesignMode.ClosedStirrupGroups:
								segmentPosition = (i == 0) ? 0.3 : 0.8;
								nextPosition = StirPosnCnt + ((i == 0) ? 0 : 1);
								break;
							case DesignMode.Default2:
								segmentNumber = (i == 0) ? 2 : 0;
								segmentPosition = (i == 0) ? 0.5 : 0.7;
								nextPosition = StirPosnCnt + ((i == 0) ? 0 : 1);
								// In Default2, description 0 uses the ID of stirrup 1 and
								// description 1 uses the ID of stirrup 0.
								MuRnflKey = arRnfStrMain[1 - i].ID;
								break;
						}

						// The first stirrup's ID and the layout mode go into every span's table
						// record.
						if (i == 0)
						{
							for (int j = 0; j < arParBeam.Length; j++)
							{
								arParBeam[j].StirId[0] = (int)MuRnflKey;
								arParBeam[j].StirType[0] = (int)arParStirr.StirrupLayoutMode;
							}
						}
					}
					arBarParam.Clear();
					arBarParam.Add("ID", MuRnflKey);
					arBarParam.Add("SEGMENTNUMBER", segmentNumber);
					arBarParam.Add("SEGMENTPOSITION", segmentPosition);
					arBarParam.Add("PLACEMENT", ESide.TOP_LEFT);
					arBarParam.Add("BENDING", bending);
					ass_mainReinForcementMainCnt(ref arBarParam, true, StirPosnCnt, -1, true, true,
						stirrupZones[i].Count(), true, false, 0, false);
					arValStatis[mainSectionIndex].Create(EDescObj.BAR, arBarParam);
					param.Add("STIRRUP" + i.ToString(), StirPosnCnt);
					StirPosnCnt = nextPosition;
				}
			}
			// The counter already points past the last number given, so the decrement returns the
			// last number used. Example: start 5, two stirrups in the default mode gives 5 and 6
			// and returns 6.
			StirPosnCnt--;
			return StirPosnCnt;
		}

		/// <summary>
		/// Описания продольной арматуры на виде
		/// </summary>
		private int CreateBarDescriptions(int StirPosnCnt, ref SortedList param)
		{
			// Gives each drawn bar group the next position number, picks a view strip and side for
			// its description, and records the number in param. Returns the next unused number.
			SortedList arBarParam = new SortedList();													// parameter_array
			double bending = rcad.Tool.OnScreenLen(5);
			double lastLen = rcad.Tool.OnScreenLen(10);
			int segmentNumber = 0;
			int managerIndex = 0;
			double segmentPosition = 0.1;
			ESide side = ESide.TOP;
			bool continuous;
			for (int i = 0; i < arRnfBarTop.Length; i++)
			{
				if (arRnfBarTop[i] == null) continue;
				arBarParam.Clear();
				arBarParam.Add("ID", arRnfBarTop[i].ID);
				// The segment label goes only on the first top group, and only when its entry in
				// arParBar.BottomBarStartOffsets is positive.
				segmentNumber = (i == 0 && arParBar.BottomBarStartOffsets[i] > 0) ? 1 : 0;
				arBarParam.Add("SEGMENTNUMBER", segmentNumber);
				arBarParam.Add("SEGMENTPOSITION", segmentPosition);
				managerIndex = FindDescriptionManager(arRnfBarTop[i].ID, segmentPosition, segmentNumber, true, out side);
				arBarParam.Add("PLACEMENT", side);
				arBarParam.Add("BENDING", bending);
				ass_mainReinForcementMainCnt(ref arBarParam, true, StirPosnCnt,
					RCADDescriptionManager.TablePosition(side), true, true,
					topBarCount, true, true, lastLen, true);
				n_valStatis[managerIndex].Create(EDescObj.BAR, arBarParam);
				param.Add("UPBAR" + i.ToString(), StirPosnCnt++);
			}
			// A single top group over several spans is recorded as one continuous bar for every
			// span; otherwise span j takes group j.
			continuous = arRnfBarTop.Length == 1 && arParBeam.Length > 1;
			for (int j = 0; j < arParBeam.Length; j++)
			{
				if (arRnfBarTop[continuous ? 0 : j] == null) continue;
				arParBeam[j].BarId[0] = (int)arRnfBarTop[continuous ? 0 : j].ID;
				arParBeam[j].BarContinuous[0] = continuous;
			}
			// Bottom groups are labelled near the end of their segment at 0.9, top groups near the
			// start at 0.1.
			segmentPosition = 0.9;
			for (int i = 0; i < arRnfBarBot.Length; i++)
			{
				if (arRnfBarBot[i] == null) continue;
				arBarParam.Clear();
				arBarParam.Add("ID", arRnfBarBot[i].ID);
				// The segment label goes only on the last bottom group, and only when its entry in
				// arParBar.TopBarEndOffsets is positive.
				segmentNumber = (i == arRnfBarBot.Length - 1 && arParBar.TopBarEndOffsets[i] > 0) ? 1 : 0;
				arBarParam.Add("SEGMENTNUMBER", segmentNumber);
				arBarParam.Add("SEGMENTPOSITION", segmentPosition);
				managerIndex = FindDescriptionManager(arRnfBarBot[i].ID, segmentPosition, segmentNumber, false, out side);
				arBarParam.Add("PLACEMENT", side);
				arBarParam.Add("BENDING", bending);
				ass_mainReinForcementMainCnt(ref arBarParam, true, StirPosnCnt,
					RCADDescriptionManager.TablePosition(side), true, true,
					bottomBarCount, true, true, lastLen, true);
				n_valStatis[managerIndex].Create(EDescObj.BAR, arBarParam);
				param.Add("DOWNBAR" + i.ToString(), StirPosnCnt++);
			}
			continuous = arRnfBarBot.Length == 1 && arParBeam.Length > 1;
			for (int j = 0; j < arParBeam.Length; j++)
			{
				if (arRnfBarBot[continuous ? 0 : j] == null) continue;
				arParBeam[j].BarId[1] = (int)arRnfBarBot[continuous ? 0 : j].ID;
				arParBeam[j].BarContinuous[1] = continuous;
			}
			if (shrinkBar != null)
			{
				arBarParam.Clear();
				arBarParam.Add("ID", shrinkBar.ID);
				segmentNumber = 0;
				arBarParam.Add("SEGMENTNUMBER", segmentNumber);
				segmentPosition = 0.25;
				arBarParam.Add("SEGMENTPOSITION", segmentPosition);
				managerIndex = FindDescriptionManager(shrinkBar.ID, segmentPosition, segmentNumber, true, out side);
				arBarParam.Add("PLACEMENT", side);
				arBarParam.Add("BENDING", bending);
				ass_mainReinForcementMainCnt(ref arBarParam, true, StirPosnCnt,
					RCADDescriptionManager.TablePosition(side), true, true,
					shrinkBarCount, true, true, lastLen, true);
				n_valStatis[managerIndex].Create(EDescObj.BAR, arBarParam);
				param.Add("SHRINKBAR", StirPosnCnt++);
			}
			for (int i = 0; i < arParAdditionalRebarTop.Length; i++)
			{
				if (arParAdditionalRebarTop[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", arParAdditionalRebarTop[i].ID);
					segmentNumber = (i == 0 && arParBar.AdditionalBottomBarStartOffsets[i] > 0) ? 1 : 0;
					arBarParam.Add("SEGMENTNUMBER", segmentNumber);
					segmentPosition = 0.75;
					arBarParam.Add("SEGMENTPOSITION", segmentPosition);
					managerIndex = FindDescriptionManager(arParAdditionalRebarTop[i].ID, segmentPosition, segmentNumber, true, out side);
					arBarParam.Add("PLACEMENT", side);
					arBarParam.Add("BENDING", bending);
					ass_mainReinForcementMainCnt(ref arBarParam, true, StirPosnCnt,
						RCADDescriptionManager.TablePosition(side), true, true,
						addTopBarCounts[i], true, true, lastLen, true);
					n_valStatis[managerIndex].Create(EDescObj.BAR, arBarParam);
					param.Add("ADDUPBAR" + i.ToString(), StirPosnCnt++);
					// The first additional top group goes into slot 2 of span 0; group i > 0 goes
					// into slot 3 of span i - 1, so group 2 lands in span 1.
					if (i == 0)
						arParBeam[0].BarId[2] = (int)arParAdditionalRebarTop[i].ID;
					else
						arParBeam[i - 1].BarId[3] = (int)arParAdditionalRebarTop[i].ID;
				}
			}
			for (int i = 0; i < arParAdditionalRebarBot.Length; i++)
			{
				if (arParAdditionalRebarBot[i] != null)
				{
					arBarParam.Clear();
					arBarParam.Add("ID", arParAdditionalRebarBot[i].ID);
					// Only the middle group, index (Length - 1) / 2, can take segment 1; with
					// three groups that is index 1.
					segmentNumber = (i == (arParAdditionalRebarBot.Length - 1) / 2 && arParBar.AdditionalTopBarEndOffsets[i] > 0) ? 1 : 0;
					arBarParam.Add("SEGMENTNUMBER", segmentNumber);
					segmentPosition = 0.75;
					arBarParam.Add("SEGMENTPOSITION", segmentPosition);
					managerIndex = FindDescriptionManager(arParAdditionalRebarBot[i].ID, segmentPosition, segmentNumber, false, out side);
					arBarParam.Add("PLACEMENT", side);
					arBarParam.Add("BENDING", bending);
					ass_mainReinForcementMainCnt(ref arBarParam, true, StirPosnCnt,
						RCADDescriptionManager.TablePosition(side), true, true,
						addBottomBarCounts[i], true, true, lastLen, true);
					n_valStatis[managerIndex].Create(EDescObj.BAR, arBarParam);
					param.Add("ADDDOWNBAR" + i.ToString(), StirPosnCnt++);
					// Additional bottom group i fills slot 4 of span i while such a span exists.
					if (i < arParBeam.Length) arParBeam[i].BarId[4] = (int)arParAdditionalRebarBot[i].ID;
				}
			}
			return StirPosnCnt;
		}

		/// <summary>
		/// Заполнение параметров описания арматуры
		/// </summary>
		/// <param name="arBarParam"></param>
		/// <param name="arBoolVariable1"></param>
		/// <param name="arPlacementCount"></param>
		/// <param name="arfanPlacement"></param>
		/// <param name="arBoolVariable2"></param>
		/// <param name="arBoolVariable3"></param>
		/// <param name="arDiamCount"></param>
		/// <param name="arBoolVariable4"></param>
		/// <param name="arBoolVariable5"></param>
		/// <param name="arfanLengthCarry"></param>
		/// <param name="arBoolVariable6"></param>
		private void ass_mainReinForcementMainCnt(ref SortedList arBarParam,
			bool arBoolVariable1, int arPlacementCount, int arfanPlacement, bool arBoolVariable2,
			bool arBoolVariable3, int arDiamCount, bool arBoolVariable4, bool arBoolVariable5,
			double arfanLengthCarry, bool arBoolVariable6)
		{
			// Adds the shared description keys from the arguments; SortedList.Add throws on keys
			// already present, so callers clear the list first.
			arBarParam.Add("POSITIONCOUNT", arBoolVariable1);
			arBarParam.Add("POSITIONNUMBER", arPlacementCount);
			arBarParam.Add("TEXTPOSITION", arfanPlacement);													// text position
			arBarParam.Add("DIAMETERHAVE", arBoolVariable2);
			arBarParam.Add("BARNUMHAVE", arBoolVariable3);
			arBarParam.Add("BARNUM", arDiamCount);
			arBarParam.Add("STEELHAVE", arBoolVariable4);												// involve the class of steel
			arBarParam.Add("LASTLENHAVE", arBoolVariable5);
			arBarParam.Add("LASTLEN", arfanLengthCarry);
			arBarParam.Add("FORCENUM", arBoolVariable6);
		}
		#endregion

		#region Расчет элемента
		/// <summary>
		/// Создание описания элемента
		/// </summary>
		/// <param name="txt1"></param>
		/// <param name="tTxtSize"></param>
		private void CreateSecHeader(string txt1, double tTxtSize)
		{
			// Builds the header lines (name, prefixed position, prefixed quantity), skipping empty
			// ones. If a prefix lookup throws, the lines are rebuilt without prefixes.
			ArrayList arBarParam = new ArrayList();
			try
			{
				if (txt1.Length > 0)			arBarParam.Add(txt1);
				if (DrawingData.Position.Length > 0)         arBarParam.Add(RCADTXT.PositionPrefix() + DrawingData.Position);
				if (DrawingData.ElementQuantity > 0)     arBarParam.Add(RCADTXT.ElementQuantityPrefix() + (DrawingData.ElementQuantity).ToString());
			}
			catch
			{
				arBarParam.Clear();
				if (DrawingData.ElementName.Length > 0)		arBarParam.Add(DrawingData.ElementName);
				if (DrawingData.Position.Length > 0)         arBarParam.Add(DrawingData.Position);
				if (DrawingData.ElementQuantity > 0)     arBarParam.Add((DrawingData.ElementQuantity).ToString());
			}
			RCADBoundary viewBound = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			// Centred over the formwork, 37.5 plus the text size above the top of the view.
			TPT p2 = new TPT(formwork.GetBoundary().Min.X + 0.5 * formwork.GetWidth(), viewBound.Max.Y + 37.5 + tTxtSize, viewBound.Max.Z);
			SortedList arStirrupParam = new SortedList();										// parameter_array
			arStirrupParam.Add("TEXT", (string[])arBarParam.ToArray(typeof(string)));	// names
			arStirrupParam.Add("POINT", p2);									// starting point
			// Text size is 75 scaled by the drawing scale factor.
			arStirrupParam.Add("SIZE", 75 * rcad.Pref.ScaleFactor);									// size depending on the scale
			arStirrupParam.Add("FONT", "Arial"); // font
			arStirrupParam.Add("COLOR", (RBCTCOMSERVERLib.ERbctAcadColor)1);									// color
			headerText = rcad.Acad.Text(arStirrupParam, "VIEW");
			headerText.Draw();
		}
		/// <summary>
		/// Задача спецификации элемента
		/// </summary>
		/// <param name="p2"></param>
		/// <param name="firstPosition"></param>
		/// <param name="lastPosition"></param>
		/// <param name="elementId"></param>
		private void CreateRnfTable(TPT p2, int firstPosition, int lastPosition, int elementId)
		{
			// Uses the bar table for the position range unless an element was created, in which
			// case the type code is 31 or 34 depending on multi-member insert. The BAR range is
			// "first-last", for example "1-6".
			SortedList arBarParam = new SortedList();										// parameter_array
			arBarParam.Add("POINT", p2);																		// place
			ERnfTable tableType = ERnfTable.BAR;
			if (DrawingData.AddElem == true && elementId != 0)
			{
				tableType = (ERnfTable)(_mmInsert ? 31 : 34);
			}
			arBarParam.Add("TYPE", tableType);
			if (tableType == ERnfTable.BAR)
			{
				arBarParam.Add("REFRESH", !rcad.Pref.RBCR.LocalTable);											// refresh
				arBarParam.Add("RANGE", firstPosition.ToString() + "-" + lastPosition.ToString());			// range of positions
			}
			else if (tableType == ERnfTable.BEAM)
			{
				if (elementId != 0) arBarParam.Add("OBJECTS", new long[] { elementId });
				arBarParam.Add("REFRESH", true);																// refresh
			}
			else if (tableType == ERnfTable.BAR_ELEMENT)
			{
				if (elementId != 0) arBarParam.Add("OBJECTS", new long[] { elementId });
				arBarParam.Add("REFRESH", !rcad.Pref.RBCR.LocalTable);											// refresh
			}
			rnfTable = rcad.Rcad.Table(arBarParam);
			rnfTable.Draw();
		}

		/// <summary>
		/// Задача положения сечений рядом с видом
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		private void PlaceElement(double a, out TPT b)
		{
			// Moves each visible section group to a distance a right of the previous boundary,
			// starting from the view, so the sections line up to its right. b is set to the main
			// section's lower-left corner lowered by a.
			RCADBoundary sec_bnd = rcad.Tool.Boundary(rcad.Trash.GetIdsByName("VIEW"));
			b = new TPT();
			for (int i = 0; i < sections.Length; i++)
			{
				if (sections[i] != null)
				{
					long[] sectionObjects = rcad.Trash.GetIdsByName("SECT" + i.ToString());
					RCADBoundary fw_bnd_1 = rcad.Tool.Boundary(sectionObjects);
					RCADVector displacement = new RCADVector(sec_bnd.Max.X - fw_bnd_1.Min.X + a, 0, 0);
					rcad.Tool.MoveObject(sectionObjects, displacement);
					sec_bnd = rcad.Tool.Boundary(sectionObjects);
					if (i == mainSectionIndex) b.Set(sec_bnd.Min.X, sec_bnd.Min.Y - a, sec_bnd.Min.Z);
				}
			}
		}
		/// <summary>
		/// Задача объекта элемента для спецификации
		/// </summary>
		/// <param name="txt1"></param>
		/// <param name="txt2"></param>
		/// <returns></returns>
		private int CreateElementDesignate(string txt1, string txt2)
		{
			// An element ID of 0 means no element was created; the spec step is then skipped and 0
			// reaches CreateRnfTable.
			int elementId = rcad.Tool.steelDraw.CreateElementWithMultiplier(txt1, DrawingData.ElementQuantity);
			if (elementId == 0) return elementId;
			SortedList elementParam = new SortedList();
			elementParam.Add("TYPE", ERnfTable.BEAM);
			for (int i = 0; i < arParGeom.spanCount; i++)
			{
				// Span rows are named with the base text and the span number, for example "B1.1",
				// "B1.2".
				arParBeam[i].Name = txt2 + "." + (i + 1).ToString();
				arParBeam[i].Quantity = DrawingData.ElementQuantity;
				arParBeam[i].Remarks = "Beam no. " + (i + 1).ToString();
			}
			elementParam.Add("ADD_DATA", arParBeam);
			if (_drawReinforcement == true)
			{
				rcad.Tool.steelDraw.WriteTableData(elementId, elementParam);
			}
			rcad.Tool.steelDraw.AddElementsToActiveGroup(new int[] { elementId });
			// Every object in Trash becomes a member of the element, so this has to run after all
			// drawing objects exist.
			rcad.Tool.steelDraw.AddMembers(elementId, rcad.Trash.GetIds());
			return elementId;
		}
		#endregion
		#endregion
		#endregion

		/// <summary>
		/// Group names that match the literal strings passed to Trash in this class.
		/// </summary>
		private struct SectionNames
		{
			public const string SectionPrefix = "SECT";
			public const string ViewName = "VIEW";
			public const string TableName = "TABLE";
		}

		/// <summary>
		/// param key prefixes; the group index is appended, for example "UPBAR0", and SHRINKBAR is
		/// used alone.
		/// </summary>
		private struct BarLabelNames
		{
			public const string TopBarKey = "UPBAR";
			public const string BottomBarKey = "DOWNBAR";
			public const string AdditionalTopBarKey = "ADDUPBAR";
			public const string AdditionalBottomBarKey = "ADDDOWNBAR";
			public const string ShrinkBarKey = "SHRINKBAR";
			public const string StirrupKey = "STIRRUP";
		}

		/// <summary>
		/// Keys the constructor reads from its parameter list.
		/// </summary>
		public struct ParameterKeys
		{
			public const string GeometryParamKey = "GEOMPARAM";
			public const string StirrupParamKey = "STIRPARAM";
			public const string BarParamKey = "BARPARAM";
			public const string ShrinkParamKey = "SHRINKPARAM";
			public const string SteelParamKey = "STEELPARAM";
			public const string ReinforcementKey = "REINFOBJ";
			public const string DrawingDataKey = "DRAWINGDATA";
			public const string BarDatabaseKey = "BARDBASE";
		}
	}
}
