#region Dependences
using System.Linq;
using REX.Common.Geometry;
using REX.ContentGenerator;
using REX.DReinfFootingSpread;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Rcad.Common;

using FootingReinforcement;
using Measurement;
using DrawingOptions;
#endregion

using RexExtensions;
namespace FootingSpreadRebar {
	internal partial class FootingReinforcementExtension : REX.Common.REXExtensionObject, IExportCommand {
        /// <summary>
        /// Method that fills the section data of the footing and of the column.
        /// </summary>
        /// <param name="parameters">vector that contains all the parameters needed for the construction of the footing.</param>
        /// <param name="outline">Data for the footing outline.</param>
        /// <param name="Data">Contains all the data from the User Interface.</param>
        private void FillFootingSection(ref GenerationContext parameters, ref FootingOutline outline, ExtensionHost Data) {
			// The four UI groups are read under local names that differ from their property names.
			// The names below follow those locals, not the meaning of the values.
			FootingReinforcementData.SpacingParams UI_inferior = Data.GetData().Spacing;
			FootingReinforcementData.BottomBarParams UI_interior = Data.GetData().BottomBars;
			FootingReinforcementData.TopBarParams UI_lateral = Data.GetData().TopBars;
			FootingReinforcementData.StirrupParams UI_superior = Data.GetData().Stirrups;
			DataGeometry dataGeometry = Data.GetData().Geometry;

			// The inferior cover starts from the top-bar cover. Each enabled option below can only
			// lower it, so it ends as the minimum of the enabled values. For example, covers of 75
			// and 50 with a trapezoid give 50.
			double lateralMaxLen = UI_lateral.Cover;

			if (UI_interior.IsTrapezoid == true) {
				lateralMaxLen = REXGeomUtilityBase.MinVal(new double[] { lateralMaxLen, UI_interior.Cover });
			}
			if (UI_superior.IsAutoSpacing == true) {
				lateralMaxLen = REXGeomUtilityBase.MinVal(new double[] { lateralMaxLen, UI_superior.MinSpacing });
			}
			if (UI_inferior.IsStandard == true) {
				lateralMaxLen = REXGeomUtilityBase.MinVal(new double[] { lateralMaxLen, UI_inferior.CoverLimit });
			}

			// The catalog is searched for the nearest named distance. When nothing matches, a new
			// distance named from the value itself is used, so inferior is never null when it
			// reaches SetCovers.
			var inferior = Data.GetData().FindNearestHook(Data.GetData().Catalog.GetDistances(), lateralMaxLen);
			if (inferior == null) {
				inferior = new NamedDistance(BuildCoverParameterName(lateralMaxLen), lateralMaxLen);
			}

			var lateral = new NamedDistance(BuildCoverParameterName(UI_lateral.Cover), UI_lateral.Cover);
			if (UI_lateral.HookChoice != null) {
				// A chosen distance with an empty name gets a generated name before it is used.
				// This way every distance handed to ElementCounter carries a name.
				if (UI_lateral.HookChoice.GetName() == "") {
					UI_lateral.HookChoice.SetName(BuildCoverParameterName(UI_lateral.HookChoice.distance));
				}
				lateral = UI_lateral.HookChoice;
			}

			var interior = new NamedDistance(BuildCoverParameterName(UI_interior.Cover), UI_interior.Cover);
			if (UI_interior.HookChoice != null) {
				if (UI_interior.HookChoice.GetName() == "") {
					UI_interior.HookChoice.SetName(BuildCoverParameterName(UI_interior.HookChoice.distance));
				}
				interior = UI_interior.HookChoice;
			}
			// The order here is inferior, interior, lateral; the last two slots are left null.
			ElementCounter.SetCovers(inferior, interior, lateral, null, null);

			// Each of the four distances below defaults to a value from the UI. It is replaced by
			// the matching hook choice when one is set, using the same naming rule as above.
			var inferior_lateralLen = new NamedDistance(BuildCoverParameterName(UI_lateral.Spacing), UI_lateral.Spacing);
			if (UI_lateral.SecondaryHookChoice != null) {
				if (UI_lateral.SecondaryHookChoice.GetName() == "") {
					UI_lateral.SecondaryHookChoice.SetName(BuildCoverParameterName(UI_lateral.SecondaryHookChoice.distance));
				}
				inferior_lateralLen = UI_lateral.SecondaryHookChoice;
			}

			var inferior_lateralDist = new NamedDistance(BuildCoverParameterName(UI_lateral.Length), UI_lateral.Length);
			if (UI_lateral.ExtraHookChoice != null) {
				if (UI_lateral.ExtraHookChoice.GetName() == "") {
					UI_lateral.ExtraHookChoice.SetName(BuildCoverParameterName(UI_lateral.ExtraHookChoice.distance));
				}
				inferior_lateralDist = UI_lateral.ExtraHookChoice;
			}

			var superior_lateralLen = new NamedDistance(BuildCoverParameterName(UI_interior.Spacing), UI_interior.Spacing);
			if (UI_interior.SecondaryHookChoice != null) {
				if (UI_interior.SecondaryHookChoice.GetName() == "") {
					UI_interior.SecondaryHookChoice.SetName(BuildCoverParameterName(UI_interior.SecondaryHookChoice.distance));
				}
				superior_lateralLen = UI_interior.SecondaryHookChoice;
			}

			var superior_lateralDist = new NamedDistance(BuildCoverParameterName(UI_interior.Length), UI_interior.Length);
			if (UI_interior.ExtraHookChoice != null) {
				if (UI_interior.ExtraHookChoice.GetName() == "") {
					UI_interior.ExtraHookChoice.SetName(BuildCoverParameterName(UI_interior.ExtraHookChoice.distance));
				}
				superior_lateralDist = UI_interior.ExtraHookChoice;
			}

			// These are registered in the same order for every footing, so the sequence
			// ElementCounter receives stays stable.
			ElementCounter.AddDistance(inferior_lateralLen);
			ElementCounter.AddDistance(inferior_lateralDist);
			ElementCounter.AddDistance(superior_lateralLen);
			ElementCounter.AddDistance(superior_lateralDist);

			var pointArray = dataGeometry.secionBot;
			// The bounding box of the bottom section is taken before orienting.
			// AlignSectionToBottom needs its first corner to pick the start point.
			var b = REXGeomUtilityBase.GetBoundaryBox(pointArray);
			// The element index is taken once per footing, before any section data is stored.
			parameters.ElementIndex = ElementCounter.NextIndex();
			parameters.BottomOrientation = REXGeomUtilityBase.OrientSection(pointArray);
			parameters.BottomSection = AlignSectionToBottom(pointArray, b);
			parameters.AdditionalHeight = dataGeometry.Hadd;

			pointArray = dataGeometry.secionTop;
			parameters.TopOrientation = REXGeomUtilityBase.OrientSection(pointArray);
			parameters.TopSection = ReversePointsIfNeeded(pointArray);

			// Both sections are rotated to their start point only after alignment and reversal.
			// Doing it earlier would let those steps move the start again.
			parameters.BottomSection = RotateToStartPoint(parameters.BottomSection);
			parameters.TopSection = RotateToStartPoint(parameters.TopSection);

			if (dataGeometry.typeFooting == REX.DReinfFootingSpread.TypeFooting.TRAPEZOID) {
				parameters.FootingType = FootingKind.Trapezoid; 
			} else {
				parameters.FootingType = FootingKind.Rectangular;
			}

			if (dataGeometry.typeColumn == REX.DReinfFootingSpread.TypeColumn.CIRCLE) {
				parameters.ColumnType = ColumnKind.Circle;
			} else if (dataGeometry.typeColumn == REX.DReinfFootingSpread.TypeColumn.OTHER) {
				parameters.ColumnType = ColumnKind.Other;
			} else {
				parameters.ColumnType = ColumnKind.Rectangular;
			}

			pointArray = dataGeometry.secionColumn;
			var d = REXGeomUtilityBase.GetBoundaryBox(pointArray);
			parameters.ColumnOrientation = REXGeomUtilityBase.OrientSection(pointArray);

			if (dataGeometry.typeColumn == REX.DReinfFootingSpread.TypeColumn.CIRCLE) {
				// A circular column is stored as one point: the centre of its bounding box in
				// plan, at the box's lower z (d[2]). Its size travels separately as ColumnRadius.
				// For example, a box from (0,0,0) to (4,6,...) gives (2,3,0).
				var circlePoint = new double[] { d[0] + ((d[3] - d[0]) / 2), d[1] + ((d[4] - d[1]) / 2), d[2] };
				if (parameters.ColumnType != ColumnKind.Other) {
					parameters.ColumnSection = circlePoint;
					parameters.ColumnRadius = dataGeometry.Rad;
				}
			} else {
				parameters.ColumnSection = ReversePointsIfNeeded(AlignSectionToTop(pointArray, d));
				// half the column's width along X, the side the export lays the tie's first leg on
				parameters.ColumnHalfWidth = (d[3] - d[0]) / 2;
			}

			// An empty column section is turned into null, so later code tests for null rather
			// than for length zero.
			if (parameters.ColumnSection.Length == 0) {
				parameters.ColumnSection = null;
			}
		}

