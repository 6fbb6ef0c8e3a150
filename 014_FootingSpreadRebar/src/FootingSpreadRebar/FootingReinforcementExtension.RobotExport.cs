/*
 * Moves spread-footing reinforcement between the extension and a Robot model. ExportFootingToRobot
 * writes the section geometry and generated bars onto a Robot footing, and CalculateBars reads a
 * footing's concrete strength, stored parameters or placed bars back into the extension. Both
 * methods wrap the Robot application in a RobotFootingBuilder, take the footing from RobotFoot or
 * else from the current selection, and get section offsets from ComputeSectionOffsets. Both also
 * skip message boxes and progress updates when RobotFoot is set. Export saves parameters under the
 * footing's UniqueId, which is the key import loads them from. The two methods use opposite
 * quarter-turn frames about Z to map bar coordinates.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Robot;
using REX.Common.Robot.Reinforcement;
using REX.DReinfFootingSpread;
using REX.DReinfFootingSpread.Resources.Strings;
using Rcad.Common;
using RobotOM;
using butl;
using bsf;
using FootingReinforcement;
using Measurement;
using RobotFootingExport;
using DrawingOptions;

using RexExtensions;
namespace FootingSpreadRebar
{
    using BarGeometry = FootingReinforcement.BarGeometry;
    using RobotBar = RobotFootingExport.RobotBar;
	internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
	{
		/// <summary>
		/// Returns false when the Robot application is missing or throws, when no footing is found,
		/// or when the section offsets cannot be computed. Otherwise it returns true, even if no
		/// bars were generated.
		/// </summary>
		private bool ExportFootingToRobot(GenerationContext input, BarParameters barParameters, DowelParameters dowelParameters,
			DrawingOptionsValues drawingOptions, PointGeometryData pointData, CalculationResult result, RCAD_DB_Bar[] dbBars,
			ExtensionHost host, bool createReiforcement, bool forceGeneration, ConcreteStrength Rbn, out int countBarsTypes)
		{
			// Assigned before the first return so that every exit path leaves the out parameter
			// set.
			countBarsTypes = 0;

			// Robot недоступен
			try
			{
				// Reaching the Robot application can throw as well as give null, and both cases
				// end the export.
				if (ThisExtension.Robot.RobotApplication == null)
					return false;
			}
			catch (Exception)
			{
				return false;
			}

			// A preset footing in RobotFoot marks a non-interactive run. Such a run opens no group
			// command, shows no message and gives no progress, and bars are built without
			// forceGeneration.
			bool isInRobot = RobotFoot != null;
			RobotFootingBuilder RobApp = new RobotFootingBuilder((RobotApplication)ThisExtension.Robot.RobotApplication, reinfSettings);

			BarSetBase barSets = host.GetReinforcementData().BarSets;
			SecondaryBarSet secondaryBars = host.GetReinforcementData().SecondaryBars;

			if (barSets.DataEnabled())
			{
				host.GetReinforcementData().BarSets.Reset();
				ExportRebarSet(result, pointData, RobApp.GetProgramName());
			}
			if (secondaryBars.DataEnabled())
			{
				ExportLayout(pointData, RobApp.GetProgramName());
			}

			#region Создание фундамента в модели
			if (!isInRobot)
			{
				// Only interactive runs group the following model edits under the footing-creation
				// command text.
				RobApp.BeginGroupCommand(Texts.CreateFootingCommandText());
			}

			RCFoot foot = null;

			// Выбранный в модели фундамент
			if (RobotFoot == null)
			{
				// With no preset footing, the footing currently selected in Robot is used; if
				// neither exists the method returns false.
				foot = RobApp.GetSelectedFooting();
			}
			else
			{
				foot = RobotFoot;
			}

			if (foot == null)
				return false;

			((RCReinforcement)foot.Reinforcement).Freeze(false);
			#endregion

			FootingReinforcementData reinforcementData = host.GetReinforcementData();
			DataGeometry dataGeom = reinforcementData.Geometry;

			double dx0, dy0, ct, cb, HofTopp, dxp, dyp, Isk, Ikn, DofTopp, Hofp, Int;
			// The true flag asks for export offsets, while CalculateBars passes false. On failure,
			// the error is shown only interactively, with Console.Out.NewLine separating the two
			// texts.
			if (!FootingReinforcementData.ComputeSectionOffsets(reinforcementData.Geometry, true,
				out dx0, out dy0, out ct, out cb,
				out HofTopp, out dxp, out dyp, out Isk, out Ikn,
				out DofTopp, out Hofp, out Int))
			{
				if (!isInRobot)
				{
					MessageBox.Show(Texts.ErrorElementText() + Console.Out.NewLine + Texts.ErrorElementSpanText());
				}
				return false;
			}

			// Изменяет сечение фундамента
			RobApp.ChangeFootingGeometry(ref foot, dataGeom.typeFooting == TypeFooting.TRAPEZOID, dx0, dy0, dyp, Isk, Ikn, DofTopp, ct, cb, Hofp, Int, HofTopp, dxp, Rbn);

			// The footing's calculation cover is taken from the top-bar cover before any bars are
			// created.
			foot.CalculationOptions.Cover = host.GetReinforcementData().TopBars.Cover;

			#region Заполняем структуры для армирования
			if (createReiforcement)
			{
				// Bars are generated only when creation is requested and the run either forces it
				// or comes with a preset footing.
				if (forceGeneration || isInRobot)
				{
					List<RobotBar> mainBars = new List<RobotBar>();
					List<RobotBar> dowelBars = new List<RobotBar>();

					double[] arrayBoundaryBox = REXGeomUtilityBase.GetBoundaryBox(input.BottomOutline);

					TransformDbl cor = new TransformDbl();
					// The origin uses indices 0–2 and 3–5 of the box as two corners and keeps the
					// smaller value per axis. For example, with x from 0 to 2 and dy0 = 1, origin
					// x = Min(2, 0 + 0.5) = 0.5.
					cor.Origin = new double[3] { Math.Min(arrayBoundaryBox[3], arrayBoundaryBox[0] + 0.5 * dy0), Math.Min(arrayBoundaryBox[4], arrayBoundaryBox[1] + 0.5 * dx0), Math.Min(arrayBoundaryBox[5], arrayBoundaryBox[2]) };
					// This basis and the next two turn the frame a quarter turn about Z: X lies
					// along negative global Y, Y along global X, and Z is unchanged.
					cor.BasisX = new double[3] { 0.0, -1.0, 0.0 };
					cor.BasisY = new double[3] { 1.0, 0.0, 0.0 };
					cor.BasisZ = new double[3] { 0.0, 0.0, 1.0 };

					// Every bar below is built with Robot's shape code and this frame.
					RobotBarBuilder barBuilder = new RobotBarBuilder(RobApp.GetShapeCode(), cor);

					if (result.MainBarCount > 0)
					{
						// Each MainBars row is matched by index with LinkItems,
						// MainBarDistributions, MainBarSpacings and MainBarDirections, so those
						// must be at least as long.
						for (int index = 0; index < result.MainBars.GetLength(0); index++)
						{
							RobotBar bar = barBuilder.CreateLinkBar(barSets.LinkItems()[index]);
							// Row 0 is bottom X, row 1 is bottom Y and row 2 is top X. Row 3 and
							// any further row become top Y.
							switch (index)
							{
								case 0:
									bar.SetBarType(IRCBarType.I_RCBT_LONGITUDINAL);
									bar.SetSubType(IRCBarSubType.I_RCBST_DIR_X | IRCBarSubType.I_RCBST_BOTTOM);
									break;
								case 1:
									bar.SetBarType(IRCBarType.I_RCBT_LONGITUDINAL);
									bar.SetSubType(IRCBarSubType.I_RCBST_DIR_Y | IRCBarSubType.I_RCBST_BOTTOM);
									break;
								case 2:
									bar.SetBarType(IRCBarType.I_RCBT_LONGITUDINAL);
									bar.SetSubType(IRCBarSubType.I_RCBST_DIR_X | IRCBarSubType.I_RCBST_TOP);
									break;
								default:
									bar.SetBarType(IRCBarType.I_RCBT_LONGITUDINAL);
									bar.SetSubType(IRCBarSubType.I_RCBST_DIR_Y | IRCBarSubType.I_RCBST_TOP);
									break;
							}

							double[] start = REXGeomUtilityBase.GetXYZ(result.MainBars[index].Points, 0);
							double[] end = REXGeomUtilityBase.GetXYZ(result.MainBars[index].Points, 1);
							RCADVector direction = new RCADVector(new RCADPoint(start), new RCADPoint(end)).Normal;
							// Spreads the bar using the distribution, spacing and direction of its
							// own row.
							barBuilder.Distribute(result.MainBarDistributions[index], bar, result.MainBarSpacings[index], result.MainBarDirections[index]);
							mainBars.Add(bar);
						}
					}

					if (result.AnchorCount > 0)
					{
						for (int index = 0; index < result.Anchors.GetLength(0); index++)
						{
							// One anchor is made per Anchors row from the matching AnchorItems
							// entry. Anchors go into mainBars, so they are counted and created
							// with the main group.
							RobotBar anchor = barBuilder.CreateLinkBar(barSets.AnchorItems()[index]);
							anchor.SetBarType(IRCBarType.I_RCBT_LONGITUDINAL);
							anchor.SetSubType(IRCBarSubType.I_RCBST_DOWEL);
							mainBars.Add(anchor);
						}
					}

					if (result.DowelCount > 0)
					{
						RobotBar dowel;
						if (input.ColumnType == ColumnKind.Rectangular)
						{
							// Only one tie is built from the first bar item (the pier's tie).
							// DistributeDowels then repeats it along the dowel line.
							dowel = barBuilder.CreateBentBar(barSets.BarItems()[0], 2.0 * (input.ColumnHalfWidth - drawingOptions.Scale), 0.0);
						}
						else
						{
							// Non-rectangular columns get a straight dowel, still taken from the
							// first bar item.
							dowel = barBuilder.CreateStraightBar(barSets.BarItems()[0]);
						}
						// Dowels are transverse with no subtype, unlike the longitudinal main bars
						// and anchors.
						dowel.SetBarType(IRCBarType.I_RCBT_TRANSVERSAL);
						dowel.SetSubType(IRCBarSubType.I_RCBST_NONE);
						barBuilder.DistributeDowels(result.DowelLine, dowel, result.DowelSpacing, result.DowelNumber);
						dowelBars.Add(dowel);
					}

					List<RobotBar> secondaryLinks = new List<RobotBar>();
					List<RobotBar> secondaryRods = new List<RobotBar>();

					if (secondaryBars.BarItemsList().Count > 0)
					{
						// hookIndex pairs each secondary rod with the HookItemsList entry at the
						// same position.
						int hookIndex = 0;
						foreach (RebarBar rod in secondaryBars.BarItemsList())
						{
							RobotBar bar = barBuilder.CreateStraightBar(rod);
							bar.SetBarType(IRCBarType.I_RCBT_TRANSVERSAL);
							bar.SetSubType(IRCBarSubType.I_RCBST_NONE);
							if (secondaryBars.HookItemsList()[hookIndex].GetHookCount() > 0)
							{
								barBuilder.AddHooks(rod.GetRecord(), bar, secondaryBars.HookItemsList()[hookIndex].GetHookValues());
							}
							secondaryRods.Add(bar);
							hookIndex++;
						}
					}

					if (secondaryBars.LinkItemsList().Count > 0)
					{
						// Uses index 2 of each outline, the z of its first point. With bottom z 0
						// and top z 0.6, middleZ is 0.3, so a link whose first point has z 0.05
						// becomes a bottom bar.
						double middleZ = (input.BottomOutline[2] + input.TopOutline[2]) / 2.0;
						int linkIndex = 0;
						foreach (BarEntry link in secondaryBars.LinkItemsList())
						{
							RobotBar bar = barBuilder.CreateLinkBar(link);
							bar.SetBarType(IRCBarType.I_RCBT_LONGITUDINAL);
							if (link.GetGeometry().Points[2] < middleZ)
							{
								bar.SetSubType(IRCBarSubType.I_RCBST_BOTTOM);
							}
							else
							{
								bar.SetSubType(IRCBarSubType.I_RCBST_TOP);
							}

							BarGeometry geometry = link.GetGeometry();
							// The direction runs from point 0 to point 1 and is normalised. An x
							// component under 0.001 means the link runs along Y: (0, 1, 0) gives
							// DIR_Y and (0.7, 0.7, 0) gives DIR_X.
							double[] direction = REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.GetXYZ(geometry.Points, 1), REXGeomUtilityBase.GetXYZ(geometry.Points, 0));
							direction = REXGeomUtilityBase.UnitVector(direction);
							if (Math.Abs(direction[0]) < 0.001)
							{
								// The direction flag is ORed onto the top or bottom subtype set
								// above, not in place of it.
								bar.SetSubType(bar.GetSubType() | IRCBarSubType.I_RCBST_DIR_Y);
							}
							else
							{
								bar.SetSubType(bar.GetSubType() | IRCBarSubType.I_RCBST_DIR_X);
							}

							// linkIndex pairs each link with its LinkHooksList entry, in the same
							// way as the rods and their hooks.
							if (secondaryBars.LinkHooksList()[linkIndex].GetHookCount() > 0)
							{
								barBuilder.AddLinkHooks(link.GetGeometry(), bar, secondaryBars.LinkHooksList()[linkIndex].GetHookValues());
							}
							secondaryLinks.Add(bar);
							linkIndex++;
						}
					}

					#region Подсчет количества сгенерированных стержней и шагов индикации выполнения процесса
					// подсчет количества сгенерированных стержней и шагов индикации выполнения процесса
					int numberSteps = 0;

					// Only groups whose data is enabled are counted. These match the groups passed
					// to CreateBars below.
					if (barSets.DataEnabled())
					{
						for (int index = 0; index < mainBars.Count; index++)
							numberSteps += mainBars[index].Positions().Count;
						for (int index = 0; index < dowelBars.Count; index++)
							numberSteps += dowelBars[index].Positions().Count;
					}
					if (secondaryBars.DataEnabled())
					{
						for (int index = 0; index < secondaryLinks.Count; index++)
							numberSteps += secondaryLinks[index].Positions().Count;
						for (int index = 0; index < secondaryRods.Count; index++)
							numberSteps += secondaryRods[index].Positions().Count;
					}
					numberSteps += 4;
					#endregion

					if (!isInRobot)
					{
						// The step count is set and the first step taken only in interactive runs.
						host.System.SystemBase.Tools.Prograss.Steps = numberSteps;
						host.System.SystemBase.Tools.Prograss.Step();
					}

					RCReinforcement reinforcement = (RCReinforcement)foot.Reinforcement;
					RCSteel steel = (RCSteel)foot.Steel;

					// Every bar in all four lists gets state 1 before creation, including bars in
					// a group that is not created.
					foreach (RobotBar bar in mainBars)
						bar.SetState(1);
					foreach (RobotBar bar in dowelBars)
						bar.SetState(1);
					foreach (RobotBar bar in secondaryLinks)
						bar.SetState(1);
					foreach (RobotBar bar in secondaryRods)
						bar.SetState(1);

					if (!isInRobot)
					{
						host.System.SystemBase.Tools.Prograss.Step();
					}

					if (secondaryBars.DataEnabled())
					{
						// Secondary bars are created before main bars. The progress object is null
						// for a preset footing, and the lists are passed by ref into CreateBars.
						RobApp.CreateBars(ref reinforcement, ref steel, ref secondaryLinks, ref secondaryRods, isInRobot ? null : host.System.SystemBase.Tools.Prograss, RobotFootingBuilder.BarGroup.Secondary);
					}
					if (barSets.DataEnabled())
					{
						RobApp.CreateBars(ref reinforcement, ref steel, ref mainBars, ref dowelBars, isInRobot ? null : host.System.SystemBase.Tools.Prograss, RobotFootingBuilder.BarGroup.Main);
					}

					// After creation, the data is flagged for a rebar update, takes Robot's design
					// code, and has its catalog reset.
					host.GetReinforcementData().SetNeedsRebarUpdate(true);
					host.GetReinforcementData().DesignCode = RobApp.GetDesignCode();
					host.GetReinforcementData().Catalog.Reset();

					IRConcrFooting robotFooting = (IRConcrFooting)foot;
					// The geometry is rebuilt from the export offsets plus the pier type, element
					// count and rotation read back from the Robot footing.
					host.GetReinforcementData().Geometry = FootingReinforcementData.BuildGeometry(true, dx0, dy0, ct, cb, HofTopp, dxp, dyp, Isk, Ikn, DofTopp, Hofp, Int,
						dataGeom.typeFooting == TypeFooting.TRAPEZOID, false, (int)robotFooting.Geometry.PierType, robotFooting.NumberOfElements, robotFooting.FootRotation);
					// Saving under the footing's UniqueId is what lets CalculateBars later find
					// these parameters through LoadFromHost.
					host.Robot.Parameters.SaveToHost(robotFooting.UniqueId, REXSystem.DataOperationType.Data);

					if (!isInRobot)
					{
						host.System.SystemBase.Tools.Prograss.Step();
					}
				}
			}
			#endregion

			// Also reached when creation was not requested or was not allowed, so true means the
			// footing was updated, not that bars were made.
			return true;
		}

		/// <summary>
		/// Every out value is first set to an empty default. Returns false when no footing is found
		/// or when the user declines a changed geometry, and true otherwise. flagFound reports
		/// whether stored extension parameters were loaded for the footing.
		/// </summary>
		private bool CalculateBars(GenerationContext input, out List<BarGeometry> lengthsZones,
			out List<HookParametersRecord> lengthAdditionalRods,
			out List<List<CurveSegment>> innessZones,
			out List<List<CurveSegment>> innessAdditionalRods,
			out List<double[]> parametersUp, out List<double[]> parametersDown,
			out List<NamedItem> steelGradeNames,
			out ConcreteStrength Rbn, out NamedDistance opornSloj,
			out List<BarEntry> textRods, out List<RebarBar> textRawAdditionalRods,
			out bool flagFound)
		{
			lengthsZones = new List<BarGeometry>();
			innessZones = new List<List<CurveSegment>>();
			lengthAdditionalRods = new List<HookParametersRecord>();
			innessAdditionalRods = new List<List<CurveSegment>>();
			parametersUp = new List<double[]>();
			parametersDown = new List<double[]>();
			steelGradeNames = new List<NamedItem>();
			Rbn = new ConcreteStrength();
			opornSloj = new NamedDistance();
			textRods = new List<BarEntry>();
			textRawAdditionalRods = new List<RebarBar>();
			flagFound = false;
			bool findExisting = RobotFoot != null;
			// A preset footing turns progress off here, and each progress call below is also
			// guarded by findExisting.
			if (findExisting)
				ShowProgress = false;

			ExtensionHost reinfApp = (ExtensionHost)ThisExtension;

			if (!findExisting)
			{
				reinfApp.System.SystemBase.Tools.Prograss.Show(1);
				reinfApp.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeaderText();
				reinfApp.System.SystemBase.Tools.Prograss.Text = Texts.ProgressImportFromRobotText();
			}

			RobotFootingBuilder RobApp = new RobotFootingBuilder((RobotApplication)ThisExtension.Robot.RobotApplication, reinfSettings);
			eRobotRnfShapeCode reinfCode = RobApp.GetShapeCode();
			// Stores into the hasSelection field whether Robot currently has a selection.
			hasSelection = RobApp.HasSelection();
			RCFoot foot = null;

			if (RobotFoot == null)
			{
				foot = RobApp.GetSelectedFooting();
			}
			else
			{
				foot = RobotFoot;
			}
			if (foot == null)
				return false;

			// Rbn is derived from the footing concrete's characteristic strength, with a flag
			// telling whether the extension's unit system is metric.
			RobApp.GetConcreteStrength(((IRCConcrete)((RCConcrete)foot.Concrete)).CharacteristicStrength, this.ThisExtension.ThisApplication.Context2.Engine.Units.UnitsSystem == Autodesk.REX.Common.REXUnitsSystemType.Metric, out Rbn);

			FootingReinforcementData reinforcementData = reinfApp.GetReinforcementData();
			DataGeometry dataGeom = reinforcementData.Geometry;

			double dx0, dy0, ct, cb, HofTopp, dxp, dyp, Isk, Ikn, DofTopp, Hofp, Int;
			FootingReinforcementData.ComputeSectionOffsets(reinforcementData.Geometry, false,
				out dx0, out dy0, out ct, out cb,
				out HofTopp,
				out dxp, out dyp,
				out Isk, out Ikn,
				out DofTopp,
				out Hofp, out Int);

#region Формируем входные данные
			// nogoDTPR becomes true without UI, when ReadFootingGeometry returns true, or when the
			// user answers Yes. Answering No leaves it false, so the method returns false.
			bool nogoDTPR = false;

			// диалоговое окно показывается только при интерактивной работе расчета
			if (reinfApp.ExtensionContext.Control.NoUI)
			{
				nogoDTPR = true;
			}
			else
			{
				if (RobApp.ReadFootingGeometry(ref foot, dataGeom.typeFooting == TypeFooting.TRAPEZOID,
					dx0, dy0, dyp, Isk, Ikn, DofTopp, ct, cb,
					Hofp, Int, HofTopp, dxp, Rbn))
				{
					nogoDTPR = true;
				}
				else if (MessageBox.Show(Texts.GeometryChangedText(), Texts.ProgressImportFromRobotText(), MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					nogoDTPR = true;
				}
			}
#endregion

			if (nogoDTPR)
			{
				// LoadCount is saved, zeroed while parameters load, and restored afterwards.
				int prevBarsCount = reinfApp.GetReinforcementData().LoadCount;
				reinfApp.GetReinforcementData().LoadCount = 0;
				IRConcrFooting RobotFoundation = (IRConcrFooting)foot;

				RCReinforcement rh = (RCReinforcement)foot.Reinforcement;
				RCReinforcingBars bars = rh.Bars;
				SecondaryBarSet secondaryBars = reinfApp.GetReinforcementData().SecondaryBars;
				BarSetBase barSets = reinfApp.GetReinforcementData().BarSets;

				// A preset footing without Robot reinforcement clears both sets. barSets' enabled
				// flag comes from the same check, so here it is false.
				if (findExisting && !RobotFootingBuilder.HasReinforcement((IRConcrReinforcement)rh))
				{
					flagFound = false;

					barSets.SetDataEnabled(RobotFootingBuilder.HasReinforcement((IRConcrReinforcement)rh));
					barSets.Reset();
					secondaryBars.SetDataEnabled(false);
					secondaryBars.Reset();
				}
				else
				{
					// Loads parameters stored under the footing's UniqueId, the key that
					// ExportFootingToRobot saves to.
					flagFound = reinfApp.Robot.Parameters.LoadFromHost(RobotFoundation.UniqueId, REXSystem.DataOperationType.Data);
				}

				secondaryBars = reinfApp.GetReinforcementData().SecondaryBars;
				barSets = reinfApp.GetReinforcementData().BarSets;

				// Stored data is applied to the secondary bars only in interactive runs.
				if (flagFound && !findExisting)
				{
					secondaryBars.Reset();
					FootingSpreadExtension2.ApplyReinforcementData(reinfApp, RobApp, reinfApp.GetReinforcementData().Geometry, ref secondaryBars);
				}

				reinfApp.GetReinforcementData().LoadCount = prevBarsCount;

				double[] arrayBoundaryBox = REXGeomUtilityBase.GetBoundaryBox(input.BottomOutline);

				// Используемый тип арматурной стали
				NamedItem steelGrade = new NamedItem();
				// Transverse steel is added first and longitudinal second, so consumers can rely
				// on that index order.
				steelGrade.Strength = reinfSettings.TranSteelStrength;
				steelGrade.SetName(reinfSettings.TranSteelName);
				steelGradeNames.Add(steelGrade);
				steelGrade = new NamedItem();
				steelGrade.Strength = reinfSettings.LongSteelStrength;
				steelGrade.SetName(reinfSettings.LongSteelName);
				steelGradeNames.Add(steelGrade);

				bool findedBars = false;
				double maxSizeLongitBars = 0.0, maxSizeTransvBars = 0.0;
				// Without stored parameters, the bars actually placed in Robot are read and
				// classified.
				if (!flagFound)
				{
					#region	Получаем информацию о расставленных пользователем стержнях.
					if (bars.Count > 0)
					{
						if (!findExisting)
						{
							// Progress gets one step per Robot bar plus a fixed eight.
							reinfApp.System.SystemBase.Tools.Prograss.Steps = bars.Count + 8;
						}

						RobotBarReader barReader = new RobotBarReader();

						List<RobotBar> mainBars = barReader.ReadBars(rh, bars, findExisting ? null : reinfApp.System.SystemBase.Tools.Prograss);

						TransformDbl cor = new TransformDbl();
						// The origin is the box centre in plan, with x and y swapped and x
						// negated, plus the negated lower z. For x 0..2, y 0..4 and z -0.5..0 it
						// is (2, -1, 0.5).
						cor.Origin = new double[3] { (arrayBoundaryBox[4] + arrayBoundaryBox[1]) / 2.0, -(arrayBoundaryBox[3] + arrayBoundaryBox[0]) / 2.0, -Math.Min(arrayBoundaryBox[5], arrayBoundaryBox[2]) };
						// This basis is the reverse quarter turn of the export frame: X along
						// global Y, Y along negative global X.
						cor.BasisX = new double[3] { 0.0, 1.0, 0.0 };
						cor.BasisY = new double[3] { -1.0, 0.0, 0.0 };
						cor.BasisZ = new double[3] { 0.0, 0.0, 1.0 };

						BarClassifier FriezeReinforcement = new BarClassifier(reinfCode, reinfSettings, cor);
						// Classify sorts the read bars into zone lengths and bends, additional
						// rods, top and bottom parameters, and text entries.
						FriezeReinforcement.Classify(ref mainBars, out lengthsZones, out innessZones,
							out parametersUp, out lengthAdditionalRods, out innessAdditionalRods, out parametersDown, out textRods, out textRawAdditionalRods);

						if (!findExisting)
						{
							reinfApp.System.SystemBase.Tools.Prograss.Step();
						}
					}

					// Set even when Robot has no bars; the maxima then stay zero and the full
					// calculation cover is used below.
					findedBars = true;

					foreach (BarGeometry lengthsZone in lengthsZones)
					{
						if (lengthsZone.Diameter > maxSizeLongitBars)
							maxSizeLongitBars = lengthsZone.Diameter;
					}

					foreach (HookParametersRecord lengthAdditionalRod in lengthAdditionalRods)
					{
						if (lengthAdditionalRod.Diameter > maxSizeTransvBars)
							maxSizeTransvBars = lengthAdditionalRod.Diameter;
					}
					#endregion
				}
				else
				{
					// With stored data, main bars are enabled only if the Robot footing actually
					// holds reinforcement.
					barSets.SetDataEnabled(RobotFootingBuilder.HasReinforcement((IRConcrReinforcement)rh));

					if (!barSets.DataEnabled())
						barSets.Reset();

					TransformDbl cor = new TransformDbl();
					cor.Origin = new double[3] { (arrayBoundaryBox[4] + arrayBoundaryBox[1]) / 2.0, -(arrayBoundaryBox[3] + arrayBoundaryBox[0]) / 2.0, -Math.Min(arrayBoundaryBox[5], arrayBoundaryBox[2]) };

					// For RSA-sourced data, or when only secondary bars are enabled, every stored
					// bar in all five collections is moved into the import frame.
					if (reinfApp.GetReinforcementData().SourceProgram == eSourceProgram.RSA ||
						(!barSets.DataEnabled() &&
						secondaryBars.DataEnabled()))
					{
						cor.BasisX = new double[3] { 0.0, 1.0, 0.0 };
						cor.BasisY = new double[3] { -1.0, 0.0, 0.0 };
						cor.BasisZ = new double[3] { 0.0, 0.0, 1.0 };

						foreach (BarEntry rod in barSets.LinkItems())
						{
							rod.Transform(cor);	// Смещаем по координатам
						}
						foreach (BarEntry rod in barSets.AnchorItems())
						{
							rod.Transform(cor);
						}
						foreach (RebarBar rod in barSets.BarItems())
						{
							rod.Transform(cor);
						}
						foreach (BarEntry rod in secondaryBars.LinkItemsList())
						{
							rod.Transform(cor);
						}
						foreach (RebarBar rod in secondaryBars.BarItemsList())
						{
							rod.Transform(cor);
						}
					}

					reinforcementData.Geometry = BuildFootingGeometry();

					if (barSets.DataEnabled())
					{
						// When main bars are enabled, the cover comes from the stirrup cover
						// instead of being derived from diameters.
						double backCover = reinfApp.GetReinforcementData().Stirrups.Cover;
						NamedDistance cv = new NamedDistance(BuildCoverParameterName(backCover), backCover);
						ElementCounter.SetCovers(cv, cv, cv, null, null);
					}
					else
					{
						findedBars = true;

						double maxBarsDiameter = 0.0;

						foreach (BarEntry rod in secondaryBars.LinkItemsList())
						{
							// Each link's diameter is checked in turn. The largest secondary link
							// counts as longitudinal and the largest secondary rod as transverse.
							maxBarsDiameter = rod.GetGeometry().Diameter;
							if (maxBarsDiameter > maxSizeLongitBars)
								maxSizeLongitBars = maxBarsDiameter;
						}
						foreach (RebarBar rod in secondaryBars.BarItemsList())
						{
							maxBarsDiameter = rod.GetRecord().Diameter;
							if (maxBarsDiameter > maxSizeTransvBars)
								maxSizeTransvBars = maxBarsDiameter;
						}

						// Main bars are reset once the diameters are taken, since only secondary
						// data is kept in this branch.
						barSets.Reset();
					}
				}

				if (findedBars)
				{
					IRCFootCalculationOptions calcOpt = foot.CalculationOptions;
					// Clear cover is the footing cover less the transverse diameter and half the
					// longitudinal one. A cover of 0.05 with 0.01 transverse and 0.02 longitudinal
					// bars gives 0.03; a negative result is clamped to 0.
					double fCov = calcOpt.Cover - maxSizeTransvBars - 0.5 * maxSizeLongitBars;

					if (fCov < 0.0) fCov = 0.0;

					NamedDistance cv = new NamedDistance(BuildCoverParameterName(fCov), fCov);
					ElementCounter.SetCovers(cv, cv, cv, null, null);
				}

				reinfApp.GetReinforcementData().DesignCode = RobApp.GetDesignCode();
				reinfApp.GetReinforcementData().ProgramName = RobApp.GetProgramName();
				// The comment is the name of Robot's active code for real RC reinforcement.
				reinfApp.GetReinforcementData().Comment = RobApp.GetCodeName(((RobotApplication)ThisExtension.Robot.RobotApplication).Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_RC_REAL_REINF));

				return true;
			}

			// Reached only when the user answered No to the geometry-change question.
			return false;
		}
	}
}
