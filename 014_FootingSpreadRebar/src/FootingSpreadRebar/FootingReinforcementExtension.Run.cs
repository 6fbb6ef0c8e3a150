/*
 * Runs the spread-footing reinforcement command in three modes: a calculation import from Robot,
 * an export to Robot, and a rebuild of the rebars in Revit. OnRun reads the Robot link settings
 * first, and the hasData, runCalculation and isRCad flags then pick a path. The calculation path
 * clears the old data, calls CalculateBars and stores its output in the secondary bar set. It then
 * generates rebars, calls ResetState and returns. The other paths build the bottom, column and
 * pedestal parameters and run a CalculationRunner, then either export to Robot or replace the
 * module's rebars. The methods share the state behind ext.GetData() (NeedsRebarUpdate,
 * IsManualOverride, SourceProgram, BarSets, SecondaryBars) and the PrimaryRebars, CollectedRebars
 * and ExtraRebars lists, which ResetState clears.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.REX.Common;
using FootingReinforcement;
using RobotFootingExport;
using DrawingOptions;
using Measurement;
using RexExtensions;
using eSourceProgram = REX.DReinfFootingSpread.eSourceProgram;

namespace FootingSpreadRebar
{
    using BarGeometry = FootingReinforcement.BarGeometry;
    internal partial class FootingReinforcementExtension : REX.Common.REXExtensionObject, IExportCommand
    {
        /// <summary>
        /// OnRun
        /// </summary>
        public virtual void OnRun()
        {
            // Every later step reads and writes the shared footing data through ext.GetData(). The
            // explicit cast throws InvalidCastException if ThisExtension is not an ExtensionHost.
            ExtensionHost ext = (ExtensionHost)ThisExtension;

            #region 【デモ版で対応外の断面である場合エラーメッセージを表示し処理を中断】

            // Both elements are fetched before the level test. Only the demo branch below reads
            // them, and it reads them only for their section types.
            REX.Common.Revit.Geometry.REXElement mainElement = ElementCounter.GetMainElement();
            ColumnSectionProvider sections = ElementCounter.GetColumnSections();
            // Index 0 is the first column section. Its sectionBase type is checked together with
            // the main element's long and width sections.
            REX.Common.Revit.Geometry.REXElement baseElement = sections.GetSection(0);

            if (ext.System.Level == REXLevel.Demo)
            {
                // The && binds tighter than ||, so this reads: long not rectangular, or width not
                // rectangular, or base neither rectangular nor undefined. For example, a
                // rectangular main element with an Undefined base section passes, while a circular
                // long section fails whatever the base is.
                if (mainElement.sectionLong.type != REX.Common.Geometry.REXSectionType.Rectangular ||
                    mainElement.sectionWidth.type != REX.Common.Geometry.REXSectionType.Rectangular ||
                    baseElement.sectionBase.type != REX.Common.Geometry.REXSectionType.Rectangular &&
                    baseElement.sectionBase.type != REX.Common.Geometry.REXSectionType.Undefined)
                {
                    // The method returns right after the message, before any data flag, database
                    // or rebar has been touched.
                    MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
                        REX.DReinfFootingSpread.Resources.Strings.Texts.DemoVersionInfoText(),
                        REX.DReinfFootingSpread.Resources.Strings.Texts.ModuleDescriptionText(),
                        MessageBoxButtons.OK);
                    return;
                }
            }

            #endregion

            //リンク機能での連携かどうかのフラグ
            bool isRCad = ext.ExtensionContext.Control.RunContext == "RCad";

            // result stays at its default unless the unchanged-calculation branch fills its
            // Directions or a CalculationRunner runs further down.
            CalculationResult result = default(CalculationResult);
            CalculationRunner runner = null;
            bool runCalculation = false;
            bool exportOption = false;
            bool runFromRobot = false;

            // Besides the three locals, this fills the isImportMode and elementIds fields. Its
            // return value gates every Robot-specific branch below.
            bool hasData = ReadRobotSettings(
                out runCalculation,
                out exportOption,
                out runFromRobot,
                out isImportMode,
                out elementIds);

            // When a Robot footing object is already present, progress display is turned off. The
            // later progress calls are also guarded by !isFootingLoaded.
            bool isFootingLoaded = (RobotFoot != null);
            if (isFootingLoaded)
            {
                ShowProgress = false;
            }

            // The builder exists only when Robot data was read. Its bar and shape database names
            // become the Controller's databases before any rebar options are populated.
            RobotFootingBuilder code = null;
            if (hasData)
            {
                ext.GetData().SetNeedsRebarUpdate(true);
                code = new RobotFootingBuilder((RobotOM.RobotApplication)ThisExtension.Robot.RobotApplication, reinfSettings);
                Controller.SetBarDatabase(code.GetBarDatabaseName());
                Controller.SetShapeDatabase(code.GetShapeDatabaseName());
            }

            //配筋情報を取得
            if ((hasData && !runCalculation) || isRCad)
            {
                // Creating the settings object here matters later: the family generation near the
                // end reads reinfSettings under a condition that this block always covers. So they
                // are never null there.
                if (reinfSettings == null)
                {
                    reinfSettings = new REX.Common.Robot.RobotReinfSettings();
                }
                REXContext context = ThisExtension.ThisApplication.Context2;
                try
                {
                    // Any exception from Read is discarded, and the run continues with whatever
                    // values the settings object holds at that point.
                    reinfSettings.Read(ref context);
                }
                catch (Exception)
                {
                }
            }

            // This stays false outside RCad runs. It suppresses rebar family generation and the
            // extra-bar export for formwork-only RCad settings.
            bool isReinfSettingFormwork = false;
            if (isRCad)
            {
                // reinfSettings cannot be null here, because the block above creates it whenever
                // isRCad is true.
                isReinfSettingFormwork = reinfSettings.FormworkOnly;
                if (!isReinfSettingFormwork)
                {
                    ext.GetData().SetNeedsRebarUpdate(true);
                    Controller.SetBarDatabase(reinfSettings.BarDbName);
                    Controller.SetShapeDatabase(reinfSettings.ShapeDbName);
                }
                else
                {
                    // With formwork only, the main bar set is disabled, so the later builders and
                    // ExportRebarSet calls skip it unless IsManualOverride is false and re-enables
                    // it.
                    ext.GetData().BarSets.SetDataEnabled(false);
                }
            }

            // Rebar options are rebuilt only when an update is pending and the run has an outside
            // source (Robot data or RCad). Otherwise the Controller keeps its current data.
            if (ext.GetData().NeedsRebarUpdate())
            {
                if (hasData || isRCad)
                {
                    Controller.ResetData(false);
                    PopulateRebarOptionsFromLists();
                }
            }

            // Precedence again puts && before ||. The view refreshes when the run context is
            // neither Robot nor RCad, or when it is Robot with a calculation requested and either
            // selection verification off or a run started from Robot. For example, Robot with
            // runCalculation true, VerifySelection true and runFromRobot false gives no refresh.
            if (ext.ExtensionContext.Control.RunContext != "Robot" &&
                ext.ExtensionContext.Control.RunContext != "RCad" ||
                ext.ExtensionContext.Control.RunContext == "Robot" && runCalculation &&
                (!ext.ExtensionContext.Control.VerifySelection || runFromRobot))
            {
                RefreshView(ext);
            }

            // Secondary bars only belong to data imported from a calculation, so an RST source
            // starts with them emptied.
            if (ext.GetData().SourceProgram == eSourceProgram.RST)
            {
                ext.GetData().SecondaryBars.Reset();
            }

            // These buffers are filled by reference by the builders and renumbering calls below.
            // The same instances are then passed on to the runner, the exporters and
            // GenerateFootingRebars.
            Rcad.Common.RCAD_DB_Bar[] rcadBars = null;
            PointGeometryData pointData = default(PointGeometryData);
            BarParameters barParameters = default(BarParameters);
            FootingOutline sectionInfo = new FootingOutline();
            GenerationContext genContext = default(GenerationContext);
            DowelParameters dowelParameters = default(DowelParameters);
            DrawingOptionsValues drawingOptions = default(DrawingOptionsValues);

            // genContext must be filled here before ApplyBasePoint and every builder, all of which
            // take it as input.
            FillFootingSection(ref genContext, ref sectionInfo, ext);
            // The third argument is true for every source except RST.
            ext.GetData().ApplyBasePoint(ext, genContext, ext.GetData().SourceProgram != eSourceProgram.RST, ext.GetData().SourceProgram, eSourceProgram.RST);

            //解析実行
            if (hasData)
            {
                // The calculation path always ends in ResetState and a return, so nothing after
                // this block runs when runCalculation is true.
                if (runCalculation)
                {
                    //データクリア
                    OnClear();

                    //Robot連携判定
                    if (ThisExtension.Robot.Connect())
                    {
                        // These receive the outputs of CalculateBars. jointLength is read after
                        // the try block, so it relies on CalculateBars assigning it through its
                        // out parameter.
                        List<BarGeometry> barGeometries;
                        List<HookParametersRecord> hookRecords;
                        List<List<CurveSegment>> hookCurves, linkCurves;
                        List<NamedItem> namedItems;
                        ConcreteStrength layoutInfo;
                        List<BarEntry> barEntries;
                        List<RebarBar> rebarBars;
                        List<double[]> barVectors, hookVectors;
                        NamedDistance jointLength = null;

                        // The update flag is set before AttachElements and the bar calculation, so
                        // the renumbering step below takes the database variant unless a call in
                        // between clears it.
                        ext.GetData().SetNeedsRebarUpdate(true);
                        Controller.AttachElements(ElementCounter);
                        if (ElementCounter.ElementCount() == 0)
                        {
                            // Only reached when AttachElements left the counter empty.
                            ValidateSelectedElements();
                        }
                        // Rebars hosted by the footing are deleted before the new bars are
                        // calculated, so the later GenerateFootingRebars call does not add to old
                        // ones.
                        DeleteHostedRebars(ext);

                        bool isUnchanged = false;
                        result = default(CalculationResult);

                        try
                        {
                            // Data files older than version 8 get their geometry synchronised
                            // before the bar sets are reset and recalculated. The export path does
                            // the same.
                            if (FootingReinforcementData.FileVersion < 8d)
                            {
                                SyncGeometryData(ext.GetData());
                            }
                            ext.GetData().BarSets.Reset();
                            ext.GetData().SecondaryBars.Reset();

                            // When CalculateBars returns false, nothing is stored. Execution still
                            // continues to the joint-length check and GenerateFootingRebars with
                            // the default result.
                            if (CalculateBars(genContext,
                                out barGeometries,
                                out hookRecords,
                                out linkCurves,
                                out hookCurves,
                                out barVectors,
                                out hookVectors,
                                out namedItems,
                                out layoutInfo,
                                out jointLength,
                                out barEntries,
                                out rebarBars,
                                out isUnchanged))
                            {
                                BarSetBase barSets = ext.GetData().BarSets;
                                SecondaryBarSet secondaryBars = ext.GetData().SecondaryBars;

                                // For a changed calculation the main bar set is disabled and the
                                // secondary set enabled and emptied, so the imported bars replace
                                // any earlier secondary data.
                                if (!isUnchanged)
                                {
                                    barSets.SetDataEnabled(false);
                                    secondaryBars.SetDataEnabled(true);
                                    secondaryBars.Reset();

                                    // The four lists are filled in this order: link items, link
                                    // hooks, bar items, hook items. The index pairing below relies
                                    // on the link and bar item positions.
                                    foreach (BarEntry entry in barEntries)
                                    {
                                        secondaryBars.LinkItemsList().Add(entry);
                                    }
                                    foreach (List<CurveSegment> curves in linkCurves)
                                    {
                                        // Each curve list becomes one CurveEntry, so one entry
                                        // corresponds to one bar's hook or link shape.
                                        CurveEntry linkEntry = new CurveEntry(curves.ToArray());
                                        secondaryBars.LinkHooksList().Add(linkEntry);
                                    }
                                    foreach (RebarBar bar in rebarBars)
                                    {
                                        secondaryBars.BarItemsList().Add(bar);
                                    }
                                    foreach (List<CurveSegment> curves in hookCurves)
                                    {
                                        CurveEntry hookEntry = new CurveEntry(curves.ToArray());
                                        secondaryBars.HookItemsList().Add(hookEntry);
                                    }

                                    if (ext.GetData().NeedsRebarUpdate())
                                    {
                                        // Both variants rewrite the geometries, hook records and
                                        // named items in place. They also fill pointData and
                                        // rcadBars, which GenerateFootingRebars reads later.
                                        RenumberBarsByDatabase(ref barGeometries, ref hookRecords, ref namedItems, ref pointData, ref rcadBars);
                                    }
                                    else
                                    {
                                        RenumberBarsByRevitTypes(ref barGeometries, ref hookRecords, ref namedItems, ref pointData, ref rcadBars);
                                    }

                                    // Geometry is attached only when the counts match, pairing by
                                    // index. For example, with 4 link items and 4 geometries, item
                                    // 2 gets geometry 2 carrying barVectors[2]. With 4 and 3, no
                                    // item gets geometry.
                                    if (secondaryBars.LinkItemsList().Count == barGeometries.Count)
                                    {
                                        for (int geometryIndex = 0; geometryIndex < barGeometries.Count; geometryIndex++)
                                        {
                                            BarGeometry geometry = barGeometries[geometryIndex];
                                            // The geometry is modified before SetGeometry, so each
                                            // link item receives its geometry together with its
                                            // direction vector.
                                            geometry.Vector = barVectors[geometryIndex];
                                            secondaryBars.LinkItemsList()[geometryIndex].SetGeometry(geometry);
                                        }
                                    }
                                    // Hook records pair with bar items by index under the same
                                    // equal-count rule. Each record carries hookVectors at its
                                    // index.
                                    if (secondaryBars.BarItemsList().Count == hookRecords.Count)
                                    {
                                        for (int hookIndex = 0; hookIndex < hookRecords.Count; hookIndex++)
                                        {
                                            HookParametersRecord record = hookRecords[hookIndex];
                                            record.Vector = hookVectors[hookIndex];
                                            secondaryBars.BarItemsList()[hookIndex].SetHook(record);
                                        }
                                    }

                                    // The base point is applied while SourceProgram still holds
                                    // its old value. Only after that is the source switched to
                                    // RSA.
                                    ext.GetData().ApplyBasePoint(ext, genContext, ext.GetData().SourceProgram != eSourceProgram.RST, ext.GetData().SourceProgram, eSourceProgram.RST);
                                    ext.GetData().SourceProgram = eSourceProgram.RSA;
                                    // A manual override keeps BarSets from being re-enabled later
                                    // in OnRun by the IsManualOverride check.
                                    ext.GetData().IsManualOverride = true;
                                }
                                else if (barSets.DataEnabled())
                                {
                                    // When the calculation is unchanged and the main bar set is
                                    // still active, the stored parameter groups are refreshed
                                    // instead of replaced.
                                    ext.GetData().TopBars.Refresh();
                                    ext.GetData().BottomBars.Refresh();
                                    ext.GetData().Stirrups.Refresh();
                                    ext.GetData().Spacing.Refresh();

                                    bool isDoubleLayer = ext.GetData().BottomBars.IsDoubleLayer;
                                    // Each layer gets two direction vectors, so a double bottom
                                    // layer gives four entries and a single layer gives two.
                                    result.Directions = new double[isDoubleLayer ? 4 : 2][];
                                    if (ext.GetData().SourceProgram == eSourceProgram.RSA)
                                    {
                                        // RSA data runs the first bar direction along +X and the
                                        // second along -Y. A double layer repeats the pair, giving
                                        // {1,0,0}, {0,-1,0}, {1,0,0}, {0,-1,0}.
                                        result.Directions[0] = new double[] { 1d, 0d, 0d };
                                        result.Directions[1] = new double[] { 0d, -1d, 0d };
                                        if (isDoubleLayer)
                                        {
                                            result.Directions[2] = new double[] { 1d, 0d, 0d };
                                            result.Directions[3] = new double[] { 0d, -1d, 0d };
                                        }
                                    }
                                    else
                                    {
                                        // Other sources swap the order: +Y first, then +X,
                                        // repeated for a second layer.
                                        result.Directions[0] = new double[] { 0d, 1d, 0d };
                                        result.Directions[1] = new double[] { 1d, 0d, 0d };
                                        if (isDoubleLayer)
                                        {
                                            result.Directions[2] = new double[] { 0d, 1d, 0d };
                                            result.Directions[3] = new double[] { 1d, 0d, 0d };
                                        }
                                    }
                                }
                                else
                                {
                                    // Unchanged results with the main set disabled get the same
                                    // base-point, source and override handling as newly calculated
                                    // ones, without refreshing the parameter groups.
                                    ext.GetData().ApplyBasePoint(ext, genContext, ext.GetData().SourceProgram != eSourceProgram.RST, ext.GetData().SourceProgram, eSourceProgram.RST);
                                    ext.GetData().SourceProgram = eSourceProgram.RSA;
                                    ext.GetData().IsManualOverride = true;
                                }
                            }
                        }
                        catch (Exception e)
                        {
                            // Any exception in the calculation is logged and the progress window
                            // hidden. The method then returns at once, skipping rebar generation,
                            // parameter saving and ResetState.
                            Logging.Logger.WriteLine("");
                            Logging.Logger.WriteException(Logging.Logger.LogSeverity.Error, "Reinforcement import exception!: ", e);
                            ext.System.SystemBase.Tools.Prograss.Hide();
                            return;
                        }

                        // 継手長が指定されているかの判定
                        if (jointLength.GetName() != "" && jointLength.distance >= 0.01)
                        {
                            // Joint lengths are set only when the name is non-empty and the
                            // distance is at least 0.01. For example, a distance of 0.005 is
                            // ignored. The same value fills the first three slots and the last two
                            // get null.
                            ElementCounter.SetJointLengths(jointLength, jointLength, jointLength, null, null);
                        }
                        if (ElementCounter.GetAdditionalItems().Count > 0)
                        {
                            // layoutInfo comes from CalculateBars and is applied only when the
                            // counter holds additional items.
                            ApplyLayoutInfo(ref layoutInfo);
                        }

                        if (!isFootingLoaded)
                        {
                            ext.System.SystemBase.Tools.Prograss.Step();
                        }
                        // The last argument is true on this path regardless of the source program.
                        GenerateFootingRebars(result, genContext, pointData, rcadBars, ext, true);
                        if (!isFootingLoaded)
                        {
                            ext.System.SystemBase.Tools.Prograss.Steps = 1;
                        }

                        // The source is set to RSA again after generation, and the update flag is
                        // set, before the parameters are saved with the footing.
                        ext.GetData().SourceProgram = eSourceProgram.RSA;
                        ext.GetData().SetNeedsRebarUpdate(true);
                        SaveRebarParameters(ext);
                    }
                    if (!isFootingLoaded)
                    {
                        ext.System.SystemBase.Tools.Prograss.Hide();
                    }
                    // ResetState closes the Controller and clears the element and rebar lists, so
                    // the next run starts from empty collections.
                    ResetState();
                    return;
                }
            }

            // This condition is covered by the earlier settings-reading block, so reinfSettings is
            // non-null here. The final false marks the main families. The call further down passes
            // true for the secondary set.
            if (hasData && !runCalculation || isRCad && !isReinfSettingFormwork)
            {
                //標準配筋
                GenerateRebarFamilies(
                    reinfSettings.BarDbName,
                    reinfSettings.RsaBarDiamName,
                    reinfSettings.RsaBarSteel,
                    reinfSettings.RsaStirDiamName,
                    reinfSettings.RsaStirSteel,
                    true,
                    false);
            }

            // Without a manual override the main bar set is always rebuilt, even if an RCad
            // formwork-only run disabled it earlier.
            if (!ext.GetData().IsManualOverride)
            {
                ext.GetData().BarSets.SetDataEnabled(true);
            }

            if (ext.GetData().BarSets.DataEnabled())
            {
                if (ext.GetData().NeedsRebarUpdate())
                {
                    // The builders run in order: bottom bars, column dowels, pedestal. Each fills
                    // its own parameter struct and the shared pointData and rcadBars by reference.
                    // The simple variants are used while a rebar update is pending, the detailed
                    // ones otherwise.
                    BuildBottomRebarsSimple(genContext, ref barParameters, ref pointData, ref rcadBars, ext);
                    BuildColumnRebarsSimple(genContext, ref dowelParameters, ref pointData, ref rcadBars, ext);
                    BuildPedestalRebarsSimple(ref drawingOptions, ref pointData, ref rcadBars, ext);
                }
                else
                {
                    BuildBottomRebarsDetailed(genContext, ref barParameters, ref pointData, ref rcadBars, ext);
                    BuildColumnRebarsDetailed(genContext, ref dowelParameters, ref pointData, ref rcadBars, ext);
                    BuildPedestalRebarsDetailed(ref drawingOptions, ref pointData, ref rcadBars, ext);
                }
                // The runner takes copies of the five values as they stand after the builders. Its
                // result replaces any directions set earlier in this method.
                runner = new CalculationRunner(genContext, pointData, barParameters, dowelParameters, drawingOptions);
                result = runner.Run();
            }

            // Extra bars are exported unless the run is formwork-only. An RST source needs at
            // least one extra rebar. Other sources need an RCad run or Robot data without
            // calculation. For example, a non-RST RCad run with zero extras gives true here, so
            // ExportDefaultLayout runs even though ExportRebarBars is skipped.
            bool exportExtraBars = !isReinfSettingFormwork &&
                (ext.GetData().SourceProgram == eSourceProgram.RST && ExtraRebars.Count > 0 ||
                 ext.GetData().SourceProgram != eSourceProgram.RST && (isRCad || hasData && !runCalculation));
            if (exportExtraBars && ExtraRebars.Count > 0)
            {
                ExportRebarBars(ref pointData, ref rcadBars);
            }

            if (hasData && !runCalculation || isRCad && !isReinfSettingFormwork)
            {
                if (ext.GetData().SecondaryBars.DataEnabled())
                {
                    // Secondary families are generated only when the secondary set is enabled. The
                    // final true distinguishes them from the main families generated above.
                    GenerateRebarFamilies(
                        reinfSettings.BarDbName,
                        reinfSettings.RsaBarDiamName,
                        reinfSettings.RsaBarSteel,
                        reinfSettings.RsaStirDiamName,
                        reinfSettings.RsaStirSteel,
                        true,
                        true);
                }
            }

            //Robotへの出力
            if (hasData && !runCalculation)
            {
                // This path sends the results to Robot and always returns. Revit rebars are not
                // regenerated and SaveRebarParameters is not called.
                if (ThisExtension.Robot.Connect())
                {
                    if (!isFootingLoaded)
                    {
                        ext.System.SystemBase.Tools.Prograss.Show(1);
                        ext.System.SystemBase.Tools.Prograss.Header = REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText();
                        ext.System.SystemBase.Tools.Prograss.Text = REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressExportToRobotText();
                        ext.System.SystemBase.Tools.Prograss.Steps = 0;
                    }

                    try
                    {
                        // Layout data is read from the counter just before export, and the count
                        // of exported items comes back in exportedCount.
                        ConcreteStrength layoutData = ElementCounter.GetLayoutInfo();
                        int exportedCount = 0;
                        if (FootingReinforcementData.FileVersion < 8d)
                        {
                            SyncGeometryData(ext.GetData());
                        }
                        ExportFootingToRobot(genContext, barParameters, dowelParameters, drawingOptions, pointData, result, rcadBars, ext, runFromRobot, exportOption, layoutData, out exportedCount);
                        if (!isFootingLoaded)
                        {
                            ext.System.SystemBase.Tools.Prograss.Steps = 1;
                        }
                    }
                    catch (Exception e)
                    {
                        Logging.Logger.WriteLine("");
                        // Export failures are only logged. The progress window is still hidden and
                        // the method returns as on success.
                        Logging.Logger.WriteException(Logging.Logger.LogSeverity.Error, "Reinforcement export exception!: ", e);
                    }
                }
                if (!isFootingLoaded)
                {
                    ext.System.SystemBase.Tools.Prograss.Hide();
                }
                return;
            }

            // Revit output is rebuilt when there is no manual override, or a non-RST source has
            // enabled secondary bars holding at least one link or bar item, or the run is RCad, or
            // isDataChanged is set. Otherwise control goes straight to saving the parameters.
            if (!ext.GetData().IsManualOverride ||
                (ext.GetData().SourceProgram != eSourceProgram.RST && ext.GetData().SecondaryBars.DataEnabled() &&
                 (ext.GetData().SecondaryBars.LinkItemsList().Count > 0 || ext.GetData().SecondaryBars.BarItemsList().Count > 0)) ||
                (isRCad || isDataChanged))
            {
                ext.GetData().ProgramName = Controller.GetProgramName();
                if (ext.GetData().SourceProgram == eSourceProgram.RST && ext.GetData().NeedsRebarUpdate())
                {
                    // The design code is taken from the Controller only for RST data with a
                    // pending update.
                    ext.GetData().DesignCode = ((NamingSource)Controller).GetDesignCode();
                }

                if (ShowProgress)
                {
                    // The progress window shows a single step and opens only when ShowProgress is
                    // still true, which means no Robot footing object was present at start.
                    IREXProgress progress = ext.System.SystemBase.Tools.Prograss;
                    progress.Header = REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText();
                    progress.Steps = 1;
                    progress.Show(1);
                }

                if (exportExtraBars)
                {
                    ExportDefaultLayout(pointData);
                }

                // The main bar set is reset before export, so ExportRebarSet or
                // ExportRebarSetDefault starts from an empty set.
                ext.GetData().BarSets.Reset();
                if (ext.GetData().BarSets.DataEnabled())
                {
                    if (ext.GetData().NeedsRebarUpdate())
                    {
                        ExportRebarSet(result, pointData, ext.GetData().ProgramName);
                    }
                    else
                    {
                        ExportRebarSetDefault(result, pointData);
                    }
                }

                // A true return from the RCad export ends the run without deleting or generating
                // Revit rebars and without saving parameters.
                if (RunRCadExport(genContext, barParameters, dowelParameters, drawingOptions, pointData, result, rcadBars, ext))
                {
                    ext.System.SystemBase.Tools.Prograss.Hide();
                    return;
                }

                if (!ext.GetData().IsCustom)
                {
                    // the module's bars of an earlier run (their ids stored with the footing) give way to the new ones
                    DeleteCreatedRebars(ext);
                    // The last argument is true for every source except RST, unlike the
                    // calculation path, which always passes true.
                    GenerateFootingRebars(result, genContext, pointData, rcadBars, ext, ext.GetData().SourceProgram != eSourceProgram.RST);
                }
            }

            // The catalog is disabled before the parameters are saved with the footing.
            ext.GetData().Catalog.IsEnabled = false;
            SaveRebarParameters(ext);

            if (ShowProgress)
            {
                ext.System.SystemBase.Tools.Prograss.Hide();
            }
        }

        /// <summary>
        /// OnClear
        /// </summary>
        /// <returns>該当要素有無を戻り値とする</returns>
        public virtual bool OnClear()
        {
            // Detaches this extension from every footing instance that carries its id. Along the
            // way it gathers each footing's stored rebars into PrimaryRebars. The result tells
            // whether anything of the module was present, as rebars or as a custom setup.
            ExtensionHost ext = (ExtensionHost)ThisExtension;

            // 基礎要素を取得し、このアドインのパラメータを解除する
            List<Autodesk.Revit.DB.FamilyInstance> extElements = CollectFootingInstances();

            // One state is recorded per instance, in the same index order as extElements.
            REX.Common.REXParameter.ParameterState[] states = new REX.Common.REXParameter.ParameterState[extElements.Count];
            for (int i = 0; i < extElements.Count; i++)
            {
                Autodesk.Revit.DB.Element element = extElements[i];
                states[i] = ext.Revit.Parameters.State(element);
                List<Autodesk.Revit.DB.Element> relations = new List<Autodesk.Revit.DB.Element>();
                List<string> extIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref relations);
                // Only footings tagged with this extension's name are processed. Others keep their
                // parameters.
                if (extIds.Contains(ThisApplication.Context2.Extension.Name))
                {
                    // LoadCount is zeroed before each load. The rebars are collected only when
                    // LoadFromHost succeeds, and the host parameters are removed either way.
                    ext.GetData().LoadCount = 0;
                    if (ext.Revit.Parameters.LoadFromHost(element))
                    {
                        CollectRebarsForHost(ext.GetData(), element);
                    }
                    ext.Revit.Parameters.RemoveFromHost(element);
                }
            }

            // IsCustom and the rebar count are read after the loop, so they reflect what the loads
            // above left in the shared data.
            bool isCustom = ext.GetData().IsCustom;
            int rebarCount = TotalRebarCount();

            RefreshView(ext);

            if (ShowProgress)
            {
                ext.System.SystemBase.Tools.Prograss.Hide();
            }
            // Returns true if any rebar was counted or the data is custom, even when no footing
            // carried the extension.
            if (rebarCount != 0 || isCustom)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// データ更新時の処理
        /// </summary>
        public virtual void OnDataBack()
        {
            // The parameter groups are refreshed first. Geometry is rebuilt last from
            // BuildFootingGeometry, after the refreshes.
            ExtensionHost ext = (ExtensionHost)ThisExtension;
            ext.GetData().GeometryLink.Refresh();
            ext.GetData().TopBars.Refresh();
            ext.GetData().Spacing.Refresh();
            ext.GetData().Stirrups.Refresh();
            ext.GetData().BottomBars.Refresh();
            ext.GetData().Geometry = BuildFootingGeometry();
        }

        /// <summary>
        /// 保持しているデータの解放
        /// </summary>
        public void ResetState()
        {
            // The Controller is closed, reset and stripped of its directories, in that order. Each
            // member is null-checked, so this is safe to call on partly initialised state.
            if (Controller != null)
            {
                Controller.Close();
                Controller.Reset();
                ((IDirectoryProvider)Controller).ClearDirectories();
            }
            if (ElementCounter != null)
            {
                // Lists are cleared but kept, while rebarEnumerator, SelectedElements, commandData
                // and RobotFoot are set to null. commandData must be assigned again before the
                // document-reading methods below can run.
                ElementCounter.Clear();
            }
            if (PrimaryRebars != null)
            {
                PrimaryRebars.Clear();
            }
            if (CollectedRebars != null)
            {
                CollectedRebars.Clear();
            }
            if (ExtraRebars != null)
            {
                ExtraRebars.Clear();
            }
            rebarEnumerator = null;
            if (FilteredElements != null)
            {
                FilteredElements.Clear();
            }
            SelectedElements = null;
            commandData = null;
            RobotFoot = null;
        }

        /// <summary>
        /// 鉄筋リストの初期化
        /// </summary>
        protected void ClearRebarLists()
        {
            // Unlike ResetState, there is no null check here, so both lists must already exist.
            PrimaryRebars.Clear();
            CollectedRebars.Clear();
        }

        /// <summary>
        /// パラメータ状態を反映し、必要なら鉄筋の欠落を確認する
        /// </summary>
        protected void ApplyParameterStates(REX.Common.REXParameter.ParameterState[] states)
        {
            ExtensionHost ext = (ExtensionHost)ThisExtension;
            // Missing rebars are confirmed only when ApplyRebarUpdates reports true.
            // UpdateParameterStates applies the same updates without that check.
            if (ApplyRebarUpdates(states, ext))
            {
                ConfirmMissingRebars(states);
            }
        }

        /// <summary>
        /// パラメータ状態の反映
        /// </summary>
        protected void UpdateParameterStates(REX.Common.REXParameter.ParameterState[] states)
        {
            ExtensionHost ext = (ExtensionHost)ThisExtension;
            ApplyRebarUpdates(states, ext);
        }

        /// <summary>
        /// 状態が初期値でない追加鉄筋をリストから除外
        /// </summary>
        protected void PruneHostRebars()
        {
            // Iterating from the end keeps removals from shifting unvisited entries. For example,
            // removing index 3 of 5 moves old index 4 to 3, which has already been checked.
            int lastIndex = ExtraRebars.Count - 1;
            for (int i = lastIndex; i >= 0; i--)
            {
                Autodesk.Revit.DB.Element rebar = ExtraRebars[i];
                REX.Common.Revit.Parameters.REXParameters parameters = ThisExtension.Revit.Parameters;
                // Null entries and rebars whose state equals the default value stay in the list.
                // Every other rebar is dropped.
                if (rebar != null && parameters.State(rebar) != default(REX.Common.REXParameter.ParameterState))
                {
                    ExtraRebars.Remove(ExtraRebars[i]);
                }
            }
        }

        /// <summary>
        /// 対象基礎に配置された鉄筋であれば追加鉄筋として登録
        /// </summary>
        /// <param name="element">対象鉄筋</param>
        protected bool TryAddHostRebar(Autodesk.Revit.DB.Structure.Rebar element)
        {
            // Host ids are compared as integers against each counted element. The rebar is added
            // once, at the first match, and the result says whether it was added.
            for (int j = 0; j < ElementCounter.ElementCount(); j++)
            {
                if (element.Host.Id.IntegerValue ==
                    ElementCounter.GetElement(j).Id.IntegerValue)
                {
                    ExtraRebars.Add(element);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 保存された鉄筋IDから対象基礎の鉄筋を取得
        /// </summary>
        protected void LoadRebarsFromDocument()
        {
            // Each id stored in the catalog is looked up in the active document. Ids that do not
            // resolve to a Rebar give null from the as-cast and are skipped. A null catalog adds
            // nothing.
            ExtensionHost ext = (ExtensionHost)ThisExtension;

            FootingReinforcementData.ReinforcementCatalog backUpInfo = ext.GetData().Catalog;
            if (backUpInfo != null)
            {
                for (int rebarIndex = 0; rebarIndex < backUpInfo.IndexCount(); rebarIndex++)
                {
                    Autodesk.Revit.DB.ElementId elementId =
                        new Autodesk.Revit.DB.ElementId(backUpInfo.GetIndexAt(rebarIndex));

                    Autodesk.Revit.DB.Structure.Rebar rebarElement =
                        commandData.Application.ActiveUIDocument.Document.get_Element(elementId) as Autodesk.Revit.DB.Structure.Rebar;

                    if (rebarElement != null)
                    {
                        // The break stops after the first matching footing, so each stored rebar
                        // is added at most once per call.
                        for (int j = 0; j < ElementCounter.ElementCount(); j++)
                        {
                            if (rebarElement.Host.Id.IntegerValue ==
                                ElementCounter.GetElement(j).Id.IntegerValue)
                            {
                                PrimaryRebars.Add(rebarElement);
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 対象基礎に配置された鉄筋かのチェック
        /// </summary>
        /// <param name="element">対象鉄筋</param>
        protected bool IsHostedByFooting(Autodesk.Revit.DB.Structure.Rebar element)
        {
            // Performs the same host-id match as TryAddHostRebar but only reports it, without
            // touching ExtraRebars.
            for (int j = 0; j < ElementCounter.ElementCount(); j++)
            {
                if (element.Host.Id.IntegerValue ==
                    ElementCounter.GetElement(j).Id.IntegerValue)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 基礎のパラメータ状態による鉄筋の振り分け
        /// </summary>
        /// <param name="element"></param>
        /// <param name="states"></param>
        protected void SortRebarByState(Autodesk.Revit.DB.Structure.Rebar element, REX.Common.REXParameter.ParameterState[] states)
        {
            // states is indexed in step with the counter's elements, so it must hold at least
            // ElementCount entries in the same order.
            for (int j = 0; j < ElementCounter.ElementCount(); j++)
            {
                if (element.Host.Id.IntegerValue ==
                    ElementCounter.GetElement(j).Id.IntegerValue)
                {
                    // A host in the default or Other state sends the rebar to CollectedRebars. Any
                    // other state sends it to PrimaryRebars. A rebar whose host matches no counted
                    // element goes to neither list.
                    if (states[j] == default(REX.Common.REXParameter.ParameterState) ||
                        states[j] == REX.Common.REXParameter.ParameterState.Other)
                    {
                        CollectedRebars.Add(element);
                        return;
                    }
                    PrimaryRebars.Add(element);
                    return;
                }
            }
        }

        /// <summary>
        /// 指定要素に配置された保存済み鉄筋の取得
        /// </summary>
        /// <param name="data"></param>
        /// <param name="element"></param>
        protected void CollectRebarsForHost(FootingReinforcementData data,
                       Autodesk.Revit.DB.Element element)
        {
            // Reads the catalog of the data passed in, not the extension's own, and keeps only
            // rebars hosted by the given element.
            FootingReinforcementData.ReinforcementCatalog backUpInfo =
                data.Catalog;

            if (backUpInfo != null)
            {
                for (int rebarIndex = 0; rebarIndex < backUpInfo.IndexCount(); rebarIndex++)
                {
                    Autodesk.Revit.DB.ElementId elementId =
                        new Autodesk.Revit.DB.ElementId(backUpInfo.GetIndexAt(rebarIndex));

                    // Rebarに変換
                    var elm = commandData.Application.ActiveUIDocument.Document.get_Element(elementId);
                    Autodesk.Revit.DB.Structure.Rebar rebarElement =
                        elm as Autodesk.Revit.DB.Structure.Rebar;

                    if (rebarElement != null)
                    {
                        if (rebarElement.Host.Id.IntegerValue ==
                            element.Id.IntegerValue)
                        {
                            PrimaryRebars.Add(rebarElement);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 指定要素に配置された保存済み鉄筋の取得
        /// </summary>
        /// <param name="element"></param>
        /// <param name="uCheck"></param>
        protected void CollectRebarsForElement(Autodesk.Revit.DB.Element element, ExtensionHost uCheck)
        {
            // Unlike CollectRebarsForHost, this reads the catalog without a null check, so
            // uCheck's data must hold a catalog.
            FootingReinforcementData.ReinforcementCatalog backUpInfo =
               uCheck.GetData().Catalog;
            for (int rebarIndex = 0; rebarIndex < backUpInfo.IndexCount(); rebarIndex++)
            {
                Autodesk.Revit.DB.ElementId elementId =
                    new Autodesk.Revit.DB.ElementId(backUpInfo.GetIndexAt(rebarIndex));

                Autodesk.Revit.DB.Structure.Rebar rebarElement =
                    commandData.Application.ActiveUIDocument.Document.get_Element(elementId) as Autodesk.Revit.DB.Structure.Rebar;

                if (rebarElement != null)
                {
                    if (rebarElement.Host.Id.IntegerValue ==
                    element.Id.IntegerValue)
                    {
                        PrimaryRebars.Add(rebarElement);
                    }
                }
            }
        }

        /// <summary>
        /// 重複しないようにファミリインスタンスを追加
        /// </summary>
        /// <param name="selectAry"></param>
        /// <param name="family"></param>
        protected void AddUniqueFamilyInstance(List<Autodesk.Revit.DB.FamilyInstance> selectAry, Autodesk.Revit.DB.FamilyInstance family)
        {

            // Uniqueness is by element id, checked with a linear scan. A second instance with the
            // same id is ignored.
            foreach (Autodesk.Revit.DB.FamilyInstance fm in selectAry)
            {
                if (fm.Id.IntegerValue == family.Id.IntegerValue)
                {
                    return;
                }
            }

            selectAry.Add(family);
        }

        /// <summary>
        /// 基礎の材料がコンクリート系かのチェック
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        protected bool HasConcreteMaterial(Autodesk.Revit.DB.FamilyInstance e)
        {
            // Concrete, PrecastConcrete and Other all count as concrete. Any other structural
            // material returns false. GetFamilyMaterial may be called up to three times.
            if (REX.Common.Revit.Geometry.REXGeomUtility.GetFamilyMaterial(e).Equals(Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete)
                 || REX.Common.Revit.Geometry.REXGeomUtility.GetFamilyMaterial(e).Equals(Autodesk.Revit.DB.Structure.StructuralMaterialType.PrecastConcrete)
                 || REX.Common.Revit.Geometry.REXGeomUtility.GetFamilyMaterial(e).Equals(Autodesk.Revit.DB.Structure.StructuralMaterialType.Other))
            {
                return true;
            }

            return false;
        }
    }
}
