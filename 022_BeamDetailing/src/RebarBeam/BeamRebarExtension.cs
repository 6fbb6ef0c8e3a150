/*
 * Turns the beam design data held by the host extension into rebar drawings. On a run, stirrup,
 * numbering and long-bar parameters are gathered into one bar-type table keyed by consecutive ids.
 * That table and the section geometry go to a reinforcement calculator, whose result is handed to
 * a 3D builder, a shape drawer or a 2D drawer, chosen from the run context. When load cases are
 * enabled, the calculated bars are also built as rebar families and appended to the load-case
 * lists. Stored anchorage bars are translated again when the preferred concrete class or stirrup
 * grade differs from the stored baseline. The RCAD system created in OnCreate is used throughout,
 * and OnRun saves the data to the support file that LoadDefaultPrefence reloads when the dialogs
 * are set up.
 */
namespace RebarBeam
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Windows.Forms;

    /// <summary>
    /// Implements the rebar-extension command interface on a REX extension object. Every handler
    /// reaches the beam data by casting ThisExtension to the beam reinforcement extension, so a
    /// host extension of another type makes the handlers throw InvalidCastException.
    /// </summary>
    class BeamRebarExtension : REX.Common.REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Created in OnCreate and then used for bar norms, material preferences, the bar database,
        /// the support file path and drawing. Any handler that runs before OnCreate sees it as
        /// null.
        /// </summary>
        Rcad.Common.RCADSystem rbcr;
        /// <summary>
        /// Set by the first SetAll call, so the diameter and hook lists in the results are filled
        /// once per instance and later SetAll calls skip that work.
        /// </summary>
        private bool initComplete;
        /// <summary>
        /// True when the run context equals the 3D create context. DoSteel then builds a 3D model,
        /// and the flag also turns on user positioning of the drawing.
        /// </summary>
        private bool createEC3;
        /// <summary>
        /// Read only in DoSteel, where it is OR'd with createEC3 to decide whether user positioning
        /// is requested for the drawing data.
        /// </summary>
        private bool forcePositioning;
        /// <summary>
        /// True for the shape run context. DoSteel tests createEC3 first, so this flag picks the
        /// shape drawer only when the 3D flag is false.
        /// </summary>
        private bool lineExtension;

        public BeamRebarExtension(REX.Common.REXExtension Extension)
            : base(Extension)
        {
            // Both flags use exact, case-sensitive string equality. Because the two compared
            // literals differ, at most one of the flags is true for a given run context.
            createEC3 = (Extension.ExtensionContext.Control.RunContext == "SOLRADEXCreate3d");
            lineExtension = Extension.ExtensionContext.Control.RunContext == ("SOLRADEXCreate3dShape");
        }

        #region Command handling

        /// <summary>
        /// The source program is set to SOLRADEX only when it is still unset, so an existing source is
        /// kept.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnCreate()
        {
            // The host's RCad and AutoCAD objects are cast to the COM server interfaces. A host
            // object of another type makes the cast throw InvalidCastException before the field is
            // assigned.
            this.rbcr = new Rcad.Common.RCADSystem("RBCR", (RBCTCOMSERVERLib.RbctRcad)this.ThisExtension.RCAD.RCad, (RBCTCOMSERVERLib.RbctAutoCAD)this.ThisExtension.RCAD.AutoCAD);
            if (this.rbcr == null)
            {
                ((BeamReinforcement.BeamReinforcementExtension)this.ThisExtension).SetCreateFail(Rcad.Common.RCADTXT.ErrorServerError());
                return;
            }
            if (((BeamReinforcement.BeamReinforcementExtension)this.ThisExtension).GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.NotSet)
            {
                ((BeamReinforcement.BeamReinforcementExtension)this.ThisExtension).GetBeamData().SourceProgram = REX.DReinfBeam.eSourceProgram.SOLRADEX;
            }
        }

        /// <summary>
        /// There is nothing to clear for this extension, so the method only returns true and lets
        /// the clear proceed.
        /// </summary>
        bool ExtensionCommands.IRebarExtension.OnClear()
        {
            return true;
        }


        /// <summary>
        /// Prepares freshly loaded beam data in a fixed order. It fills a default name, rebuilds
        /// the calculation results when anchorage is enabled and disables the controls when
        /// overrides exist. SetAll then re-applies units and materials on top. The Empty argument
        /// is not read.
        /// </summary>
        bool ExtensionCommands.IRebarExtension.OnDataLoaded(bool Empty)
        {
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            BeamDesign.BeamDesignData data = extension.GetBeamData();

            // Trim makes a whitespace-only name count as blank, so such a name is also replaced by
            // the default beam name.
            if (data.BarIdent.Name.Trim().Length < 1)
                data.BarIdent.Name = REX.DReinfBeam.Resources.Strings.Texts.NameBeam();
            if (data.Anchorage.IsEnabled())
            {
                // The entries are cleared before BuildResults so the rebuilt results do not end up
                // appended after the stale ones from an earlier load.
                data.Calculations.Entries.Clear();
                data.BuildResults(REX.DReinfBeam.Resources.Strings.Texts.StandardBar(), REX.DReinfBeam.Resources.Strings.Texts.StirrupTie());
                extension.SetArbitraryEnabled(true);

                // Called with the state that was just set, so the arbitrary layout is switched to
                // match the enabled arbitrary mode.
                extension.ToggleArbitraryLayout(extension.IsArbitraryEnabled());
            }
            // OnRun clears HasOverrides before it saves the support file, so data reloaded from
            // that file leaves the controls enabled.
            if (data.HasOverrides)
                extension.SetControlsEnabled(false);

            // Runs last so units and preferred materials are applied to the values just loaded,
            // including the stored concrete class and steel grade for SOLRADEX data.
            this.SetAll(((BeamReinforcement.BeamReinforcementExtension)this.ThisExtension).GetBeamData());
            return true;
        }

        /// <summary>
        /// Enables arbitrary mode for data that has anchorage on, then loads the defaults.
        /// LoadDefaultPrefence may replace the data from the support file and ends with its own
        /// SetAll call.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnSetDialogs()
        {
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;

            if (extension.GetBeamData().Anchorage.IsEnabled())
            {
                extension.SetArbitraryEnabled(true);
            }
            this.LoadDefaultPrefence();
        }

        /// <summary>
        /// Draws the reinforcement first, then resets the one-shot state before saving: anchorage
        /// is switched off, its lists are re-initialised and overrides are cleared, so the saved
        /// file carries the reset state.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnRun()
        {
            this.DoSteel();

            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            extension.GetBeamData().Anchorage.SetEnabled(false);
            extension.GetBeamData().Anchorage.InitializeLists();
            extension.GetBeamData().HasOverrides = false;

            // The same arguments are passed to BuildDataFilePath in LoadDefaultPrefence, so the
            // file written here is the one the next dialog setup reads back.
            string supportFile = RbctPaths.RbctDataPaths.BuildDataFilePath(this.ThisExtension, this.rbcr, this.ThisExtension.Context.Extension.Name);
            this.ThisExtension.System.SaveToFile(supportFile);
        }
        #endregion

        #region SOLRADEX data acquisition and translations
        /// <summary>
        /// Builds and draws the reinforcement. The Load* calls share lineId and completeReinfSet:
        /// each call takes the next id and adds a bar norm under it at once. As a result, the keys
        /// run from 0 to Count-1 with no gaps, which the copy loop below depends on.
        /// </summary>
        private void DoSteel()
        {
            // The six Step calls below (four list steps, the generated step and the final list
            // step) match this count, so the bar finishes full.
            int progressSteps = 6;
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            Autodesk.REX.Common.IREXProgress progress = extension.System.SystemBase.Tools.Prograss;
            progress.Header = REX.DReinfBeam.Resources.Strings.Texts.ProgressHeader();
            progress.Steps = progressSteps;
            progress.Show(progressSteps);

            progress.Step(REX.DReinfBeam.Resources.Strings.Texts.ListType1());
            // Keyed by bar-type id. SortedList.Add throws ArgumentException on a repeated key, so
            // every id handed out through lineId must be added exactly once.
            SortedList<int, BarNorms.BarNormResult> completeReinfSet = new SortedList<int, BarNorms.BarNormResult>();

            // Geometry is read first because LoadBarParameters and LoadBarAdditionParameters size
            // their per-span arrays from its SpanCount.
            GeometryModels.GeometryParams geomParams = this.SolradexGeometryParameters(extension);

            progress.Step(REX.DReinfBeam.Resources.Strings.Texts.ListType2());
            int lineId = 0;
            StirrupModels.StirrupParameters stirParams;
            stirParams = new StirrupModels.StirrupParameters();
            // Ids follow the order of the calls. The stirrup type gets 0, the two numbering
            // entries get 1 and 2, the basic and top long-bar groups get 3 and 4, and the support
            // and side zones start at 5.
            LoadStirrupParameters(ref stirParams, ref completeReinfSet, extension, ref lineId);

            ShrinkageModels.ShrinkageParams xDimAndNumbParams;
            xDimAndNumbParams = new ShrinkageModels.ShrinkageParams();
            LoadXDimAndNumberingParameters(ref xDimAndNumbParams, ref completeReinfSet, extension, ref lineId);

            // The long-bar step comes after the stirrup and numbering steps, so its ids continue
            // from where those left off.
            progress.Step(REX.DReinfBeam.Resources.Strings.Texts.ListType3());

            BarModels.BarParameters barParams;
            barParams = new BarModels.BarParameters();
            LoadBarParameters(ref barParams, ref completeReinfSet, geomParams, extension, ref lineId);

            progress.Step(REX.DReinfBeam.Resources.Strings.Texts.ListType4());
            // Needs BarCntBasic and BarCntRectTop, which LoadBarParameters sets and which the
            // stirrup distributions divide by, so these two calls cannot be swapped.
            LoadBarAdditionParameters(ref barParams, ref completeReinfSet, geomParams, extension, ref lineId);
            // Copied from the numbering parameters so the calculator sees the same bar-type id in
            // both parameter sets.
            barParams.NumberingBarId = xDimAndNumbParams.NumberingBarId;


            BarLists.SteelParameters steelParams = new BarLists.SteelParameters();
            // One array slot is made for every entry in the set, so the array length equals the
            // number of ids issued.
            steelParams.m_DistinctiveBarTypeCnt = completeReinfSet.Count;
            steelParams.m_ArrayDistinctiveBarType = new BarNorms.BarNormResult[steelParams.m_DistinctiveBarTypeCnt];
            // The SortedList indexer looks up keys, not positions. It works for i from 0 to
            // Count-1 only because ids were issued without gaps; a skipped id would throw
            // KeyNotFoundException. The array index therefore equals the bar-type id, and the
            // BarIndex lookups in CallSOLRADEXSteelCalc rely on this.
            for (int i = 0; i < steelParams.m_DistinctiveBarTypeCnt; i++)
            {
                steelParams.m_ArrayDistinctiveBarType[i] = completeReinfSet[i];
            }

            progress.Step(REX.DReinfBeam.Resources.Strings.Texts.ProgressGenerated());
            BeamSectionDesign.BeamReinforcementCalculator reinforcingObject = new BeamSectionDesign.BeamReinforcementCalculator();
            // The calculator combines all five parameter sets into the drawing object. Both the
            // load-case recording and the drawers consume that object.
            ExportModels.ReinforcementObject drawingObject = reinforcingObject.Calculate(geomParams, stirParams, barParams, xDimAndNumbParams, steelParams);

            string concrClass;
            string stirrupsSteelGrade;
            string longBarSteelGrade;
            // If reading the preferences fails, the three strings can be left null.
            // CallSOLRADEXSteelCalc then returns early because its directory is null, and the
            // comparison further down treats null as a change unless the stored values are null
            // too.
            GetConcreteClass(out concrClass, out stirrupsSteelGrade, out longBarSteelGrade);
            // The lists are re-initialised and the flag set before the calculation appends its
            // records, so each run fills them from empty.
            if (extension.GetBeamData().LoadCases.GetEnabled())
            {
                extension.GetBeamData().LoadCases.InitializeLists();
                extension.GetBeamData().LoadCases.SetEnabled(true);
                CallSOLRADEXSteelCalc(drawingObject, steelParams, concrClass, stirrupsSteelGrade, longBarSteelGrade);
            }
            progress.Step(REX.DReinfBeam.Resources.Strings.Texts.ListType9());
            if (extension.GetBeamData().Anchorage.IsEnabled())
            {
                // Anchorage bars are translated again only when the concrete class or the stirrup
                // grade differs from the baseline stored by the previous run or by SetAll. For
                // example, running twice with unchanged preferences skips the step the second
                // time.
                if (concrClass != extension.GetBeamData().DesignNote || stirrupsSteelGrade != extension.GetBeamData().SourceName)
                {
                    TranslateUsedRebarBarssOnSOLRADEXData(concrClass, stirrupsSteelGrade, longBarSteelGrade);
                }
            }
            // These values are also restored by SetAll for SOLRADEX data, so a reloaded model keeps the
            // same comparison baseline.
            extension.GetBeamData().SourceProgram = REX.DReinfBeam.eSourceProgram.SOLRADEX;
            extension.GetBeamData().SetLocked(true);
            extension.GetBeamData().DesignNote = concrClass;
            extension.GetBeamData().SourceName = stirrupsSteelGrade;

            // The last argument requests user positioning for 3D runs or when forcePositioning is
            // set. PrepareView reads that choice back as UserPositioning at the end.
            REX.Drawing.RCADDrawingData SOLRADEXDrawingData = DrawingTools.DrawingHelper.CreateDrawingDataDetailed(this.rbcr,
                extension.GetBeamData().BarIdent.Name,
                extension.GetBeamData().BarIdent.Count,
                extension.GetBeamData().BarIdent.AddElement,
                extension.GetBeamData().BarIdent.AddReinf,
                extension.GetBeamData().BarIdent.AddPulledReinf,
                "",
                "",
                this.createEC3 || this.forcePositioning
                );

            // The drawers receive every input through this non-generic SortedList keyed by these
            // string names. Add throws ArgumentException on a repeated key, so each name may
            // appear once.
            System.Collections.SortedList inputParameters = new SortedList();
            inputParameters.Add("BARPARAM", barParams);
            inputParameters.Add("GEOMPARAM", geomParams);
            inputParameters.Add("REINFOBJ", drawingObject);
            inputParameters.Add("SHRINKPARAM", xDimAndNumbParams);
            inputParameters.Add("STEELPARAM", steelParams);
            inputParameters.Add("STIRPARAM", stirParams);
            // Converts the id-ordered bar-type array into RCAD bar records, so positions in the
            // converted list follow the same ids.
            inputParameters.Add("BARDBASE", RcadConversion.REXAbsBeamReinforcement.ToRcadBars(steelParams.m_ArrayDistinctiveBarType));
            inputParameters.Add("DRAWINGDATA", SOLRADEXDrawingData);
            DrawingViews.DrawingView result = null;
            // The selection order is the 3D builder, then the shape drawer, and otherwise the 2D
            // beam drawer. All three are given metres and kilograms as units.
            if (createEC3)
            {
                result = new BeamModel3d.BeamReinforcementBuilder(this.rbcr, inputParameters, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, this);
            }
            else if (lineExtension)
            {
                result = new RebarDrawing.RebarDrawer(this.rbcr, inputParameters, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, this);
            }
            else
            {
                result = new BeamDrawing.BeamReinforcementDrawer(this.rbcr, inputParameters, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, this);
            }

            // Runs after the chosen view object has been built from the inputs, using the
            // positioning choice stored in the drawing data.
            DrawingTools.DrawingHelper.PrepareView(result, rbcr, SOLRADEXDrawingData.UserPositioning);
        }

        /// <summary>
        /// Fills the two long-bar groups, basic and top rectangle, as per-span arrays of ids and
        /// start/end offsets, and adds one bar norm for each group. The per-span path runs with
        /// stirrups and more than one span; otherwise each array has a single entry covering the
        /// whole beam.
        /// </summary>
        private void LoadBarParameters(ref BarModels.BarParameters barParams, ref SortedList<int, BarNorms.BarNormResult> completeReinfSet, GeometryModels.GeometryParams geomParams, BeamReinforcement.BeamReinforcementExtension extension, ref int lineId)
        {
            BeamDesign.BeamDesignData.SectionData longBarData = extension.GetBeamData().Shear;
            // For example, HasStirrups true with GeomNumberSpan 3 takes the per-span path. A
            // single span, or no stirrups, takes the one-entry path.
            barParams.UseGeometryParameters = longBarData.HasStirrups && extension.GetBeamData().SpanGeometry.GeomNumberSpan > 1;

            // This count is later the divisor base (minus one) for the closed stirrup
            // distributions in LoadBarAdditionParameters.
            barParams.BarCntBasic = longBarData.Order;
            if (barParams.UseGeometryParameters)
            {
                barParams.BarCntArrayBasic = new int[geomParams.SpanCount];
                barParams.XBegBasic = new double[geomParams.SpanCount];
                barParams.XEndBasic = new double[geomParams.SpanCount];

                // One id is shared by all spans. For 3 spans, BarCntArrayBasic is [k, k, k],
                // XBegBasic is [TopStartOffset, SpacingOffset, SpacingOffset] and XEndBasic is
                // [SpacingOffset, SpacingOffset, Depth].
                int basicId = lineId++;
                for (int i = 0; i < geomParams.SpanCount; i++)
                {
                    barParams.BarCntArrayBasic[i] = basicId;

                    if (i == 0)
                        barParams.XBegBasic[i] = longBarData.TopStartOffset;
                    else
                        barParams.XBegBasic[i] = longBarData.SpacingOffset;

                    if (i == (geomParams.SpanCount - 1))
                        barParams.XEndBasic[i] = longBarData.Depth;
                    else
                        barParams.XEndBasic[i] = longBarData.SpacingOffset;
                }
            }
            else
            {
                barParams.BarCntArrayBasic = new int[1] { lineId++ };
                barParams.XBegBasic = new double[1] { longBarData.TopStartOffset };
                barParams.XEndBasic = new double[1] { longBarData.Depth };
            }

            // Only index 0 is added. In both paths that slot holds the group's single id, so the
            // group contributes exactly one entry to the set.
            completeReinfSet.Add(barParams.BarCntArrayBasic[0],
                RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, longBarData.BottomBarInfo.GetBarType().GetName(), longBarData.BottomBarItem, longBarData.StirrupSection, longBarData.StirrupSection, false));

            // This count is the divisor base (minus one) for the open stirrup and side
            // distributions in LoadBarAdditionParameters.
            barParams.BarCntRectTop = longBarData.Index;
            if (barParams.UseGeometryParameters)
            {
                barParams.BarCntArrayRectTop = new int[geomParams.SpanCount];
                barParams.XBegRectTop = new double[geomParams.SpanCount];
                barParams.XEndRectTop = new double[geomParams.SpanCount];
                // As for the basic group, one id covers every span. The first span starts at
                // BottomStartOffset, inner joints use SpacingOffset and the last span ends at
                // BottomEndOffset.
                int rectTopId = lineId++;
                for (int i = 0; i < geomParams.SpanCount; i++)
                {
                    barParams.BarCntArrayRectTop[i] = rectTopId;
                    if (i == 0)
                        barParams.XBegRectTop[i] = longBarData.BottomStartOffset;
                    else
                        barParams.XBegRectTop[i] = longBarData.SpacingOffset;

                    if (i == (geomParams.SpanCount - 1))
                        barParams.XEndRectTop[i] = longBarData.BottomEndOffset;
                    else
                        barParams.XEndRectTop[i] = longBarData.SpacingOffset;
                }
            }
            else
            {
                barParams.BarCntArrayRectTop = new int[1] { lineId++ };
                barParams.XBegRectTop = new double[1] { longBarData.BottomStartOffset };
                barParams.XEndRectTop = new double[1] { longBarData.BottomEndOffset };
            }
            completeReinfSet.Add(barParams.BarCntArrayRectTop[0],
                RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, longBarData.TopBarInfo.GetBarType().GetName(), longBarData.TopBarItem, longBarData.TopSection, longBarData.TopSection, false));
        }

        /// <summary>
        /// Fills the support and side zones. For nI spans, the closed set (AuxSpanData) has nI+1
        /// support zones in XBeg, XEnd, StirCnt and StirDist. The open set (SpanData) has 2nI+1
        /// entries in the *ind arrays: the first nI+1 for supports and the last nI for the spans'
        /// sides. Each zone gets its own id and bar norm.
        /// </summary>
        private void LoadBarAdditionParameters(ref BarModels.BarParameters barParams, ref SortedList<int, BarNorms.BarNormResult> completeReinfSet, GeometryModels.GeometryParams geomParams, BeamReinforcement.BeamReinforcementExtension extension, ref int lineId)
        {
            BeamDesign.BeamDesignData.SpanArrays stirrups = extension.GetBeamData().AuxSpanData;
            BeamDesign.BeamDesignData.SpanArrays stirrupsOpen = extension.GetBeamData().SpanData;

            BeamDesign.BeamDesignData.ConcreteMaterial settings = extension.GetBeamData().Concrete;

            // For example, with nI = 2 the support zones use indexes 0, 1 and 2, and the side
            // zones are stored at indexes 3 and 4 of the *ind arrays.
            int nI = geomParams.SpanCount;

            barParams.XBeg = new double[nI + 1];
            barParams.XEnd = new double[nI + 1];
            barParams.StirCnt = new int[nI + 1];
            barParams.StirDist = new int[nI + 1];

            barParams.XBegind = new double[(nI + 1) + nI];
            barParams.XEndind = new double[(nI + 1) + nI];
            barParams.StirCntind = new int[(nI + 1) + nI];
            barParams.StirDistind = new int[(nI + 1) + nI];

            // Zone 0 starts at the support plate offset and ends at the wall position minus
            // MiddleSpacing. The last zone starts at the beam position minus MiddleSpacing and
            // ends at the beam offset. Inner zones run from beam to wall. A negative outer end is
            // clamped to 0.
            for (int i = 0; i < (nI + 1); i++)
            {
                if (i == 0)
                {
                    barParams.XBeg[i] = stirrups.GetOffsetSupportPlateSup2(i);
                    barParams.XEnd[i] = stirrups.GetXWall(i) - settings.MiddleSpacing;
                    if (barParams.XBeg[i] < 0)
                        barParams.XBeg[i] = 0;
                }
                else if (i == nI)
                {
                    barParams.XBeg[i] = stirrups.GetXBeam(i) - settings.MiddleSpacing;
                    barParams.XEnd[i] = stirrups.Get_beamOffset(i);
                    if (barParams.XEnd[i] < 0)
                        barParams.XEnd[i] = 0;
                }
                else
                {
                    barParams.XBeg[i] = stirrups.GetXBeam(i);
                    barParams.XEnd[i] = stirrups.GetXWall(i);
                }
                // Within each support, ids alternate between the closed and the open set. With nI
                // = 2 and a start of 5, StirCnt gets 5, 7 and 9, StirCntind gets 6, 8 and 10, and
                // the side zones get 11 and 12.
                barParams.StirCnt[i] = lineId++;

                // The last support has no span after it, so it reads the Bottom arrays at i-1
                // instead of the Span arrays at i.
                if (i < nI)
                {
                    completeReinfSet.Add(barParams.StirCnt[i], RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, stirrups.SpanStirrupSets[i].GetBarType().GetName(), stirrups.SpanBarSets[i], stirrups.SpanBarGroups[i], stirrups.SpanBarGroups[i], false));
                    // Both operands are integers, so the division truncates: SpanBarCounts 10 with
                    // BarCntBasic 4 gives 10 / 3 = 3. A zone without bars gets 0 and skips the
                    // division.
                    barParams.StirDist[i] = stirrups.SpanHasBars[i] ? stirrups.SpanBarCounts[i] / (barParams.BarCntBasic - 1) : 0;
                }
                else
                {
                    completeReinfSet.Add(barParams.StirCnt[i], RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, stirrups.BottomStirrupSets[i - 1].GetBarType().GetName(), stirrups.BottomBarSets[i - 1], stirrups.BottomBarGroups[i - 1], stirrups.BottomBarGroups[i - 1], false));
                    barParams.StirDist[i] = stirrups.BottomHasBars[i - 1] ? stirrups.BottomBarCounts[i - 1] / (barParams.BarCntBasic - 1) : 0;
                }

                if (i == 0)
                {
                    // The open set repeats the closed-set zone rules on SpanData, including
                    // clamping the outer ends to 0.
                    barParams.XBegind[i] = stirrupsOpen.GetOffsetSupportPlateSup2(i);
                    barParams.XEndind[i] = stirrupsOpen.GetXWall(i) - settings.MiddleSpacing;
                    if (barParams.XBegind[i] < 0)
                        barParams.XBegind[i] = 0;
                }
                else if (i == nI)
                {
                    barParams.XBegind[i] = stirrupsOpen.GetXBeam(i) - settings.MiddleSpacing;
                    barParams.XEndind[i] = stirrupsOpen.Get_beamOffset(i);
                    if (barParams.XEndind[i] < 0)
                        barParams.XEndind[i] = 0;
                }
                else
                {
                    barParams.XBegind[i] = stirrupsOpen.GetXBeam(i);
                    barParams.XEndind[i] = stirrupsOpen.GetXWall(i);
                }
                barParams.StirCntind[i] = lineId++;

                if (i < nI)
                {
                    completeReinfSet.Add(barParams.StirCntind[i], RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, stirrupsOpen.SpanStirrupSets[i].GetBarType().GetName(), stirrupsOpen.SpanBarSets[i], stirrupsOpen.SpanBarGroups[i], stirrupsOpen.SpanBarGroups[i], false));
                    // Open-set counts divide by BarCntRectTop minus one instead of BarCntBasic
                    // minus one. For example, 8 bars with BarCntRectTop 5 give 8 / 4 = 2.
                    barParams.StirDistind[i] = stirrupsOpen.SpanHasBars[i] ? stirrupsOpen.SpanBarCounts[i] / (barParams.BarCntRectTop - 1) : 0;
                }
                else
                {
                    completeReinfSet.Add(barParams.StirCntind[i], RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, stirrupsOpen.BottomStirrupSets[i - 1].GetBarType().GetName(), stirrupsOpen.BottomBarSets[i - 1], stirrupsOpen.BottomBarGroups[i - 1], stirrupsOpen.BottomBarGroups[i - 1], false));
                    barParams.StirDistind[i] = stirrupsOpen.BottomHasBars[i - 1] ? stirrupsOpen.BottomBarCounts[i - 1] / (barParams.BarCntRectTop - 1) : 0;
                }
            }

            // The side zones go after the nI+1 support entries and use each span's left and right
            // beam offsets as their start and end.
            int nJ = nI + 1;
            for (int i = 0; i < nI; i++)
            {
                barParams.XBegind[nJ + i] = stirrupsOpen.GetBeamOffsetLeft(i);
                barParams.XEndind[nJ + i] = stirrupsOpen.GetBeamOffsetRight(i);
                barParams.StirCntind[nJ + i] = lineId++;
                completeReinfSet.Add(barParams.StirCntind[nJ + i], RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, stirrupsOpen.SideStirrupSets[i].GetBarType().GetName(), stirrupsOpen.SideBarSets[i], stirrupsOpen.SideBarGroups[i], stirrupsOpen.SideBarGroups[i], false));
                barParams.StirDistind[nJ + i] = stirrupsOpen.SideHasBars[i] ? stirrupsOpen.SideBarCounts[i] / (barParams.BarCntRectTop - 1) : 0;
            }
        }

        /// <summary>
        /// Sets the dimensioning flags and registers two bar types: the end stirrups under
        /// StirCntNumber and the middle stirrups under NumberingBarId, the second with no groups.
        /// </summary>
        private void LoadXDimAndNumberingParameters(ref ShrinkageModels.ShrinkageParams xDimAndNumbParams, ref SortedList<int, BarNorms.BarNormResult> completeReinfSet, BeamReinforcement.BeamReinforcementExtension extension, ref int lineId)
        {
            BeamDesign.BeamDesignData.ConcreteMaterial data = extension.GetBeamData().Concrete;
            xDimAndNumbParams.UseDimensions = data.IsLocked;
            // Multi-span X dimensions are written only when the concrete data has no second layer.
            xDimAndNumbParams.WriteXDimMultipleSpan = !data.HasSecondLayer;
            xDimAndNumbParams.Spacing = data.LinkSpacing;

            xDimAndNumbParams.StirCntNumber = lineId++;
            completeReinfSet.Add(xDimAndNumbParams.StirCntNumber, RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, data.EndStirrups.GetBarType().GetName(), data.EndBarSet, data.TopBarGroup, data.TopBarGroup, true));
            xDimAndNumbParams.NumberingBarId = lineId++;
            completeReinfSet.Add(xDimAndNumbParams.NumberingBarId, RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, data.MiddleStirrups.GetBarType().GetName(), data.MiddleBarSet, null, null, false));
        }

        /// <summary>
        /// Copies the stirrup layout and cover, registers the stirrup bar type and fills the
        /// per-span zone counts and positions. Custom spans take their values from parsed terms and
        /// add diameter corrections.
        /// </summary>
        private void LoadStirrupParameters(ref StirrupModels.StirrupParameters stirParams, ref SortedList<int, BarNorms.BarNormResult> completeReinfSet, BeamReinforcement.BeamReinforcementExtension extension, ref int lineId)
        {
            BeamDesign.BeamDesignData.ConcreteMaterial settings = extension.GetBeamData().Concrete;
            // Mode and Layout both take LayoutKind, so the two always agree.
            stirParams.Mode = settings.LayoutKind;
            stirParams.Cover = settings.MiddleSpacing;
            stirParams.Layout = settings.LayoutKind;

            stirParams.BarTypeId = lineId++;
            // Default2 pairs the span stirrups with the bottom groups; every other layout uses the
            // top and side groups.
            if (settings.LayoutKind == DesignModes.DesignMode.Default2)
            {
                completeReinfSet.Add(stirParams.BarTypeId, RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, settings.SpanStirrups.GetBarType().GetName(), settings.SpanBarSet, settings.BottomGroup, settings.BottomSideGroup, true));
            }
            else
            {
                completeReinfSet.Add(stirParams.BarTypeId, RcadConversion.REXAbsBeamReinforcement.CreateBarNorm(this.rbcr, settings.SpanStirrups.GetBarType().GetName(), settings.SpanBarSet, settings.TopGroup, settings.SideGroup, true));
            }

            // The five per-span arrays get one entry per span. Counts and Positions are jagged,
            // with each inner array sized by that span's zone count.
            BeamDesign.BeamDesignData.BeamResultSet results = extension.GetBeamData().ResultSet;
            stirParams.Offsets = new double[results.SpanCount()];
            stirParams.Lengths = new double[results.SpanCount()];
            stirParams.Counts = new double[results.SpanCount()][];
            stirParams.Positions = new double[results.SpanCount()][];
            stirParams.IsCustom = new bool[results.SpanCount()];
            // The continuous and cantilever flags are checked independently, so both sets of
            // depths can be copied for the same result set.
            if (results.IsContinuous)
            {
                stirParams.StartDepth = results.StartDepth;
                stirParams.MidDepth = results.MidDepth;
            }
            if (results.IsCantilever)
            {
                stirParams.EndDepth = results.EndDepth;
                stirParams.CoverAdjust = results.CoverAdjust;
            }

            for (int i = 0; i < results.SpanCount(); i++)
            {
                stirParams.Offsets[i] = results.GetOffset(i);
                stirParams.Lengths[i] = results.GetLength(i);

                List<int> termCounts;
                List<double> termValues;
                int zoneCount = GetZoneCount(results, i, out termCounts, out termValues);
                stirParams.Counts[i] = new double[zoneCount];
                stirParams.Positions[i] = new double[zoneCount];

                // The diameters are read for every span but only feed the custom-position
                // corrections below.
                double stirrupDiameter = settings.SpanBarSet.GetDiameter();
                double endDiameter = settings.EndBarSet.GetDiameter();
                stirParams.IsCustom[i] = results.Kinds[i] == BarKinds.BarKind.Custom;

                for (int k = 0; k < zoneCount; k++)
                {
                    // Named kinds take their zone values from the result set. Zone indexes above 2
                    // never reach the helpers, because GetZoneCount gives those kinds at most 3
                    // zones.
                    if (results.Kinds[i] != BarKinds.BarKind.Custom)
                    {
                        stirParams.Counts[i][k] = GetZoneArea(results, i, k);
                        stirParams.Positions[i][k] = GetZonePosition(results, i, k);
                    }
                    else
                    {
                        // Example: a term with count 4 and value 0.15 gives a position of 0.6.
                        // Default1 with a 0.01 stirrup diameter makes it 0.61. If the data is also
                        // locked with no second layer and the end diameter is 0.012, it becomes
                        // 0.621.
                        stirParams.Counts[i][k] = termValues[k];
                        stirParams.Positions[i][k] = termCounts[k] * termValues[k];
                        if (settings.LayoutKind == DesignModes.DesignMode.Default1 || settings.LayoutKind == DesignModes.DesignMode.Default2)
                            stirParams.Positions[i][k] += stirrupDiameter;
                        if (settings.IsLocked && !settings.HasSecondLayer)
                            stirParams.Positions[i][k] += 0.5 * (endDiameter + stirrupDiameter);
                    }
                }
            }
        }

        /// <summary>
        /// Zones 0, 1 and 2 map to the primary, special and extra area of the span. Any other zone
        /// yields 0.
        /// </summary>
        private double GetZoneArea(BeamDesign.BeamDesignData.BeamResultSet results, int span, int zone)
        {
            switch (zone)
            {
                case 0:
                    return results.GetPrimaryArea(span);
                case 1:
                    return results.GetSpecialArea(span);
                case 2:
                    return results.GetExtraArea(span);
                default:
                    return 0d;
            }
        }

        /// <summary>
        /// Uses the same zone numbering as GetZoneArea: clear depth, anchored depth and adjusted
        /// pitch. Any other zone yields 0.
        /// </summary>
        private double GetZonePosition(BeamDesign.BeamDesignData.BeamResultSet results, int span, int zone)
        {
            switch (zone)
            {
                case 0:
                    return results.GetClearDepth(span);
                case 1:
                    return results.GetAnchoredDepth(span);
                case 2:
                    return results.GetAdjustedPitch(span);
                default:
                    return 0d;
            }
        }

        /// <summary>
        /// Returns how many zones a span has. The term lists stay empty unless the span is custom
        /// and its bar name parses.
        /// </summary>
        private int GetZoneCount(BeamDesign.BeamDesignData.BeamResultSet results, int span, out List<int> termCounts, out List<double> termValues)
        {
            // Both lists are assigned up front because every path must set the out parameters, and
            // non-custom callers get empty lists.
            termCounts = new List<int>();
            termValues = new List<double>();
            switch (results.Kinds[span])
            {
                case BarKinds.BarKind.One:
                    return 1;
                case BarKinds.BarKind.Two:
                    return 2;
                case BarKinds.BarKind.Three:
                    return 3;
                case BarKinds.BarKind.Custom:
                    // A failed parse gives 0 zones, so the span's Counts and Positions arrays are
                    // created empty.
                    if (results.TryParseTerms(results.BarNames[span], out termCounts, out termValues))
                        return termCounts.Count;
                    return 0;
                // Kinds not listed fall back to a single zone.
                default:
                    return 1;
            }
        }

        /// <summary>
        /// Builds a new GeometryParams from the design data: section dimensions and flanges, a
        /// rectangular outline, the edges chosen by layout, support positions and widths, and a
        /// copy of the span flags.
        /// </summary>
        private GeometryModels.GeometryParams SolradexGeometryParameters(BeamReinforcement.BeamReinforcementExtension extension)
        {
            BeamDesign.BeamDesignData data = extension.GetBeamData();
            GeometryModels.GeometryParams geomParams = new GeometryModels.GeometryParams();
            geomParams.Section = data.SpanGeometry.Section;
            geomParams.Width = data.SpanGeometry.GeomBBeam;
            geomParams.Height = data.SpanGeometry.GeomHBeam;
            // For a flanged section, a left flange under the tolerance turns it into a left L and
            // a right flange under the tolerance into a right L. The checks run in order, so when
            // both flanges are under the tolerance the result is LshapeRight.
            if (geomParams.Section != REX.DReinfBeam.eBeamSection.Rectangular)
            {
                geomParams.FlangeHeight = data.SpanGeometry.GeomH1;
                geomParams.LeftFlange = data.SpanGeometry.GeomL1;
                if (geomParams.LeftFlange < extension.GetGeomControl().Tolerance)
                    geomParams.Section = REX.DReinfBeam.eBeamSection.LshapeLeft;
                geomParams.RightFlange = data.SpanGeometry.GeomL2;
                if (geomParams.RightFlange < extension.GetGeomControl().Tolerance)
                    geomParams.Section = REX.DReinfBeam.eBeamSection.LshapeRight;
            }

            // Read as four (x, y, z) triples, the values give the corners x = -W/2 + RightFlange
            // and x = W/2 - LeftFlange at y = 0 and y = -Height. Unset entries stay 0. For
            // example, W = 0.3 with no flanges gives corners at x = -0.15 and x = 0.15.
            double[] outline = new double[12];
            outline[0] = -0.5 * geomParams.Width + geomParams.RightFlange;
            outline[3] = 0.5 * geomParams.Width - geomParams.LeftFlange;
            outline[6] = 0.5 * geomParams.Width - geomParams.LeftFlange;
            outline[7] = -geomParams.Height;
            outline[9] = -0.5 * geomParams.Width + geomParams.RightFlange;
            outline[10] = -geomParams.Height;
            geomParams.Outline = outline;
            geomParams.IsClosed = true;
            geomParams.FirstEdge = 1;
            geomParams.SecondEdge = 3;

            // Layouts other than these three leave EdgeIndexes unset.
            if (data.Concrete.LayoutKind == DesignModes.DesignMode.Default1)
                geomParams.EdgeIndexes = new int[] { 1, 3 };
            else if (data.Concrete.LayoutKind == DesignModes.DesignMode.Single)
                geomParams.EdgeIndexes = new int[] { 1 };
            else if (data.Concrete.LayoutKind == DesignModes.DesignMode.Default2)
                geomParams.EdgeIndexes = new int[] { 2, 4 };

            geomParams.SpanCount = data.SpanGeometry.GeomSpan.Length;
            geomParams.SupportPositions = new double[data.SpanGeometry.GeomSupp.Length];
            geomParams.SupportWidths = new double[data.SpanGeometry.GeomSupp.Length];
            geomParams.SupportTypes = REX.DReinfBeam.SolradexBeamSupport.GetSupportTypeFromConnectionType(data.SpanGeometry.GeomSuppConnect);
            geomParams.SupportConnections = data.SpanGeometry.GeomSuppConnect;

            // Positions are support centres measured from the outer face of the first support, and
            // free supports count as width 0. With widths 0.4, 0.3 and 0.4 and spans 5 and 6, the
            // centres are 0.2, 0.2 + 0.2 + 5 + 0.15 = 5.55, and 5.55 + 0.15 + 6 + 0.2 = 11.9.
            double position = geomParams.SupportTypes[0] == REX.DReinfBeam.eBeamSupport.Free ? 0d : 0.5 * data.SpanGeometry.GeomSupp[0];
            for (int i = 0; i < geomParams.SupportPositions.Length; i++)
            {
                geomParams.SupportPositions[i] = position;
                geomParams.SupportWidths[i] = geomParams.SupportTypes[i] == REX.DReinfBeam.eBeamSupport.Free ? 0d : data.SpanGeometry.GeomSupp[i];
                position += geomParams.SupportTypes[i] == REX.DReinfBeam.eBeamSupport.Free ? 0d : 0.5 * data.SpanGeometry.GeomSupp[i];
                // The span is added between the two half widths, so each GeomSpanSupp value acts
                // as the distance between support faces. SupportTypes needs one more entry than
                // GeomSpanSupp.
                if (i < data.SpanGeometry.GeomSpanSupp.Length)
                {
                    position += data.SpanGeometry.GeomSpanSupp[i];
                    position += geomParams.SupportTypes[i + 1] == REX.DReinfBeam.eBeamSupport.Free ? 0d : 0.5 * data.SpanGeometry.GeomSupp[i + 1];
                }
            }

            // A new array is filled, so the parameters do not share the design data's flag array.
            geomParams.SpanFlags = new bool[data.CrossSection.SpanFlags.Length];
            data.CrossSection.SpanFlags.CopyTo(geomParams.SpanFlags, 0);
            // The formwork flag is read from the application's extension rather than from the
            // constructor's argument, by exact string equality.
            geomParams.IsFormwork = ThisApplication.GetExtension().ExtensionContext.Control.RunContext == "SOLRADEXFormwork";
            return geomParams;
        }

        /// <summary>
        /// Reads the concrete class and the two steel grades from the material preferences. On any
        /// exception it shows the message and returns false, with the strings left null unless the
        /// call assigned them before failing.
        /// </summary>
        private bool GetConcreteClass(out string concrClass, out string stirrupsSteelGrade, out string longBarSteelGrade)
        {
            concrClass = null;
            stirrupsSteelGrade = null;
            longBarSteelGrade = null;
            try
            {
                return this.rbcr.Pref.Material.GetDbaseNameAndPath(out concrClass, out stirrupsSteelGrade, out longBarSteelGrade);
            }
            catch (Exception ex)
            {
                MessageBox.Show("ROBarShape service error: " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Rebuilds stored anchorage loads as bars and anchorage nodes as stirrups with the current
        /// concrete class and steel grades. Each one is looked up by diameter and steel, with the
        /// first section and its first material as the fallback, and is given its own hook objects.
        /// </summary>
        private bool TranslateUsedRebarBarssOnSOLRADEXData(string concrClass, string stirrupsSteelGrade, string longBarSteelGrade)
        {
            BeamReinforcement.BeamReinforcementExtension transaltedExtension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            BeamDesign.BeamDesignData transalatedSolradexData = transaltedExtension.GetBeamData();

            REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
            converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.ReadWrite;
            // One descriptor built with the concrete class is reused for every bar; Steel and
            // BarSize are overwritten before each family lookup.
            REX.ContentGenerator.Families.REXRebarBarTypeDescription typeDescriptor = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(concrClass);
            RebarFamilies.RebarFamilyBuilder translator = new RebarFamilies.RebarFamilyBuilder(stirrupsSteelGrade, longBarSteelGrade);
            REX.ContentGenerator.Families.REXFamilyType_RebarBarType family = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook leftHookType = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook rightHookType = null;
            BarItems.BarItem lineInfo = null;
            RebarMaterials.MaterialItem barinfo = null;

            BeamDesign.BeamDesignData.AnchorageData anchorage = transalatedSolradexData.Anchorage;
            // Loads are skipped when the anchorage or its load list is null or empty.
            if (anchorage != null && anchorage.GetLoads() != null && anchorage.GetLoads().Count > 0)
            {
                for (int i = 0; i < anchorage.GetLoads().Count; i++)
                {
                    CurvedShapes.CurvedRebarShape bar = anchorage.GetLoads()[i];
                    HookModels.BarHookData barType = bar.GetHookData();
                    // An unmatched diameter and steel pair falls back to the first section and its
                    // first material, so the results must already hold at least one section
                    // (InitDiameterString fills them).
                    lineInfo = GetBarShapeInfo(barType.Diameter, barType.SteelName, out barinfo);
                    if (lineInfo == null)
                    {
                        lineInfo = transalatedSolradexData.Results.GetSections()[0];
                        barinfo = lineInfo.GetMaterial(0);
                    }
                    GetShapeInfo(barType.StartAngle);
                    GetShapeInfo(barType.EndAngle);

                    typeDescriptor.Steel = barinfo.GetBarType().GetName();
                    typeDescriptor.BarSize = lineInfo.GetDiameterString();

                    REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                        REX.ContentGenerator.Families.EElementType.Rebar,
                        REX.ContentGenerator.Families.EMaterial.NotApplicable,
                        REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                    // The as-cast gives null when the converter returns a family of another type,
                    // and that null is passed on to the builder.
                    family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                    leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                    rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();

                    // Hooks are applied first, into new hook objects for each bar, and the bar is
                    // then built with them.
                    translator.ApplyBarHooks(bar, leftHookType, rightHookType);
                    translator.BuildBar(bar, family, leftHookType, rightHookType);
                }
            }

            // Nodes are handled like loads but with stirrup hooks and stirrup builds. The same
            // section fallback applies.
            if (anchorage.GetNodes() != null && anchorage.GetNodes().Count > 0)
            {
                for (int i = 0; i < anchorage.GetNodes().Count; i++)
                {
                    DetailModels.DetailInfo bar = anchorage.GetNodes()[i];
                    PlacementModels.RebarPlacement barType = bar.GetPlacement();
                    lineInfo = GetBarShapeInfo(barType.Diameter, barType.SteelName, out barinfo);
                    if (lineInfo == null)
                    {
                        lineInfo = transalatedSolradexData.Results.GetSections()[0];
                        barinfo = lineInfo.GetMaterial(0);
                    }
                    GetShapeInfo(barType.StartAngle);
                    GetShapeInfo(barType.EndAngle);

                    typeDescriptor.Steel = barinfo.GetBarType().GetName();
                    typeDescriptor.BarSize = lineInfo.GetDiameterString();

                    REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                        REX.ContentGenerator.Families.EElementType.Rebar,
                        REX.ContentGenerator.Families.EMaterial.NotApplicable,
                        REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                    family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                    leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                    rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();

                    translator.ApplyStirrupHooks(bar, leftHookType, rightHookType);
                    translator.BuildStirrup(bar, family, leftHookType, rightHookType);
                }
            }

            // Finish runs once after both loops. The method always returns true once it gets this
            // far.
            translator.Finish();
            return true;
        }

        /// <summary>
        /// Builds rebar families for every bar group of the calculated drawing object and appends
        /// each bar to the matching load-case list. In each group only the first bar looks up the
        /// family and makes hook objects; the rest reuse them. Each bar receives the previous bar's
        /// TypeName, starting from an empty name per group or row.
        /// </summary>
        private bool CallSOLRADEXSteelCalc(ExportModels.ReinforcementObject reinforcingObject, BarLists.SteelParameters steelParams, string concrClass, string stirrupsSteelGrade, string longBarSteelGrade)
        {
            BeamReinforcement.BeamReinforcementExtension extensionToRun = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            BeamDesign.BeamDesignData data = extensionToRun.GetBeamData();

            REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
            converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.ReadWrite;

            REX.ContentGenerator.Families.REXRebarBarTypeDescription typeDescriptor = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(concrClass);
            // The long-bar grade string is stored as the descriptor's directory, and the check
            // below tests that value.
            typeDescriptor.Directory = longBarSteelGrade;

            // The calculation is skipped, returning false, when the stirrup grade is empty or the
            // directory string is missing or shorter than 8 characters.
            if (typeDescriptor == null || stirrupsSteelGrade == "" || typeDescriptor.Directory == null || typeDescriptor.Directory.Length < 8)
            {
                return false;
            }

            // The third argument is true here, while the anchorage translation uses the
            // two-argument constructor with the long-bar grade.
            RebarFamilies.RebarFamilyBuilder translator = new RebarFamilies.RebarFamilyBuilder(stirrupsSteelGrade, typeDescriptor.Directory, true);

            REX.ContentGenerator.Families.REXFamilyType_RebarBarType family = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook leftHookType = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook rightHookType = null;

            BarItems.BarItem lineInfo = null;
            RebarMaterials.MaterialItem barinfo = null;
            RebarHooks.HookItem shapeInfo = null;

            if (reinforcingObject.MainBars != null)
            {
                string lastName = "";
                for (int i = 0; i < reinforcingObject.MainBarCount; i++)
                {
                    DetailModels.DetailInfo bar = new DetailModels.DetailInfo(reinforcingObject.MainBars[i]);
                    PlacementModels.RebarPlacement barType = bar.GetPlacement();
                    if (i == 0)
                    {
                        // BarIndex indexes the id-ordered array built in DoSteel, so it is the
                        // bar-type id that the calculator was given.
                        lineInfo = steelParams.m_ArrayDistinctiveBarType[barType.BarIndex].BarInfo as BarItems.BarItem;
                        barinfo = data.Concrete.SpanStirrups;

                        typeDescriptor.Steel = barinfo.GetBarType().GetName();
                        typeDescriptor.BarSize = lineInfo.GetDiameterString();
                        REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                            REX.ContentGenerator.Families.EElementType.Rebar,
                            REX.ContentGenerator.Families.EMaterial.NotApplicable,
                            REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                        family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                        leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                    }

                    translator.ApplyStirrupHooks(bar, leftHookType, rightHookType);
                    // The last argument is false only for the Default2 layout. The main bars use
                    // the span stirrup material and go to the records list.
                    translator.BuildStirrup(bar, family, leftHookType, rightHookType, lastName, !(data.Concrete.LayoutKind == DesignModes.DesignMode.Default2));
                    data.LoadCases.GetRecords().Add(bar);

                    lastName = bar.TypeName;
                }
            }

            // Additional bars use the end stirrup material, are built as links and go to the extra
            // records list.
            if (reinforcingObject.AdditionalBars != null)
            {
                string lastName = "";
                for (int i = 0; i < reinforcingObject.AdditionalBarCount; i++)
                {
                    DetailModels.DetailInfo bar = new DetailModels.DetailInfo(reinforcingObject.AdditionalBars[i]);
                    PlacementModels.RebarPlacement barType = bar.GetPlacement();
                    if (i == 0)
                    {
                        lineInfo = steelParams.m_ArrayDistinctiveBarType[barType.BarIndex].BarInfo as BarItems.BarItem;
                        barinfo = data.Concrete.EndStirrups;

                        typeDescriptor.Steel = barinfo.GetBarType().GetName();
                        typeDescriptor.BarSize = lineInfo.GetDiameterString();
                        REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                            REX.ContentGenerator.Families.EElementType.Rebar,
                            REX.ContentGenerator.Families.EMaterial.NotApplicable,
                            REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                        family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                        leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                    }

                    translator.ApplyStirrupHooks(bar, leftHookType, rightHookType);
                    translator.BuildLink(bar, family, leftHookType, rightHookType, lastName);
                    data.LoadCases.GetExtraRecords().Add(bar);

                    lastName = bar.TypeName;
                }
            }

            // The outer index runs over rows and the inner one over TopRectBarCount bars. The
            // family is looked up again at the start of each row, each row uses
            // Shear.BottomBarInfo, and each row becomes one list in the secondary groups.
            if (reinforcingObject.TopRectBars != null)
            {
                for (int i = 0, arrayDimension = reinforcingObject.TopRectBars.GetLength(0); i < arrayDimension; i++)
                {
                    System.Collections.Generic.List<CurvedShapes.CurvedRebarShape> line = new System.Collections.Generic.List<CurvedShapes.CurvedRebarShape>();

                    string lastName = "";
                    for (int k = 0; k < reinforcingObject.TopRectBarCount; k++)
                    {
                        CurvedShapes.CurvedRebarShape bar = new CurvedShapes.CurvedRebarShape(reinforcingObject.TopRectBars[i][k]);
                        HookModels.BarHookData barType = bar.GetHookData();
                        if (k == 0)
                        {
                            lineInfo = steelParams.m_ArrayDistinctiveBarType[barType.BarIndex].BarInfo as BarItems.BarItem;
                            barinfo = data.Shear.BottomBarInfo;

                            typeDescriptor.Steel = barinfo.GetBarType().GetName();
                            typeDescriptor.BarSize = lineInfo.GetDiameterString();
                            REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                                REX.ContentGenerator.Families.EElementType.Rebar,
                                REX.ContentGenerator.Families.EMaterial.NotApplicable,
                                REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                            family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                            leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                            rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        }

                        translator.ApplyBarHooks(bar, leftHookType, rightHookType);
                        translator.BuildBar(bar, family, leftHookType, rightHookType, lastName);

                        line.Add(bar);

                        lastName = bar.TypeName;
                    }
                    data.LoadCases.GetSecondaryGroups().Add(line);
                }
            }

            // Same row scheme as the top rectangle bars, but with Shear.TopBarInfo, and each row
            // is added to the groups list.
            if (reinforcingObject.BottomRectBars != null)
            {
                for (int i = 0, arrayDimension = reinforcingObject.BottomRectBars.GetLength(0); i < arrayDimension; i++)
                {
                    System.Collections.Generic.List<CurvedShapes.CurvedRebarShape> line = new System.Collections.Generic.List<CurvedShapes.CurvedRebarShape>();

                    string lastName = "";
                    for (int k = 0; k < reinforcingObject.BottomRectBarCount; k++)
                    {
                        CurvedShapes.CurvedRebarShape bar = new CurvedShapes.CurvedRebarShape(reinforcingObject.BottomRectBars[i][k]);
                        HookModels.BarHookData barType = bar.GetHookData();
                        if (k == 0)
                        {
                            lineInfo = steelParams.m_ArrayDistinctiveBarType[barType.BarIndex].BarInfo as BarItems.BarItem;
                            barinfo = data.Shear.TopBarInfo;

                            typeDescriptor.Steel = barinfo.GetBarType().GetName();
                            typeDescriptor.BarSize = lineInfo.GetDiameterString();
                            REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                                REX.ContentGenerator.Families.EElementType.Rebar,
                                REX.ContentGenerator.Families.EMaterial.NotApplicable,
                                REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                            family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                            leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                            rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        }

                        translator.ApplyBarHooks(bar, leftHookType, rightHookType);
                        translator.BuildBar(bar, family, leftHookType, rightHookType, lastName);

                        line.Add(bar);

                        lastName = bar.TypeName;
                    }
                    data.LoadCases.GetGroups().Add(line);
                }
            }

            // One list for each entry of FirstLayerCounts, each holding that entry's number of
            // bars. The materials come from AuxSpanData with the flag true, and the lists go to
            // the rows.
            if (reinforcingObject.FirstLayerBars != null)
            {
                for (int i = 0; i < reinforcingObject.FirstLayerCounts.Length; i++)
                {
                    System.Collections.Generic.List<CurvedShapes.CurvedRebarShape> line = new System.Collections.Generic.List<CurvedShapes.CurvedRebarShape>();

                    string lastName = "";
                    for (int k = 0; k < reinforcingObject.FirstLayerCounts[i]; k++)
                    {
                        CurvedShapes.CurvedRebarShape bar = new CurvedShapes.CurvedRebarShape(reinforcingObject.FirstLayerBars[i][k]);
                        bar.GetHookData();
                        if (i == 0)
                        {
                            data.AuxSpanData.GetDesignGeometryReinfData(i, true, out lineInfo, out barinfo, out shapeInfo);

                            typeDescriptor.Steel = barinfo.GetBarType().GetName();
                            typeDescriptor.BarSize = lineInfo.GetDiameterString();
                            REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                                REX.ContentGenerator.Families.EElementType.Rebar,
                                REX.ContentGenerator.Families.EMaterial.NotApplicable,
                                REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                            family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                            leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                            rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        }

                        translator.ApplyBarHooks(bar, leftHookType, rightHookType);
                        translator.BuildBar(bar, family, leftHookType, rightHookType, lastName);

                        line.Add(bar);

                        lastName = bar.TypeName;
                    }
                    data.LoadCases.GetRows().Add(line);
                }
            }

            // Mirrors the first layer, but takes its data from SpanData with the flag false and
            // adds the lists to the columns.
            if (reinforcingObject.SecondLayerBars != null)
            {
                for (int i = 0; i < reinforcingObject.SecondLayerCounts.Length; i++)
                {
                    System.Collections.Generic.List<CurvedShapes.CurvedRebarShape> line = new System.Collections.Generic.List<CurvedShapes.CurvedRebarShape>();

                    string lastName = "";
                    for (int k = 0; k < reinforcingObject.SecondLayerCounts[i]; k++)
                    {
                        CurvedShapes.CurvedRebarShape bar = new CurvedShapes.CurvedRebarShape(reinforcingObject.SecondLayerBars[i][k]);
                        bar.GetHookData();
                        if (i == 0)
                        {
                            data.SpanData.GetDesignGeometryReinfData(i, false, out lineInfo, out barinfo, out shapeInfo);

                            typeDescriptor.Steel = barinfo.GetBarType().GetName();
                            typeDescriptor.BarSize = lineInfo.GetDiameterString();
                            REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                                REX.ContentGenerator.Families.EElementType.Rebar,
                                REX.ContentGenerator.Families.EMaterial.NotApplicable,
                                REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                            family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                            leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                            rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        }

                        translator.ApplyBarHooks(bar, leftHookType, rightHookType);
                        translator.BuildBar(bar, family, leftHookType, rightHookType, lastName);

                        line.Add(bar);

                        lastName = bar.TypeName;
                    }
                    data.LoadCases.GetColumns().Add(line);
                }
            }

            // Single stirrups use the middle stirrup material, are built as bars and go one by one
            // to the singles list.
            if (reinforcingObject.StirrupBars != null)
            {
                string lastName = "";
                for (int i = 0; i < reinforcingObject.StirrupBarCount; i++)
                {
                    CurvedShapes.CurvedRebarShape bar = new CurvedShapes.CurvedRebarShape(reinforcingObject.StirrupBars[i]);
                    HookModels.BarHookData barType = bar.GetHookData();
                    if (i == 0)
                    {
                        lineInfo = steelParams.m_ArrayDistinctiveBarType[barType.BarIndex].BarInfo as BarItems.BarItem;
                        barinfo = data.Concrete.MiddleStirrups;

                        typeDescriptor.Steel = barinfo.GetBarType().GetName();
                        typeDescriptor.BarSize = lineInfo.GetDiameterString();
                        REX.ContentGenerator.Families.REXFamilyType ft = converter.GetFamily(typeDescriptor,
                            REX.ContentGenerator.Families.EElementType.Rebar,
                            REX.ContentGenerator.Families.EMaterial.NotApplicable,
                            REX.ContentGenerator.Families.ECategoryType.RebarBarByDimension);
                        family = ft as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                        leftHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                        rightHookType = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                    }

                    translator.ApplyBarHooks(bar, leftHookType, rightHookType);
                    translator.BuildBar(bar, family, leftHookType, rightHookType, lastName);
                    data.LoadCases.GetSingles().Add(bar);
                    lastName = bar.TypeName;
                }
            }

            // A null contour is skipped, while a null segment is kept as a null entry, so each
            // stored list has one entry per source segment.
            if (reinforcingObject.Contours != null)
            {
                for (int i = 0; i < reinforcingObject.Contours.Length; i++)
                {
                    if (reinforcingObject.Contours[i] != null)
                    {
                        System.Collections.Generic.List<ExportItems.ContourSegments> contour = new System.Collections.Generic.List<ExportItems.ContourSegments>();
                        for (int k = 0; k < reinforcingObject.Contours[i].Length; k++)
                        {
                            ExportItems.ContourSegments segments = null;
                            if (reinforcingObject.Contours[i][k] != null)
                                segments = new ExportItems.ContourSegments(reinforcingObject.Contours[i][k]);
                            contour.Add(segments);
                        }
                        data.LoadCases.GetGrids().Add(contour);
                    }
                }
            }

            // Side contours follow the same null handling and go to the extra grids.
            if (reinforcingObject.SideContours != null)
            {
                for (int i = 0; i < reinforcingObject.SideContours.Length; i++)
                {
                    if (reinforcingObject.SideContours[i] != null)
                    {
                        System.Collections.Generic.List<ExportItems.ContourSegments> contour = new System.Collections.Generic.List<ExportItems.ContourSegments>();
                        for (int k = 0; k < reinforcingObject.SideContours[i].Length; k++)
                        {
                            ExportItems.ContourSegments segments = null;
                            if (reinforcingObject.SideContours[i][k] != null)
                                segments = new ExportItems.ContourSegments(reinforcingObject.SideContours[i][k]);
                            contour.Add(segments);
                        }
                        data.LoadCases.GetExtraGrids().Add(contour);
                    }
                }
            }

            // Finish runs once after all groups. The method returns true even when every group was
            // null.
            translator.Finish();
            return true;
        }
        #endregion

        #region Datas

        /// <summary>
        /// Asks the drawing helper whether the extension may close, passing the add-element flag,
        /// the beam name, the close question and the current form's title.
        /// </summary>
        public bool CanClose()
        {
            BeamDesign.BeamDesignData data = ((BeamReinforcement.BeamReinforcementExtension)this.ThisExtension).GetBeamData();
            return DrawingTools.DrawingHelper.CheckCanClose(this.ThisExtension, this.rbcr, data.BarIdent.AddElement, data.BarIdent.Name, Rcad.Common.RCADTXT.CloseQuestion(), ThisApplication.GetExtension().GetForm().Text);
        }

        /// <summary>
        /// Resets units and defaults, takes the bar pull preference, then loads the saved support
        /// file when it exists, and finally runs SetAll.
        /// </summary>
        private void LoadDefaultPrefence()
        {
            BeamDesign.BeamDesignData data = ((BeamReinforcement.BeamReinforcementExtension)this.ThisExtension).GetBeamData();

            // The same interface type value and the engine's unit system are passed here as in
            // SetAll.
            data.ApplyInterfaceType((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem);
            data.BarIdent.SetDefault((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem);

            data.BarIdent.AddPulledReinf = this.rbcr.Pref.RBCR.BarPull;

            data.SpanGeometry.SetDefault((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem);

            string supportFile = RbctPaths.RbctDataPaths.BuildDataFilePath(this.ThisExtension, this.rbcr, this.ThisExtension.Context.Extension.Name);
            // The file is loaded after the defaults, so its values replace them. Without the file,
            // the defaults set above stay.
            if (System.IO.File.Exists(supportFile))
                this.ThisExtension.System.LoadFromFile(supportFile, REX.Common.REXSystem.DataOperationType.Data);

            // SetAll runs after the load so units and materials apply to whatever the file
            // restored.
            SetAll(data);
        }

        /// <summary>
        /// Re-applies the interface units and the preferred bar and stirrup steels to every data
        /// part. On its first call it also fills the diameter and hook lists.
        /// </summary>
        private void SetAll(BeamDesign.BeamDesignData Data)
        {

            if (initComplete == false)
            {
                InitDiameterString(Data);
                InitUpOffset(Data);
                initComplete = true;
            }

            // Geometry and the result set are reset before the material and unit data is applied
            // again.
            Data.Geometry.Reset();
            Data.Concrete.ApplyInterface((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem, this.rbcr.Pref.Material.BarSteel, this.rbcr.Pref.Material.StirrupSteel);
            Data.ResultSet.Reset();
            Data.Shear.UpdateUnits((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem, this.rbcr.Pref.Material.BarSteel);
            Data.SpanData.ApplyInterface((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem, this.rbcr.Pref.Material.BarSteel);
            Data.AuxSpanData.ApplyInterface((Autodesk.REX.Common.REXInterfaceType)3, ThisApplication.Context2.Engine.Units.UnitsSystem, this.rbcr.Pref.Material.BarSteel);

            // For SOLRADEX data the stored concrete class and steel grade are refreshed from the
            // current preferences. This is the baseline that DoSteel compares against.
            if (Data.SourceProgram == REX.DReinfBeam.eSourceProgram.SOLRADEX)
            {
                string concrClass, stirrupsSteelGrade, longBarSteelGrade;
                GetConcreteClass(out concrClass, out stirrupsSteelGrade, out longBarSteelGrade);
                Data.SetLocked(true);
                Data.DesignNote = concrClass;
                Data.SourceName = stirrupsSteelGrade;
            }
        }
        #endregion

        #region DB
        /// <summary>
        /// The interface requires this handler, but it has no body.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnDataBack()
        {
        }

        /// <summary>
        /// Fills the results' section list from the bar database. Each diameter name gets a bar
        /// item, and the steels listed for it are added as materials.
        /// </summary>
        private void InitDiameterString(BeamDesign.BeamDesignData Data)
        {
            List<string> steelNames = this.rbcr.Database.GetBarDatabase().GetDiameterNames();
            // A null name list adds nothing, and a null steel list for a name skips that diameter.
            if (steelNames != null)
            {
                for (int i = 0; i < steelNames.Count; i++)
                {
                    string steelName = steelNames[i];
                    List<string> barNames = this.rbcr.Database.GetBarDatabase().GetSteelNamesForDiameter(steelName);
                    if (barNames != null)
                    {
                        // One bar item per diameter name, with its diameter converted from work
                        // units to metres. Each steel holding it becomes a material with zero values.
                        BarItems.BarItem barItem = new BarItems.BarItem(steelName, this.rbcr.Pref.Convert(this.GetNamedDiameter(steelName), this.rbcr.Pref.Unit.Work, Rcad.Common.EUnit.M));
                        for (int k = 0; k < barNames.Count; k++)
                        {
                            BarTypes.BarTypeEntry barTypeEntry = new BarTypes.BarTypeEntry();
                            barTypeEntry.SetName(barNames[k]);
                            RebarMaterials.MaterialItem material = new RebarMaterials.MaterialItem(0d, 0d, 0d, barTypeEntry);
                            barItem.AddMaterial(material);
                        }
                        Data.Results.AddSection(barItem);
                    }
                }
            }
        }

        /// <summary>
        /// The diameter of the bar database's diameter name, in work units (the names and the
        /// diameters are listed in the same order); 0 when the database does not hold the name.
        /// </summary>
        private double GetNamedDiameter(string diameterName)
        {
            // IndexOf gives -1 for an unknown name, so the range check returns 0. The check also
            // covers a diameter list shorter than the name list.
            int index = this.rbcr.Database.GetBarDatabase().GetDiameterNames().IndexOf(diameterName);
            List<double> diameters = this.rbcr.Database.GetBarDatabase().GetDiameters();
            return index >= 0 && index < diameters.Count ? diameters[index] : 0d;
        }

        /// <summary>
        /// Fills the hook list with a leading "none" entry at angle 0, then one entry per database
        /// hook angle, named by the angle in degrees and stored in radians.
        /// </summary>
        private void InitUpOffset(BeamDesign.BeamDesignData Data)
        {
            RebarHooks.HookItem mTypesLine = new RebarHooks.HookItem(REX.DReinfBeam.Resources.Strings.Texts.ComboNull(), 0, 0d);
            Data.Results.AddConnection(mTypesLine);

            List<int> hookAngles = this.rbcr.Database.GetBarDatabase().GetHookAngles();
            for (int i = 0; i < hookAngles.Count; i++)
            {
                // For example, a database angle of 90 becomes the entry named "90" with an angle
                // of π/2.
                mTypesLine = new RebarHooks.HookItem(hookAngles[i].ToString(), AngleConversion.AngleConverter.ToRadians(hookAngles[i]), 0d);
                Data.Results.AddConnection(mTypesLine);
            }
        }
        #endregion

        /// <summary>
        /// Finds the first section whose diameter matches and which holds a material with the given
        /// steel name. It returns the section and sets the material, or returns null with a null
        /// material.
        /// </summary>
        private BarItems.BarItem GetBarShapeInfo(double diameter, string steelName, out RebarMaterials.MaterialItem material)
        {
            material = null;
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            BeamDesign.BeamDesignData data = extension.GetBeamData();
            foreach (BarItems.BarItem item in data.Results.GetSections())
            {
                // The absolute tolerance is 1e-5 in the sections' units; sections built by
                // InitDiameterString hold metres. A stored 0.012 matches a query of 0.012000004.
                if (Math.Abs(item.GetDiameter() - diameter) < 0.00001)
                {
                    foreach (RebarMaterials.MaterialItem bar in item.GetMaterials())
                    {
                        // The comparison is exact and case-sensitive. If a matching diameter holds
                        // no such steel, the search goes on with the later sections.
                        if (bar.GetBarType().GetName() == steelName)
                        {
                            material = bar;
                            return item;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first hook entry whose angle, converted from radians to degrees, matches the
        /// given angle, or null when none matches.
        /// </summary>
        private RebarHooks.HookItem GetShapeInfo(int angle)
        {
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)this.ThisExtension;
            BeamDesign.BeamDesignData data = extension.GetBeamData();
            System.Collections.ObjectModel.ReadOnlyCollection<RebarHooks.HookItem> shapeList = data.Results.GetConnections();

            foreach (RebarHooks.HookItem item in shapeList)
            {
                // A stored π/2 converts back to 90 within the 1e-5 tolerance. The "none" entry
                // comes first in the list, so an angle of 0 resolves to it.
                if (Math.Abs(item.GetAngle() * (180 / Math.PI) - angle) < 0.00001)
                {
                    return item;
                }
            }

            return null;
        }
    }
}