		/// <summary>
		/// Method that orders the vector
		/// </summary>
		/// <param name="a">vector</param>
		/// <param name="b">limits</param>
		/// <returns>an ordered vector</returns>
		private double[] AlignSectionToBottom(double[] a, double[] b) {
			// The array holds points as flat x, y, z triples, and its length is expected to be a
			// multiple of three. If b is null or has five values or fewer, the result is an
			// all-zero array of the same length.
			int i = 0;
			var r = new double[a.Length];
			if (b != null && b.Length > 4) {
				// The reference point is the first corner of the bounding box (b[0], b[1], b[2]).
				var le1point1 = new double[] { b[0], b[1], b[2] };
				var le1point1_length = REXGeomUtilityBase.GetLength(le1point1);

				for (var aa = 0; aa < a.Length; aa++) {
					// The loop counter steps over a whole triple: two increments here and one in
					// the for statement.
					var pointArray = new double[] { a[aa++], a[aa++], a[aa] };
					var lengthPAport = REXGeomUtilityBase.GetLength(pointArray, le1point1);
					if (lengthPAport < le1point1_length) {
						// aa now points at the z value, so aa - 2 is the start of the triple. i
						// ends at the last point whose distance to the corner is below the
						// corner's distance from the origin. If no point qualifies, i stays 0 and
						// the order is unchanged.
						i = aa - 2;
					}
				}

				var cont = -1;
				// The points are copied from i to the end, then from the start up to i, which
				// rotates the point list without reversing it. For example, with points P0 P1 P2
				// and i = 3, the result is P1 P2 P0.
				for (var aa = i; aa < a.Length; aa++) {
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa];
				}

				for (var aa = 0; aa < i; aa++) {
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa];
				}
			}
			return r;
		}

		/// <summary>
		/// Method that orders the vector secionColumn
		/// </summary>
		/// <param name="a">vector</param>
		/// <param name="b">limits</param>
		/// <returns>an ordered vector</returns>
		private double[] AlignSectionToTop(double[] a, double[] b) {
			// This works the same way as AlignSectionToBottom, with the same triple layout and the
			// same all-zero result when b is missing or short.
			int i = 0;
			var r = new double[a.Length];
			if (b != null && b.Length > 4) {
				// The reference corner uses b[4] as its y value, so the start is sought near the
				// corner with the larger y rather than the smaller one.
				var le1point1 = new double[] { b[0], b[4], b[2] };
				var le1point1_length = REXGeomUtilityBase.GetLength(le1point1);

				for (var aa = 0; aa < a.Length; aa++) {
					var pointArray = new double[] { a[aa++], a[aa++], a[aa] };
					var lengthPAport = REXGeomUtilityBase.GetLength(pointArray, le1point1);
					if (lengthPAport < le1point1_length) {
						i = aa - 2;
					}
				}

				var cont = -1;
				for (var aa = i; aa < a.Length; aa++) {
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa];
				}

				for (var aa = 0; aa < i; aa++) {
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa++];
					cont++;
					r[cont] = a[aa];
				}
			}
			return r;
		}

		#region Transverse reinforcement methods
		/// <summary>
		/// Method that fills the parameters of the bottom and top bars of the footing using the Revit bar types.
		/// </summary>
		/// <param name="parameters">vector that contains all the parameters needed for the construction of the footing.</param>
		/// <param name="barParameters">variable that receives the parameters of the bottom and top bars.</param>
		/// <param name="geometryData">geometry data that receives the bars.</param>
		/// <param name="bars">array that contains all the bars will be placed in the footing.</param>
		/// <param name="Data">Contains all the data from the User Interface.</param>
		private void BuildBottomRebarsDetailed(GenerationContext parameters, ref BarParameters barParameters, ref PointGeometryData geometryData, ref Rcad.Common.RCAD_DB_Bar[] bars, ExtensionHost Data) {

			var UI_interior = Data.GetData().BottomBars;
			var UI_lateral = Data.GetData().TopBars;

			var pointArray = parameters.BottomSection;
			var pointArrayIndex = ElementCounter.GetCornerIndices(pointArray);
			// The first bar index is one past the lower of the two corner indices returned for the
			// bottom section. The same value is used for both directions.
			var minIndex = pointArrayIndex[0] < pointArrayIndex[1] ? pointArrayIndex[0] : pointArrayIndex[1];
			minIndex += 1;

			barParameters.FirstIndex = minIndex;
			barParameters.SecondIndex = minIndex;
			// The bottom mat is placed only when IsTrapezoid is set. Its spacing, edge and bar ids
			// stay unset otherwise. The top mat is always placed.
			barParameters.BottomEnabled = UI_interior.IsTrapezoid;
			barParameters.BottomCover = UI_interior.Cover;
			barParameters.BottomLength = UI_interior.Length;
			barParameters.BottomEdgeY = UI_interior.EdgeY;

			var barr_int_top = Controller.GetBarType(UI_interior.SecondaryLayout);
			var hookr_int_top = Controller.GetHookType(UI_interior.HookType, RebarStyle.Standard);
			var inverseHookr_int_top = Controller.GetHookType(UI_interior.HookType, RebarStyle.Standard);
			// The rebar style is taken from the inverse hook. When that is null, it falls back to
			// the style of the normal hook.
			var specialr_int_top = Controller.GetRebarStyle(inverseHookr_int_top);
			if (inverseHookr_int_top == null) {
				specialr_int_top = Controller.GetRebarStyle(hookr_int_top);
			}
			var segm_int_top = UI_interior.SecondaryBarChoice.GetSteel();
			if (barParameters.BottomEnabled == true) {
				// The secondary layout is added first and its id is stored as BottomBarId. The
				// main layout follows and is stored as BottomSecondaryBarId. Code that reads these
				// ids depends on this order.
				barParameters.BottomBarId = AddBarFromRevitType(ref geometryData, ref bars, segm_int_top.GetName(), specialr_int_top, barr_int_top, inverseHookr_int_top, hookr_int_top);

				barr_int_top = Controller.GetBarType(UI_interior.Layout);
				hookr_int_top = Controller.GetHookType(UI_interior.BarType, RebarStyle.Standard);
				inverseHookr_int_top = Controller.GetHookType(UI_interior.BarType, RebarStyle.Standard);
				specialr_int_top = Controller.GetRebarStyle(inverseHookr_int_top);
				if (inverseHookr_int_top == null) {
					specialr_int_top = Controller.GetRebarStyle(hookr_int_top);
				}
				segm_int_top = UI_interior.BarChoice.GetSteel();
				barParameters.BottomSpacing = UI_interior.Spacing;
				barParameters.BottomEdgeX = UI_interior.EdgeX;
				barParameters.BottomSecondaryBarId = AddBarFromRevitType(ref geometryData, ref bars, segm_int_top.GetName(), specialr_int_top, barr_int_top, inverseHookr_int_top, hookr_int_top);
			}

			var barr_lat_sup = Controller.GetBarType(UI_lateral.SecondaryLayout);
			var hookr_lat_sup = Controller.GetHookType(UI_lateral.HookType, RebarStyle.Standard);
			var inverseHookr_lat_sup = Controller.GetHookType(UI_lateral.HookType, RebarStyle.Standard);
			var specialr_lat_sup = Controller.GetRebarStyle(inverseHookr_lat_sup);
			if (inverseHookr_lat_sup == null) {
				specialr_lat_sup = Controller.GetRebarStyle(hookr_lat_sup);
			}
			var segm_lat_sup = UI_lateral.SecondaryBarChoice.GetSteel();
			barParameters.TopCover = UI_lateral.Cover;
			barParameters.TopLength = UI_lateral.Length;
			barParameters.TopEdgeY = UI_lateral.EdgeY;
			// The top mat follows the same pattern: the secondary layout becomes TopBarId and the
			// main layout becomes TopSecondaryBarId.
			barParameters.TopBarId = AddBarFromRevitType(ref geometryData, ref bars, segm_lat_sup.GetName(), specialr_lat_sup, barr_lat_sup, inverseHookr_lat_sup, hookr_lat_sup);

			barr_lat_sup = Controller.GetBarType(UI_lateral.Layout);
			hookr_lat_sup = Controller.GetHookType(UI_lateral.BarType, RebarStyle.Standard);
			inverseHookr_lat_sup = Controller.GetHookType(UI_lateral.BarType, RebarStyle.Standard);
			specialr_lat_sup = Controller.GetRebarStyle(inverseHookr_lat_sup);
			if (inverseHookr_lat_sup == null) {
				specialr_lat_sup = Controller.GetRebarStyle(hookr_lat_sup);
			}
			segm_lat_sup = UI_lateral.BarChoice.GetSteel();
			barParameters.TopSpacing = UI_lateral.Spacing;
			barParameters.TopEdgeX = UI_lateral.EdgeX;
			barParameters.TopSecondaryBarId = AddBarFromRevitType(ref geometryData, ref bars, segm_lat_sup.GetName(), specialr_lat_sup, barr_lat_sup, inverseHookr_lat_sup, hookr_lat_sup);
		}

		/// <summary>
		/// Method that fills the parameters of the bottom and top bars of the footing using the bar shapes.
		/// </summary>
		/// <param name="parameters">vector that contains all the parameters needed for the construction of the footing.</param>
		/// <param name="barParameters">variable that receives the parameters of the bottom and top bars.</param>
		/// <param name="geometryData">geometry data that receives the bars.</param>
		/// <param name="bars">array that contains all the bars will be placed in the footing.</param>
		/// <param name="Data">Contains all the data from the User Interface.</param>
		private void BuildBottomRebarsSimple(GenerationContext parameters, ref BarParameters barParameters, ref PointGeometryData geometryData, ref Rcad.Common.RCAD_DB_Bar[] bars, ExtensionHost Data) {

			var UI_interior = Data.GetData().BottomBars;
			var UI_lateral = Data.GetData().TopBars;

			var pointArray = parameters.BottomSection;
			// The index rule is the same as in the detailed version: one past the lower corner
			// index.
			var pointArrayIndex = ElementCounter.GetCornerIndices(pointArray);
			var minIndex = pointArrayIndex[0] < pointArrayIndex[1] ? pointArrayIndex[0] : pointArrayIndex[1];
			minIndex += 1;

			barParameters.FirstIndex = minIndex;
			barParameters.SecondIndex = minIndex;
			barParameters.BottomEnabled = UI_interior.IsTrapezoid;
			barParameters.BottomCover = UI_interior.Cover;
			barParameters.BottomLength = UI_interior.Length;
			barParameters.BottomEdgeY = UI_interior.EdgeY;

			var mdlBar = UI_interior.SecondaryLayout;
			var barChoice = UI_interior.SecondaryBarChoice;
			var hook = UI_interior.HookType;
			var inverseHook = UI_interior.HookType;
			// As in the detailed version, bottom bars are added only when IsTrapezoid is set, and
			// top bars are always added.
			if (barParameters.BottomEnabled == true) {
				barParameters.BottomBarId = AddBarFromDatabase(ref geometryData, ref bars, false, mdlBar, barChoice, inverseHook, hook);

				mdlBar = UI_interior.Layout;
				barChoice = UI_interior.BarChoice;
				hook = UI_interior.BarType;
				inverseHook = UI_interior.BarType;
				barParameters.BottomSpacing = UI_interior.Spacing;
				barParameters.BottomEdgeX = UI_interior.EdgeX;
				barParameters.BottomSecondaryBarId = AddBarFromDatabase(ref geometryData, ref bars, false, mdlBar, barChoice, inverseHook, hook);
			}

			mdlBar = UI_lateral.SecondaryLayout;
			barChoice = UI_lateral.SecondaryBarChoice;
			hook = UI_lateral.HookType;
			inverseHook = UI_lateral.HookType;
			barParameters.TopCover = UI_lateral.Cover;
			barParameters.TopLength = UI_lateral.Length;
			barParameters.TopEdgeY = UI_lateral.EdgeY;
			barParameters.TopBarId = AddBarFromDatabase(ref geometryData, ref bars, false, mdlBar, barChoice, inverseHook, hook);

			mdlBar = UI_lateral.Layout;
			barChoice = UI_lateral.BarChoice;
			hook = UI_lateral.BarType;
			inverseHook = UI_lateral.BarType;
			barParameters.TopSpacing = UI_lateral.Spacing;
			barParameters.TopEdgeX = UI_lateral.EdgeX;
			barParameters.TopSecondaryBarId = AddBarFromDatabase(ref geometryData, ref bars, false, mdlBar, barChoice, inverseHook, hook);
		}

		/// <summary>
		/// Method that fills the parameters of the column dowels using the Revit bar types.
		/// </summary>
		/// <param name="parameters">vector that contains all the parameters needed for the construction of the footing.</param>
		/// <param name="dowelParameters">variable that receives the parameters of the dowels.</param>
		/// <param name="geometryData">geometry data that receives the bars.</param>
		/// <param name="bars">array that contains all the bars will be placed in the footing.</param>
		/// <param name="Data">Contains all the data from the User Interface.</param>
		private void BuildColumnRebarsDetailed(GenerationContext parameters, ref DowelParameters dowelParameters, ref PointGeometryData geometryData, ref Rcad.Common.RCAD_DB_Bar[] bars, ExtensionHost Data) {
			FootingReinforcementData.SpacingParams Ui = Data.GetData().Spacing;

			// ModeIndex 0 gives straight dowels and 1 gives hooked ones. Any other value,
			// including out-of-range ones, gives double hooked.
			if (Ui.ModeIndex == 0) {
				dowelParameters.Shape = ShapeKind.Straight;
			} else if (Ui.ModeIndex == 1) {
				dowelParameters.Shape = ShapeKind.Hooked;
			} else {
				dowelParameters.Shape = ShapeKind.DoubleHooked;
			}

			var barr = Controller.GetBarType(Ui.Layout);
			var hookr = Controller.GetHookType(Ui.BarType, RebarStyle.Standard);
			var inverseHookr = Controller.GetHookType(Ui.SecondaryBarType, RebarStyle.Standard);
			// In mode 2, both ends use the primary hook type instead of the secondary one.
			if (Ui.ModeIndex == 2) {
				inverseHookr = Controller.GetHookType(Ui.BarType, RebarStyle.Standard);
			}
			// The rebar style comes from the primary hook here, with the inverse hook as fallback.
			// This is the reverse of the order used for the mats and stirrups.
			var specialr = Controller.GetRebarStyle(hookr);
			if (hookr == null) {
				specialr = Controller.GetRebarStyle(inverseHookr);
			}
			var segm = Ui.BarChoice.GetSteel();

			dowelParameters.IsEnabled = Ui.IsStandard;
			dowelParameters.CoverLimit = Ui.CoverLimit;
			if (Ui.IsStandard == true) {
				var varexp2 = new NamedDistance(BuildCoverParameterName(Ui.CoverLimit), Ui.CoverLimit);
				if (Ui.HookChoice != null) {
					if (Ui.HookChoice.GetName() == "") {
						Ui.HookChoice.SetName(BuildCoverParameterName(Ui.HookChoice.distance));
					}
					varexp2 = Ui.HookChoice;
				}
				// The cover-limit distance is registered only when dowels are enabled.
				ElementCounter.AddDistance(varexp2);
			}

			if (parameters.ColumnType == ColumnKind.Circle) {
				// Circular columns take their dowel count from BarCount, and all other column
				// types take it from CountValue.
				dowelParameters.BarCount = Ui.BarCount;
			} else {
				dowelParameters.BarCount = Ui.CountValue;
			}
			// Two is added to the UI spacing count. For example, 3 gives 5.
			dowelParameters.SpacingCount = Ui.SpacingCount + 2;
			dowelParameters.MinLength = Ui.MinLength;
			dowelParameters.MaxLength = Ui.MaxLength;

			if (dowelParameters.IsEnabled == true) {
				// A bar is registered and an id assigned only for enabled dowels, so BarId is left
				// unset otherwise.
				dowelParameters.BarId = AddBarFromRevitType(ref geometryData, ref bars, segm.GetName(), specialr, barr, inverseHookr, hookr);
			}
		}

		/// <summary>
		/// Method that fills the parameters of the column dowels using the bar shapes.
		/// </summary>
		/// <param name="parameters">vector that contains all the parameters needed for the construction of the footing.</param>
		/// <param name="dowelParameters">variable that receives the parameters of the dowels.</param>
		/// <param name="geometryData">geometry data that receives the bars.</param>
		/// <param name="bars">array that contains all the bars will be placed in the footing.</param>
		/// <param name="Data">Contains all the data from the User Interface.</param>
		private void BuildColumnRebarsSimple(GenerationContext parameters, ref DowelParameters dowelParameters, ref PointGeometryData geometryData, ref Rcad.Common.RCAD_DB_Bar[] bars, ExtensionHost Data) {
			FootingReinforcementData.SpacingParams Ui = Data.GetData().Spacing;

			// The mode mapping matches the detailed version: 0 straight, 1 hooked, anything else
			// double hooked.
			if (Ui.ModeIndex == 0) {
				dowelParameters.Shape = ShapeKind.Straight;
			} else if (Ui.ModeIndex == 1) {
				dowelParameters.Shape = ShapeKind.Hooked;
			} else {
				dowelParameters.Shape = ShapeKind.DoubleHooked;
			}

			var mdlBar = Ui.Layout;
			var barChoice = Ui.BarChoice;
			var hook = Ui.BarType;
			var secondaryHook = Ui.SecondaryBarType;
			// In mode 2, both hook arguments are the primary bar type.
			if (Ui.ModeIndex == 2) {
				secondaryHook = Ui.BarType;
			}

			dowelParameters.IsEnabled = Ui.IsStandard;
			dowelParameters.CoverLimit = Ui.CoverLimit;
			if (parameters.ColumnType == ColumnKind.Circle) {
				dowelParameters.BarCount = Ui.BarCount;
			} else {
				dowelParameters.BarCount = Ui.CountValue;
			}
			dowelParameters.SpacingCount = Ui.SpacingCount + 2;
			dowelParameters.MinLength = Ui.MinLength;
			dowelParameters.MaxLength = Ui.MaxLength;

			if (dowelParameters.IsEnabled == true) {
				// The hooks are passed as primary then secondary. The detailed version passes the
				// inverse hook first.
				dowelParameters.BarId = AddBarFromDatabase(ref geometryData, ref bars, false, mdlBar, barChoice, hook, secondaryHook);
			}
		}

		/// <summary>
		/// Method that fills the parameters of the pedestal stirrups using the Revit bar types.
		/// </summary>
		/// <param name="options">variable that receives the parameters of the stirrups.</param>
		/// <param name="geometryData">geometry data that receives the bars.</param>
		/// <param name="bars">array that contains all the bars will be placed in the footing.</param>
		/// <param name="Data">Contains all the data from the User Interface.</param>
		private void BuildPedestalRebarsDetailed(ref DrawingOptionsValues options, ref PointGeometryData geometryData, ref Rcad.Common.RCAD_DB_Bar[] bars, ExtensionHost Data) {

			var UI_bothSides = Data.GetData().Stirrups;

			var barr = Controller.GetBarType(UI_bothSides.Layout);
			var hookr = Controller.GetHookType(UI_bothSides.BarType, RebarStyle.Standard);
			var inverseHookr = Controller.GetHookType(UI_bothSides.BarType, RebarStyle.Standard);
			// The style comes from the inverse hook, falling back to the normal hook when the
			// inverse is null.
			var specialr = Controller.GetRebarStyle(inverseHookr);
			if (inverseHookr == null) {
				specialr = Controller.GetRebarStyle(hookr);
			}
			var segm = UI_bothSides.BarChoice.GetSteel();

			// MinSpacing is stored as Scale and SpacingValue as Tolerance. IsAutoSpacing turns the
			// stirrups on or off.
			options.IsEnabled = UI_bothSides.IsAutoSpacing;
			options.Scale = UI_bothSides.MinSpacing;
			options.Tolerance = UI_bothSides.SpacingValue;
			if (UI_bothSides.IsAutoSpacing == true) {
				// The stirrup distance is registered before the bar, and only when the stirrups
				// are enabled.
				var varexp2 = new NamedDistance(BuildCoverParameterName(UI_bothSides.MinSpacing), UI_bothSides.MinSpacing);
				if (UI_bothSides.HookChoice != null) {
					if (UI_bothSides.HookChoice.GetName() == "") {
						UI_bothSides.HookChoice.SetName(BuildCoverParameterName(UI_bothSides.HookChoice.distance));
					}
					varexp2 = UI_bothSides.HookChoice;
				}
				ElementCounter.AddDistance(varexp2);
			}

			if (options.IsEnabled == true) {
				// Mode receives the id of the added stirrup bar, and only when the stirrups are
				// enabled.
				options.Mode = AddBarFromRevitType(ref geometryData, ref bars, segm.GetName(), specialr, barr, inverseHookr, hookr);
			}
		}

		/// <summary>
		/// Method that fills the parameters of the pedestal stirrups using the bar shapes.
		/// </summary>
		/// <param name="options">variable that receives the parameters of the stirrups.</param>
		/// <param name="geometryData">geometry data that receives the bars.</param>
		/// <param name="bars">array that contains all the bars will be placed in the footing.</param>
		/// <param name="Data">Contains all the data from the User Interface.</param>
		private void BuildPedestalRebarsSimple(ref DrawingOptionsValues options, ref PointGeometryData geometryData, ref Rcad.Common.RCAD_DB_Bar[] bars, ExtensionHost Data) {
			
			var UI_bothSides = Data.GetData().Stirrups;

			var mdlBarr = UI_bothSides.Layout;
			var barChoice = UI_bothSides.BarChoice;
			var hook = UI_bothSides.BarType;
			var hookr = UI_bothSides.BarType;

			// The option fields are filled the same way as in the detailed version. No distance is
			// registered in this version.
			options.IsEnabled = UI_bothSides.IsAutoSpacing;
			options.Scale = UI_bothSides.MinSpacing;
			options.Tolerance = UI_bothSides.SpacingValue;

			if (options.IsEnabled == true) {
				options.Mode = AddBarFromDatabase(ref geometryData, ref bars, false, mdlBarr, barChoice, hookr, hook);
			}
		}
		#endregion

	}
}
