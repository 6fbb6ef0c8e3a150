/*
 * Imports a concrete beam and its reinforcement from the analysis model into the extension's
 * design data, and derives host bar type identifiers from that data. TryBuildReinforcement opens
 * an import session and checks the analysis section against the computed one. It then either
 * restores stored design data or groups and converts the analysis bars into hook, placement,
 * group, shape and detail lists, and finally sets the covers. FindStoryIndex and
 * GetPointStoryIndices map geometry to 1-based level bands by elevation. GetDistinctBarDiameters
 * and CollectBarTypeIds read the Rebar collections and the stored load-case and anchorage lists.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.ContentGenerator.Converters;
using REX.DReinfBeam.Resources.Strings;

using Autodesk.Revit.DB.Structure;

using BeamDesign;
using GeometryModels;
using ImportSessions;
using RebarGrouping;
using BeamGeometry;
using RebarHooks;
using PlacementModels;
using BarGroups;
using NamedItems;
using ProgressTracking;
using RebarShapes;
using DetailModels;
using CoverTypes;
using SupportTypes;
using RebarConversion;
using CurvedShapes;
using HookModels;

namespace BeamDetailing
{
    using PlacementModels;
	#region class RebarBeamExtension

	internal partial class RebarBeamExtension : REXExtensionObject, ExtensionCommands.IRebarExtension
	{
		/// <summary>
		/// Reads the beam and its reinforcement from the analysis model and prepares the bar data.
		/// </summary>
		bool TryBuildReinforcement(
			GeometryParams geometry,
			out List<BarHookData> mainBars,
			out List<RebarPlacement> placements,
			out List<List<BarGroup>> barGroups,
			out List<NamedItem> steels,
			out ProgressTracker tracker,
			out List<CurvedRebarShape> shapes,
			out List<DetailInfo> details,
			out bool loadedFromHost
		)
		{
			// Every out parameter gets an empty list or default first, so each early return of
			// false leaves the caller with empty collections rather than unassigned ones.
			mainBars = new List<BarHookData>();
			placements = new List<RebarPlacement>();
			barGroups = new List<List<BarGroup>>();
			steels = new List<NamedItem>();
			tracker = new ProgressTracker();
			shapes = new List<CurvedRebarShape>();
			details = new List<DetailInfo>();
			loadedFromHost = false;

			// A beam already held in currentBeam suppresses progress; without one, a progress
			// display is shown for the import instead.
			bool hasBeam = currentBeam != null;
			if (hasBeam)
				ShowProgress = false;
			BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
			if (!hasBeam)
			{
				extension.System.SystemBase.Tools.Prograss.Show(1);
				extension.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
				extension.System.SystemBase.Tools.Prograss.Text = Texts.ProgressImportFromRobot();
			}

			// The session wraps the running analysis application together with ReinfSettings; the
			// shape code, the settings-loaded flag and the selected beam all come from it.
			ImportSession session = new ImportSession((RobotOM.RobotApplication)ThisExtension.Robot.RobotApplication, ReinfSettings);
			REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode = session.GetShapeCode();
			IsSettingsLoaded = session.AreSettingsLoaded();
			// currentBeam takes precedence over the session's selected beam; when neither exists
			// nothing is imported and false is returned.
			bbm.RCBeam beam = currentBeam ?? session.GetSelectedBeam();
			if (beam == null)
				return false;

			// The tracker is built from the concrete's characteristic strength and a flag that is
			// true only for the imperial unit system.
			session.CreateTracker(
				((butl.IRCConcrete)((bbm.IRCBeam)beam).Concrete).CharacteristicStrength,
				ThisExtension.ThisApplication.Context2.Engine.Units.UnitsSystem == Autodesk.REX.Common.REXUnitsSystemType.Imperial,
				out tracker);

			List<double> outlineY = new List<double>();
			List<double> outlineZ = new List<double>();
			double width, height;
			double[] origin = new double[3];
			// The calculator starts from a zero origin and derives the section height, width and
			// outline Y/Z coordinates from the level count, contour, elevations, spans and section
			// sizes.
			BeamGeometryCalculator calculator = new BeamGeometryCalculator(shapeCode, origin, 0d, 0d);
			calculator.ComputeSection(geometry.LevelCount, geometry.OutlineContour, geometry.LevelElevations, geometry.SpanLengths, geometry.SectionHeights, geometry.SectionWidths, out height, out width, out outlineY, out outlineZ);

			// These receive the dimensions read back from the analysis beam; they place the bar
			// transform origin later when no current beam exists.
			double robotHeight = 0d;
			double robotWidth = 0d;
			bool proceed = false;
			// Without a UI the dimensions are still read, but a mismatch is ignored and the
			// import always proceeds. Otherwise a mismatch needs the user to answer Yes.
			if (extension.ExtensionContext.Control.NoUI)
			{
				session.MatchGeometry(ref beam, outlineY, outlineZ, height, width, out robotHeight, out robotWidth);
				proceed = true;
			}
			else if (session.MatchGeometry(ref beam, outlineY, outlineZ, height, width, out robotHeight, out robotWidth))
				proceed = true;
			else if (MessageBox.Show(Texts.MsgGometryChanged(), Texts.ProgressImportFromRobot(), MessageBoxButtons.YesNo) == DialogResult.Yes)
				proceed = true;
			if (!proceed)
				return false;

			// LoadCount is held at zero while host data is loaded and applied, then the saved
			// value is written back after that step.
			int savedLoadCount = extension.GetBeamData().LoadCount;
			extension.GetBeamData().LoadCount = 0;
			RobotOM.IRConcrBeam concreteBeam = (RobotOM.IRConcrBeam)beam;
			butl.RCReinforcement reinforcement = (butl.RCReinforcement)((bbm.IRCBeam)beam).Reinforcement;
			butl.RCReinforcingBars bars = ((butl.IRCReinforcement)reinforcement).Bars;

			// With a current beam lacking parametric bars, nothing is loaded from the host; the
			// check inside this branch is false, so load cases and anchorage are both disabled and
			// their lists reset.
			if (hasBeam && !ImportSession.HasParametricBars((RobotOM.IRConcrReinforcement)reinforcement))
			{
				loadedFromHost = false;
				BeamDesignData.AnchorageData anchorage = extension.GetBeamData().Anchorage;
				BeamDesignData.DataStore loadCases = extension.GetBeamData().LoadCases;
				loadCases.SetEnabled(ImportSession.HasParametricBars((RobotOM.IRConcrReinforcement)reinforcement));
				loadCases.InitializeLists();
				anchorage.SetEnabled(false);
				anchorage.InitializeLists();
			}
			else
				loadedFromHost = extension.Robot.Parameters.LoadFromHost(concreteBeam.UniqueId, REX.Common.REXSystem.DataOperationType.Data);

			// Only for loaded data without a current beam is the computed outline copied into the
			// span geometry and the reinforcement reapplied onto freshly reset anchorage lists.
			if (loadedFromHost && !hasBeam)
			{
				extension.GetBeamData().SpanGeometry.OutlineContur = geometry.OutlineContour;
				extension.GetBeamData().Anchorage.InitializeLists();
				App.Host.BeamReinforcementExtension.ApplyReinforcement(extension, session, extension.GetBeamData().SpanGeometry, ref extension.GetBeamData().Anchorage);
			}
			extension.GetBeamData().LoadCount = savedLoadCount;

			// Steels are added in a fixed order: transverse strength and name at index 0,
			// longitudinal at index 1.
			NamedItem steel = new NamedItem();
			steel.Strength = ReinfSettings.TranSteelStrength;
			steel.SetName(ReinfSettings.TranSteelName);
			steels.Add(steel);
			steel = new NamedItem();
			steel.Strength = ReinfSettings.LongSteelStrength;
			steel.SetName(ReinfSettings.LongSteelName);
			steels.Add(steel);

			bool applyCovers = false;
			double maxBarDiam = 0d;
			double maxStirrupDiam = 0d;
			// Without loaded data the analysis bars are converted; with zero bars the lists stay
			// empty, yet covers are still applied with zero diameters, so the raw cover values are
			// used.
			if (!loadedFromHost)
			{
				if (((butl.IRCReinforcingBars)bars).Count > 0)
				{
					if (!hasBeam)
					{
						// The progress bar gets one step per bar plus 8.
						extension.System.SystemBase.Tools.Prograss.Steps = ((butl.IRCReinforcingBars)bars).Count + 8;
						extension.System.SystemBase.Tools.Prograss.Step();
					}
					RebarGroupBuilder builder = new RebarGroupBuilder();
					List<RebarShapeLoad.RebarShape2> groups = builder.BuildGroupsWithProgress(reinforcement, bars, hasBeam ? null : extension.System.SystemBase.Tools.Prograss);
					// The axes permute cyclically: local X maps to global (0,1,0), Y to (0,0,1), Z
					// to (1,0,0).
					TransformDbl barTransform = new TransformDbl();
					barTransform.BasisX = new double[3] { 0d, 1d, 0d };
					barTransform.BasisY = new double[3] { 0d, 0d, 1d };
					barTransform.BasisZ = new double[3] { 1d, 0d, 0d };
					// When the first support flag is set, the origin moves back along X by the
					// third outline contour value; otherwise it stays at 0.
					double offsetX = ((SupportConnectFlags[])geometry.SupportFlags)[0] != SupportConnectFlags.None
						? -extension.GetBeamData().SpanGeometry.OutlineContur[2]
						: 0d;
					// The origin sits at mid-width and full height, using the computed section for
					// a current beam and the analysis dimensions otherwise.
					if (hasBeam)
						barTransform.Origin = new double[3] { offsetX, 0.5 * width, height };
					else
						barTransform.Origin = new double[3] { offsetX, 0.5 * robotWidth, robotHeight };
					RebarShapeConverter converter = new RebarShapeConverter(shapeCode, ReinfSettings, barTransform);
					converter.Convert(ref groups, out mainBars, out placements, out barGroups, out shapes, out details);
					if (!hasBeam)
						extension.System.SystemBase.Tools.Prograss.Step();
				}
				applyCovers = true;
				// Both maxima start at 0, so an empty bar or placement list leaves them at 0 and
				// the cover reduction below removes nothing.
				foreach (BarHookData bar in mainBars)
				{
					if (bar.Diameter > maxBarDiam)
						maxBarDiam = bar.Diameter;
				}
				foreach (RebarPlacement placement in placements)
				{
					if (placement.Diameter > maxStirrupDiam)
						maxStirrupDiam = placement.Diameter;
				}
			}
			else
			{
				// For loaded data, load-case enabling follows the parametric-bar check, and the
				// anchorage is disabled and reset only when both its nodes and loads are empty.
				BeamDesignData.AnchorageData anchorage = extension.GetBeamData().Anchorage;
				BeamDesignData.DataStore loadCases = extension.GetBeamData().LoadCases;
				loadCases.SetEnabled(ImportSession.HasParametricBars((RobotOM.IRConcrReinforcement)reinforcement));
				if (anchorage.GetNodes().Count == 0 && anchorage.GetLoads().Count == 0)
				{
					anchorage.SetEnabled(false);
					anchorage.InitializeLists();
				}
				// With load cases enabled, one cover taken from MiddleSpacing is used for all
				// three sides without diameter reduction, and applyCovers stays false.
				if (loadCases.GetEnabled())
				{
					double cover = extension.GetBeamData().Concrete.MiddleSpacing;
					CoverTypeInfo coverType = new CoverTypeInfo(GetCoverName(cover), cover);
					BarCollection.SetCovers(coverType, coverType, coverType, null, null);
				}
				else
				{
					// Otherwise diameters come from the anchorage loads (bar data) and nodes
					// (placement), then the load-case lists are reset.
					applyCovers = true;
					double curD = 0d;
					foreach (CurvedRebarShape shape in anchorage.GetLoads())
					{
						curD = shape.GetBarData().Diameter;
						if (curD > maxBarDiam)
							maxBarDiam = curD;
					}
					foreach (DetailInfo detail in anchorage.GetNodes())
					{
						curD = detail.GetPlacement().Diameter;
						if (curD > maxStirrupDiam)
							maxStirrupDiam = curD;
					}
					loadCases.InitializeLists();
				}
			}

			if (applyCovers)
			{
				bbm.IRCBeamCalcOptions calcOptions = ((bbm.IRCBeam)beam).CalculationOptions;
				// Each cover is reduced by the largest stirrup diameter and half the largest bar
				// diameter, then clamped at 0; e.g. cover 40, stirrup 10, bar 20 gives 40 - 10 -
				// 10 = 20.
				double coverBottom = calcOptions.CoverBottom - maxStirrupDiam - 0.5 * maxBarDiam;
				if (coverBottom < 0d)
					coverBottom = 0d;
				double coverTop = calcOptions.CoverTop - maxStirrupDiam - 0.5 * maxBarDiam;
				if (coverTop < 0d)
					coverTop = 0d;
				double coverSide = calcOptions.CoverSide - maxStirrupDiam - 0.5 * maxBarDiam;
				if (coverSide < 0d)
					coverSide = 0d;
				CoverTypeInfo bottom = new CoverTypeInfo(GetCoverName(coverBottom), coverBottom);
				CoverTypeInfo top = new CoverTypeInfo(GetCoverName(coverTop), coverTop);
				CoverTypeInfo side = new CoverTypeInfo(GetCoverName(coverSide), coverSide);
				// The argument order here is side, top, bottom.
				BarCollection.SetCovers(side, top, bottom, null, null);
			}

			extension.GetBeamData().DesignNote = session.GetBarDatabaseName();
			extension.GetBeamData().SourceName = session.GetShapeDatabaseName();
			// Remarks hold the code name for the active code number of code type 3 in the project
			// preferences.
			extension.GetBeamData().Remarks = session.GetCodeName(
				((RobotOM.IRobotApplication)(RobotOM.RobotApplication)ThisExtension.Robot.RobotApplication).Project.Preferences.GetActiveCodeNumber((RobotOM.IRobotCodeType)3));
			return true;
		}
		int FindStoryIndex(
			GeometryParams geometry,
			CurvedRebarShape shape
		)
		{
			// The test point is the average of bounding box entries 2 and 5. It returns the
			// 1-based index of the half-open band [elevation i, elevation i+1] containing it, or 0
			// when none does. LevelElevations needs LevelCount + 1 entries; e.g. elevations 0, 3,
			// 6 and midpoint 4.5 give 2, while exactly 6 gives 0.
			double[] bbox = REXGeomUtilityBase.GetBoundaryBox(shape.GetBarData().Points);
			double negZ = 0.5 * (bbox[2] + bbox[5]);
			for (int i = 0; i < geometry.LevelCount; i++)
				if (
					negZ >= geometry.LevelElevations[i] &&
					negZ < geometry.LevelElevations[i + 1]
				)
					return i + 1;
			return 0;
		}
		List<short> GetPointStoryIndices(
			GeometryParams geometry, RebarShapeLoad.RebarShape2 group, TransformDbl transformGl
		)
		{
			// Each group position is moved to global coordinates and its Z tested against the same
			// half-open bands. A position outside every band adds nothing, so the result can be
			// shorter than the position list and stop lining up with it.
			List<short> res = new List<short>();
			for (int i = 0; i < group.AsReadOnlyPositions().Count; i++)
			{
				double[] pnt_Z;
				pnt_Z = group.AsReadOnlyPositions()[i].ToArray();
				pnt_Z = REXGeomUtilityBase.TransformSinglePt2Global(pnt_Z, transformGl);
				for (int j = 0; j < geometry.LevelCount; j++)
				{
					if (pnt_Z[2] >= geometry.LevelElevations[j] &&
						pnt_Z[2] < geometry.LevelElevations[j + 1])
					{
						res.Add((short)(j + 1));
						break;
					}
				}
			}
			return res;
		}
		/// <summary>
		/// Returns the sorted collection of distinct rebar diameters.
		/// </summary>
		/// <returns>Collection of rebar diameters.</returns>
		List<double> GetDistinctBarDiameters()
		{
			// Diameters are looked up from each bar's BarType, duplicates are skipped by exact
			// equality, and the list is sorted ascending.
			List<double> list = new List<double>();
			// The result stays empty when MainRebars is empty, even if transverseRebars holds bars.
			if (MainRebars.Count > 0) {
				double curD;
				foreach (Rebar val in MainRebars)
				{
					curD = BarLookup.GetBarDiameter(val.BarType);
					if (!list.Contains(curD)) list.Add(curD);
				}
				foreach (Rebar val2 in transverseRebars)
				{
					curD = BarLookup.GetBarDiameter(val2.BarType);
					if (!list.Contains(curD)) list.Add(curD);
				}
				list.Sort();
			}
			return list;
		}
		/// <summary>
		/// Returns the ID of bar types of given beam reinforcement.
		/// </summary>
		/// <param name="stringList">[In, Out, Opt] Information about reinforcement.</param>
		/// <returns>ID list.</returns>
		List<int> CollectBarTypeIds(List<string> stringList)
		{
			// A null stringList is replaced by a local list the caller never sees; a passed list
			// is cleared and refilled. Each found bar type adds one ID and one description, so the
			// two lists stay parallel.
			List<int> typesID = new List<int>();
			BeamDesignData my_params = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData();
			if (stringList == null)
				stringList = new List<string>();
			else
				stringList.Clear();
			// Only the first bar of the first secondary group is examined, and it is described as
			// main bottom bars.
			if (my_params.LoadCases.GetSecondaryGroups().Count > 0)
			{
				BarHookData bar_prop = my_params.LoadCases.GetSecondaryGroups()[0][0].GetBarData();
				RebarBarType barType = null;
				// When locked, a size key is resolved and the suffixed type name is tried before
				// the prefixed one; unlocked, the type is matched by diameter and material. A type
				// that is not found adds nothing.
				if (my_params.GetLocked())
				{
					string key = ResolveBarSize(bar_prop.Diameter, bar_prop.Material);
					string transKey = BuildSuffixedBarTypeName(key, bar_prop.Material);
					barType = GetBarTypeByName(transKey);
					if (barType == null)
					{
						transKey = BuildPrefixedBarTypeName(key, bar_prop.Material);
						barType = GetBarTypeByName(transKey);
					}
				}
				else
					barType = GetBarTypeByDiameter(bar_prop.Diameter, bar_prop.Material);
				if (barType != null)
				{
					int even_typeID = barType.Id.IntegerValue;
					typesID.Add(even_typeID);
					// append even typeID & stringList
					stringList.Add(Texts.RebarDescMainBottomBars());
				}
			}
			// The first bar of the first group gives the main top bar type by the same lookup.
			if (my_params.LoadCases.GetGroups().Count > 0)
			{
				BarHookData bar_prop = my_params.LoadCases.GetGroups()[0][0].GetBarData();
				RebarBarType barType = null;
				if (my_params.GetLocked())
				{
					string key = ResolveBarSize(bar_prop.Diameter, bar_prop.Material);
					string transKey = BuildSuffixedBarTypeName(key, bar_prop.Material);
					barType = GetBarTypeByName(transKey);
					if (barType == null)
					{
						transKey = BuildPrefixedBarTypeName(key, bar_prop.Material);
						barType = GetBarTypeByName(transKey);
					}
				}
				else
					barType = GetBarTypeByDiameter(bar_prop.Diameter, bar_prop.Material);
				if (barType != null)
				{
					int odd_typeID = barType.Id.IntegerValue;
					typesID.Add(odd_typeID);
					// append odd typeID & stringList
					stringList.Add(Texts.RebarDescMainTopBars());
				}

			}
			//[Additional-bars]
			if (my_params.LoadCases.GetColumns().Count > 0)
			{
				BarHookData add_bar_prop;
				RebarBarType add_barType;
				// Each non-empty column segment contributes its first bar's type as additional
				// bottom bars; empty segments are skipped.
				for (int segm = 0; segm < my_params.LoadCases.GetColumns().Count;segm++)
				{
					if (my_params.LoadCases.GetColumns()[segm].Count > 0)
					{
						add_bar_prop = my_params.LoadCases.GetColumns()[segm][0].GetBarData();
						add_barType = null;
						if (my_params.GetLocked())
						{
							string key = ResolveBarSize(add_bar_prop.Diameter, add_bar_prop.Material);
							string transKey = BuildSuffixedBarTypeName(key, add_bar_prop.Material);
							add_barType = GetBarTypeByName(transKey);
							if (add_barType == null)
							{
								transKey = BuildPrefixedBarTypeName(key, add_bar_prop.Material);
								add_barType = GetBarTypeByName(transKey);
							}
						}
						else
							add_barType = GetBarTypeByDiameter(add_bar_prop.Diameter, add_bar_prop.Material);
						if (add_barType != null)
						{
							int add_even_typeID = add_barType.Id.IntegerValue;
							typesID.Add(add_even_typeID);
							// append even typeID & stringList
							stringList.Add(Texts.RebarDescAddBottomBars());
						}
					}
				}
			}
			// additional
			if (my_params.LoadCases.GetRows().Count > 0)
			{
				BarHookData add_bar_prop;
				RebarBarType add_barType;
				// Each non-empty row segment likewise contributes one additional top bar type.
				for (int segm = 0; segm < my_params.LoadCases.GetRows().Count; segm++)
				{
					if (my_params.LoadCases.GetRows()[segm].Count > 0)
					{
						add_bar_prop = my_params.LoadCases.GetRows()[segm][0].GetBarData();
						add_barType = null;
						if (my_params.GetLocked())
						{
							string key = ResolveBarSize(add_bar_prop.Diameter, add_bar_prop.Material);
							string transKey = BuildSuffixedBarTypeName(key, add_bar_prop.Material);
							add_barType = GetBarTypeByName(transKey);
							if (add_barType == null)
							{
								transKey = BuildPrefixedBarTypeName(key, add_bar_prop.Material);
								add_barType = GetBarTypeByName(transKey);
							}
						}
						else
							add_barType = GetBarTypeByDiameter(add_bar_prop.Diameter, add_bar_prop.Material);
						if (add_barType != null)
						{
							int add_even_typeID = add_barType.Id.IntegerValue;
							typesID.Add(add_even_typeID);
							// append odd typeID & stringList
							stringList.Add(Texts.RebarDescAddTopBars());
						}
					}
				}
			}
			// anti-shrink bars
			if (my_params.LoadCases.GetSingles().Count > 0)
			{
				// Only the first single is examined, and it is described as anti-shrink bars.
				BarHookData add_bar_prop = my_params.LoadCases.GetSingles()[0].GetBarData();
				RebarBarType add_barType = null;
				if (my_params.GetLocked())
				{
					string key = ResolveBarSize(add_bar_prop.Diameter, add_bar_prop.Material);
					string transKey = BuildSuffixedBarTypeName(key, add_bar_prop.Material);
					add_barType = GetBarTypeByName(transKey);
					if (add_barType == null)
					{
						transKey = BuildPrefixedBarTypeName(key, add_bar_prop.Material);
						add_barType = GetBarTypeByName(transKey);
					}
				}
				else
					add_barType = GetBarTypeByDiameter(add_bar_prop.Diameter, add_bar_prop.Material);
				if (add_barType != null)
				{
					int add_even_typeID = add_barType.Id.IntegerValue;
					typesID.Add(add_even_typeID);
					// append typeID & stringList
					stringList.Add(Texts.RebarDescAntiShrinkBars());
				}
			}
			//[Stirrups]
			if (my_params.SourceProgram != REX.DReinfBeam.eSourceProgram.RST && my_params.Anchorage.GetLoads().Count > 0)
			{
				BarHookData add_bar_prop;
				RebarBarType add_barType;
				for (int st_type = 0; st_type < my_params.Anchorage.GetLoads().Count;st_type++)
				{
					add_bar_prop = my_params.Anchorage.GetLoads()[st_type].GetBarData();
					add_barType = null;
					if (my_params.GetLocked())
					{
						string key = ResolveBarSize(add_bar_prop.Diameter, add_bar_prop.Material);
						string transKey = BuildSuffixedBarTypeName(key, add_bar_prop.Material);
						add_barType = GetBarTypeByName(transKey);
						if (add_barType == null)
						{
							transKey = BuildPrefixedBarTypeName(key, add_bar_prop.Material);
							add_barType = GetBarTypeByName(transKey);
						}
					}
					else
						add_barType = GetBarTypeByDiameter(add_bar_prop.Diameter, add_bar_prop.Material);
					if (add_barType != null)
					{
						int add_even_typeID = add_barType.Id.IntegerValue;
						typesID.Add(add_even_typeID);
						// append typeID & stringList
						stringList.Add(Texts.RebarDescArbitBar());
					}
				}
			}
			//[Baked-stirrups]
			if (transverseRebars.Count > 0)
			{
				REXElement rLnk = BarCollection.GetHostElement();
				// The host element's transform is copied and its basis rotated: the new X takes
				// the old Y, Y the old Z, Z the old X.
				TransformDbl partGlTr = new TransformDbl(rLnk.rvtTransform.GetTransformDbl());
				TransformDbl partGlTrVert = new TransformDbl(partGlTr);
				partGlTr.BasisY.CopyTo(partGlTrVert.BasisX, 0);
				partGlTr.BasisZ.CopyTo(partGlTrVert.BasisY, 0);
				partGlTr.BasisX.CopyTo(partGlTrVert.BasisZ, 0);
				// The origin X moves back by half the first GeomSupp value and forward by the X
				// origin of the section face of cut type 1.
				partGlTrVert.Origin[0] -= 0.5 * ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData().SpanGeometry.GeomSupp[0] - BarCollection.GetSection((REXSectionTypeCut)1).transformFace.Origin.X;

				RVTFamilyConverter irvt = BarLookup.GetConverter();

				// The lookup's converter is reused when present; otherwise a new one is built from
				// CommandData.
				if (irvt == null) irvt = new RVTFamilyConverter(CommandData, true);
				// Absolute components make a bar running opposite the beam axis compare as
				// parallel to it.
				double[] pBA = new double[3] { Math.Abs(partGlTrVert.BasisZ[0]), Math.Abs(partGlTrVert.BasisZ[1]), Math.Abs(partGlTrVert.BasisZ[2]) };
				REXxyz Sxyz, Sxyz2; double d; int l;
				double[] sAx;
				foreach (Rebar rebar in transverseRebars)
				{
					irvt.GetRebarContour(rebar, out Sxyz, out d, out l, out Sxyz2);
					sAx = new double[3] { Math.Abs(Sxyz.x), Math.Abs(Sxyz.y), Math.Abs(Sxyz.z) };
					// bar direction is not parralel with beam axis
					if (REXGeomUtilityBase.GetLength(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.UnitVector(sAx), REXGeomUtilityBase.UnitVector(pBA))) > 0.01)
					{
						int type_id = rebar.GetTypeId().IntegerValue;
						typesID.Add(type_id);
						// append typeID & stringList
						stringList.Add(Texts.RebarDescArbitBar());
					}
				}
			}
			return typesID;
		}

	}
	#endregion
}
