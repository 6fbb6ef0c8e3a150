/*
 * Gathers Revit rebars and support elements tied to the beam's stored design results, sorts them
 * against the host elements held in BarCollection, and drives the extension's run, clear and
 * data-back steps. Host matching compares integer element ids: a rebar or element counts only when
 * its host id equals that of a BarCollection entry or of a given element. OnRun reads the run
 * context ("Robot", "RCad" or another), points BarLookup at bar and shape databases and, in some
 * contexts, deletes rebars and detail items made earlier. It then fills section geometry and
 * either imports from Robot with nodes and returns early, or calculates a layout, exports it and
 * saves plugin data. MainRebars, ProcessedRebars, transverseRebars and ElementsToProcess are
 * shared lists filled here and emptied by ReleaseResources.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using Rcad.Common;
using RobotOM;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.Common.Revit;
using REX.Common.Robot;
using REX.DReinfBeam;
using BarGroups;
using BarModels;
using CurvedShapes;
using DetailModels;
using HookModels;
using NamedItems;
using ProgressTracking;
using ShrinkageModels;
using StirrupModels;

namespace BeamDetailing
{
    using PlacementModels;
    internal partial class RebarBeamExtension : REX.Common.REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Walks every span id in the design results and resolves it in the active document; the
        /// as-cast turns elements that are missing or are not Rebar into null, and those are
        /// skipped. A rebar is added to MainRebars once when its host id matches any BarCollection
        /// entry; the break stops a second add when the same host appears twice in the collection.
        /// When Results is null nothing is added.
        /// </summary>
        protected void CollectHostedRebars()
        {
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesign.BeamDesignData.DesignResults param = ext.GetBeamData().Results;

            // naplneni pole vyztuzi - z navrzenych prutu
            if (param != null)
            {
                for (int i = 0; i < param.SpanIdCount(); i++)
                {
                    Autodesk.Revit.DB.ElementId elementId = new Autodesk.Revit.DB.ElementId(param.GetSpanId(i));
                    Autodesk.Revit.DB.Structure.Rebar rebar = this.CommandData.Application.ActiveUIDocument.Document.get_Element(elementId) as Autodesk.Revit.DB.Structure.Rebar;

                    if (rebar != null)
                    {
                        // Linear scan, so the work grows as span count times BarCollection count.
                        for (int j = 0; j < BarCollection.GetCount(); j++)
                        {
                            if (rebar.Host.Id.IntegerValue == BarCollection.GetElement(j).Id.IntegerValue)
                            {
                                MainRebars.Add(rebar);
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The state array runs parallel to BarCollection: state[j] belongs to the j-th host, so it
        /// needs an entry at least up to the matched index. A rebar whose host is not in
        /// BarCollection lands in neither list. Example: BarCollection [A, B] and state [Other,
        /// Deleted]; a rebar hosted on B matches at j = 1 and goes to ProcessedRebars. One hosted
        /// on A also goes there because its state is Other, and any other state sends it to
        /// MainRebars.
        /// </summary>
        protected void SortRebarByState(Autodesk.Revit.DB.Structure.Rebar rebar, REX.Common.REXParameter.ParameterState[] state)
        {
            for (int j = 0; j < BarCollection.GetCount(); j++)
            {
                if (rebar.Host.Id.IntegerValue == BarCollection.GetElement(j).Id.IntegerValue)
                {
                    if (state[j] == REX.Common.REXParameter.ParameterState.Deleted || state[j] == REX.Common.REXParameter.ParameterState.Other)
                    {
                        ProcessedRebars.Add(rebar);
                    }
                    else
                    {
                        MainRebars.Add(rebar);
                    }

                    // The first matching host decides; later duplicates of the same host are not
                    // checked.
                    break;
                }
            }
        }

        /// <summary>
        /// Walks from the last index down so that removing an entry never shifts an index still to
        /// be visited. An entry is removed when it is non-null and its parameter state is anything
        /// but Deleted, so afterwards the list holds only null entries and entries whose state
        /// reads Deleted. An empty list leaves count at -1 and the loop does not run.
        /// </summary>
        protected void RemoveStaleRebars()
        {
            int count = transverseRebars.Count - 1;
            for (int i = count; i >= 0; i--)
            {
                Autodesk.Revit.DB.Element RebarElement = transverseRebars[i];
                if (RebarElement != null && ThisExtension.Revit.Parameters.State(RebarElement) != REX.Common.REXParameter.ParameterState.Deleted)
                {
                    transverseRebars.Remove(transverseRebars[i]);
                }
            }
        }

        /// <summary>
        /// Adds the rebar to transverseRebars at most once per call and returns true when its host
        /// is one of the BarCollection elements; false means the list was not touched.
        /// </summary>
        protected bool TryAddHostedRebar(Autodesk.Revit.DB.Structure.Rebar rebar)
        {
            for (int j = 0; j < BarCollection.GetCount(); j++)
            {
                if (rebar.Host.Id.IntegerValue == BarCollection.GetElement(j).Id.IntegerValue)
                {
                    transverseRebars.Add(rebar);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Like CollectHostedRebars, but it keeps only rebars hosted on the one given element
        /// instead of any BarCollection entry, and it reads Results without a null check, so it
        /// needs results already loaded into the beam data.
        /// </summary>
        protected void AddRebarsOfElement(Autodesk.Revit.DB.Element revit_element, BeamReinforcement.BeamReinforcementExtension ext)
        {
            // naplneni pole vyztuzi - z navrzenych prutu
            BeamDesign.BeamDesignData.DesignResults param = ext.GetBeamData().Results;

            for (int i = 0; i < param.SpanIdCount(); i++)
            {
                Autodesk.Revit.DB.ElementId elementId = new Autodesk.Revit.DB.ElementId(param.GetSpanId(i));

                if (elementId != null)
                {
                    Autodesk.Revit.DB.Element element = this.CommandData.Application.ActiveUIDocument.Document.get_Element(elementId);

                    if (element as Autodesk.Revit.DB.Structure.Rebar != null)
                    {
                        Autodesk.Revit.DB.Structure.Rebar rebar = element as Autodesk.Revit.DB.Structure.Rebar;

                        // Ids are compared as integers; two distinct ElementId objects with the
                        // same value count as equal here.
                        if (rebar.Host.Id.IntegerValue == revit_element.Id.IntegerValue)
                        {
                            MainRebars.Add(rebar);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Resolves each support id from the design results into a document element. The inner loop
        /// adds the element once per BarCollection entry, so with three entries each found support
        /// is added three times, and with an empty BarCollection none is added. When Results is
        /// null nothing happens.
        /// </summary>
        protected void CollectHostElements()
        {
            // naplneni pole vyztuzi plosnych - z navrzenych prutu
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesign.BeamDesignData.DesignResults param = ext.GetBeamData().Results;

            if (param != null)
            {
                for (int i = 0; i < param.SupportIdCount(); i++)
                {
                    Autodesk.Revit.DB.ElementId elementId = new Autodesk.Revit.DB.ElementId(param.GetSupportId(i));
                    Autodesk.Revit.DB.Element element = this.CommandData.Application.ActiveUIDocument.Document.get_Element(elementId);

                    if (element != null)
                    {
                        for (int j = 0; j < BarCollection.GetCount(); j++)
                        {
                            ElementsToProcess.Add(element);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds each resolved support element exactly once, with no dependence on BarCollection and
        /// no check of the given element; Results must not be null because it is read directly.
        /// </summary>
        protected void CollectElements(Autodesk.Revit.DB.Element revit_element, BeamReinforcement.BeamReinforcementExtension ext)
        {
            BeamDesign.BeamDesignData.DesignResults param = ext.GetBeamData().Results;

            for (int i = 0; i < param.SupportIdCount(); i++)
            {
                Autodesk.Revit.DB.ElementId elementId = new Autodesk.Revit.DB.ElementId(param.GetSupportId(i));
                Autodesk.Revit.DB.Element element = this.CommandData.Application.ActiveUIDocument.Document.get_Element(elementId);

                if (element != null)
                {
                    ElementsToProcess.Add(element);
                }
            }
        }

        /// <summary>
        /// Empties only the two lists that SortRebarByState fills; transverseRebars and
        /// ElementsToProcess keep their entries.
        /// </summary>
        protected void ClearRebarLists()
        {
            MainRebars.Clear();
            ProcessedRebars.Clear();
        }

        /// <summary>
        /// CheckParamState runs only when PrepareRebarNodesForMounting reports success, and both
        /// receive the same state array.
        /// </summary>
        protected void ApplyParameterStates(REX.Common.REXParameter.ParameterState[] state)
        {
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            if (PrepareRebarNodesForMounting(state, ext))
            {
                // Tady do pole smazane vyztuze
                CheckParamState(state);
            }
        }

        /// <summary>
        /// Repeats the preparation step but ignores its result and never calls CheckParamState.
        /// </summary>
        protected void ReapplyParameterStates(REX.Common.REXParameter.ParameterState[] state)
        {
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            PrepareRebarNodesForMounting(state, ext);
        }

        /// <summary>
        /// Duplicates are detected by integer id, not by object reference, so a second wrapper for
        /// an element already in the list is ignored. Each insert scans the whole list.
        /// </summary>
        protected void AddUniqueFamilyInstance(List<Autodesk.Revit.DB.FamilyInstance> famInstLi, Autodesk.Revit.DB.FamilyInstance famInst)
        {
            // nevkladam pokud uz tam je
            foreach (Autodesk.Revit.DB.FamilyInstance famInstGot in famInstLi)
            {
                if (famInstGot.Id.IntegerValue == famInst.Id.IntegerValue)
                {
                    return;
                }
            }

            // pridam
            famInstLi.Add(famInst);
        }

        /// <summary>
        /// Accepts only Concrete and PrecastConcrete material types; every other type returns
        /// false. GetFamilyMaterial may run twice, once for each comparison.
        /// </summary>
        protected bool IsSupportedFamilyMaterial(Autodesk.Revit.DB.FamilyInstance famInst)
        {
            if (REX.Common.Revit.Geometry.REXGeomUtility.GetFamilyMaterial(famInst).Equals(Autodesk.Revit.DB.Structure.StructuralMaterialType.Concrete) ||
                REX.Common.Revit.Geometry.REXGeomUtility.GetFamilyMaterial(famInst).Equals(Autodesk.Revit.DB.Structure.StructuralMaterialType.PrecastConcrete))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns false and reports ErrorSelectType when the input list is empty. Each concrete
        /// instance is appended to both BarCollection and ElementSource, and the rest are skipped.
        /// The success result needs both the strength check on BarCollection and the database check
        /// chosen by the lock flag to pass; calculation enabling and error reporting happen
        /// whatever that result is.
        /// </summary>
        protected bool ProcessFamilyInstances(List<Autodesk.Revit.DB.FamilyInstance> RCBeamFamInstLi)
        {
            if (RCBeamFamInstLi.Count != 0)
            {
                for (int i = 0; i < RCBeamFamInstLi.Count; i++)
                {
                    // pouze pro sloupy a steny betonovy
                    if (IsSupportedFamilyMaterial(RCBeamFamInstLi[i]))
                    {
                        BarCollection.Add(RCBeamFamInstLi[i]);
                        ElementSource.Add(RCBeamFamInstLi[i]);
                    }
                }

                // Counts the whole BarCollection, so entries added before this call also make this
                // test pass even when no instance in the given list was concrete.
                if (BarCollection.GetCount() != 0)
                {
                    // A locked beam validates through BarLookup.Validate(false); an unlocked one
                    // uses the IOperationGuard check on the same lookup object.
                    bool bMaterialOK = false;

                    // Jaky zdrojovy program - RST nebo RSA
                    if (((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData().GetLocked())
                    {
                        bMaterialOK = BarLookup.Validate(false);
                    }
                    else
                    {
                        bMaterialOK = ((SourceAdapters.IOperationGuard)BarLookup).Check();
                    }

                    // Kontrola pro poly konstrukci a vyztuze - jestli maji stejny beton - podle pevnosti!
                    bool result = !BarCollection.CheckMaterials(true, SourceModes.MaterialCheckMode.Strength) ? false : bMaterialOK;

                    // HasPendingChanges comes from a class-level material comparison across
                    // ElementSource and is set apart from the returned result.
                    HasPendingChanges = ElementSource.CheckMaterials(true, SourceModes.MaterialCheckMode.Class);

                    ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).SetCalculationEnabled(GeometryBuilder.IsValid());
                    ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).ReportErrors(BarCollection.GetErrors());
                    ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).ReportErrors(BarLookup.GetErrors());

                    // Example: the strength check fails and the database check passes, so result
                    // is false; both pass and result is true.
                    return result;
                }
                else
                {
                    ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorElement(), Autodesk.REX.Common.REXErrorLevel.Error);
                    return false;
                }
            }
            else
            {
                ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorSelectType(), Autodesk.REX.Common.REXErrorLevel.Error);
                return false;
            }
        }

        /// <summary>
        /// Each return path below leaves the run at a different stage. Only the Robot-with-nodes
        /// path ends by calling ReleaseResources. A SubmitParameters success returns before the
        /// rebar generation and the save, and import exceptions return without saving. The other
        /// paths run through to SavePluginData or to the Robot export.
        /// </summary>
        public virtual void OnRun()
        {
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;

            // Ordinal string comparison, so only the exact text "RCad" selects this context.
            bool runFromRCad = (ext.ExtensionContext.Control.RunContext == "RCad");

            #region inicializace promennych
            ExportModels.ReinforcementObject rebarBeamData = default(ExportModels.ReinforcementObject);
            BeamSectionDesign.BeamReinforcementCalculator calculator = new BeamSectionDesign.BeamReinforcementCalculator();
            Rcad.Common.RCAD_DB_Bar[] barTypes = null;
            BarLists.SteelParameters steelParameters = default(BarLists.SteelParameters);
            bool runFromRobot = false;
            bool runWithNodes = false;
            bool isFromFormwork = false;
            bool runFromSelectedData = false;
            // Besides the returned flag, this fills the locals by out and also the
            // IsRobotSelection and SelectedRebarIds fields used later in the run.
            runFromRobot = ReadRobotSettings(out runWithNodes, out isFromFormwork, out runFromSelectedData, out IsRobotSelection, out SelectedRebarIds);
            #endregion

            // With a current beam, ShowProgress is turned off and every progress call guarded by
            // !hasBeam is skipped.
            bool hasBeam = currentBeam != null;
            if (hasBeam)
            {
                ShowProgress = false;
            }

            // jeste nejdriv ke schemu nove, kdyz nacitam pruty
            if (runFromRobot)
            {
                // The lock marks the beam data as taken from an external program; later branches
                // choose the stored-span and schedule paths on this flag.
                ext.GetBeamData().SetLocked(true);
                ImportSessions.ImportSession robotClass = new ImportSessions.ImportSession((RobotApplication)ThisExtension.Robot.RobotApplication, this.ReinfSettings);
                BarLookup.SetBarDatabase(robotClass.GetBarDatabaseName());
                BarLookup.SetShapeDatabase(robotClass.GetShapeDatabaseName());
            }

            // Nacteni systemovych nastaveni pro vyztuhy - jenom pro RCAD nebo pokud je tam form dloubak
            if ((runFromRobot && !runWithNodes) || runFromRCad)
            {
                // The settings object is created once and reused across runs.
                if (this.ReinfSettings == null)
                {
                    this.ReinfSettings = new RobotReinfSettings();
                }
                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;

                try
                {
                    // A failed read is swallowed, so the settings keep their previous values, or
                    // the defaults of a newly created object.
                    this.ReinfSettings.Read(ref context);
                }
                catch(Exception)
                {

                }
            }

            // FormworkOnly
            bool formworkOnly = false;
            // For RCad the FormworkOnly setting decides the path: without it the beam is locked
            // and BarLookup uses the databases named in the settings. With it the load cases are
            // disabled, so no bar layout is calculated below.
            if (runFromRCad)
            {
                formworkOnly = this.ReinfSettings.FormworkOnly;
                if (!formworkOnly)
                {
                    ext.GetBeamData().SetLocked(true);
                    BarLookup.SetBarDatabase(this.ReinfSettings.BarDbName);
                    BarLookup.SetShapeDatabase(this.ReinfSettings.ShapeDbName);
                }
                else
                {
                    ext.GetBeamData().LoadCases.SetEnabled(false);
                }
            }

            // The return value of Validate is not used here; the call is followed at once by
            // filling data from the stored lists.
            if (ext.GetBeamData().GetLocked())
            {
                if (runFromRobot || runFromRCad)
                {
                    BarLookup.Validate(false);
                    PopulateFromStoredLists();
                }
            }

            // The rebars and detail items of the extension are deleted outside Robot and RCad
            // runs, or for Robot runs with nodes when selection is not verified or the run uses
            // selected data.
            if ((ext.ExtensionContext.Control.RunContext != "Robot" && ext.ExtensionContext.Control.RunContext != "RCad") 
                || (ext.ExtensionContext.Control.RunContext == "Robot" && runWithNodes != false && (!ext.ExtensionContext.Control.VerifySelection || runFromSelectedData)))
            {
                // precte parametry vyztuhy, ktere se zadaji pres ui
                DeleteEditedRebars(ext);

                // Detail items are removed after the edited rebars, in the same branch.
                Delete_detailItem(ext);
            }

            // 120107 - Preset zde, protoze pak se subscriptovali elementy a maji delku prutu v0 - protoze modifikuji a tim pretvraceji exist. pruty
            if (ext.GetBeamData().SourceProgram == eSourceProgram.RST)
            {
                // Initialized before geometry is filled so that existing bars, which the run later
                // modifies, do not enter with a zero bar length.
                ext.GetBeamData().Anchorage.InitializeLists();
            }

            // metoda pro vratany elementu (nosniku a vyptuze...)
            CoordinateArrays.CoordinateArrayHelper coordinates = new CoordinateArrays.CoordinateArrayHelper();
            GeometryModels.GeometryParams beam = default(GeometryModels.GeometryParams);
            // beam is filled by reference here and is the geometry every later path reads: the
            // import, Calculate and the support width check.
            FillSectionGeometry(ref beam, ref coordinates, ext);

            #region Spousteci cast

            // The Robot-with-nodes path is self-contained: it imports, generates rebar, saves and
            // returns, so it never reaches the calculation and export further down.
            if (runFromRobot)
            {
                if (runWithNodes)
                {
                    // Host beam parameters are cleared before the connect attempt, so they are
                    // gone even when Connect fails; in that case the method still hides progress
                    // and releases resources.
                    ClearAllHostBeamParameters(ext);
                    if (ThisExtension.Robot.Connect())
                    {
                        DeleteAllBars_inExtension(ext);

                        List<BarHookData> Nodes;
                        List<RebarPlacement> rebarsData;
                        List<List<BarGroup>> RebarBeamNodes;
                        List<NamedItem> releasesData;

                        // pro cnc
                        ProgressTracker pos;

                        List<CurvedRebarShape> backBars;
                        List<DetailInfo> wallPlaneBars;
                        bool isPanel = false;

                        // Pokud je z Robota format ze schemy musi se to predelat.
                        try
                        {
                            ext.GetBeamData().LoadCases.InitializeLists();
                            ext.GetBeamData().Anchorage.InitializeLists();

                            // On false none of the imported lists are used, yet the code after the
                            // try block still runs GenerateRebar with rebarBeamData left at its
                            // default value.
                            if (TryBuildReinforcement(beam, out Nodes, out rebarsData, out RebarBeamNodes, out releasesData, out pos, out backBars, out wallPlaneBars, out isPanel))
                            {
                                BeamDesign.BeamDesignData.DataStore beamReinforcementData = ext.GetBeamData().LoadCases;
                                BeamDesign.BeamDesignData.AnchorageData slabReinforcementData = ext.GetBeamData().Anchorage;
                            
                                // zrejme neplatne data
                                if (!isPanel)
                                {
                                    // Load cases are switched off and anchorage on, so later steps
                                    // take the anchorage lists instead of the load-case lists.
                                    beamReinforcementData.SetEnabled(false);
                                    slabReinforcementData.SetEnabled(true);

                                    // vyplneni bocnich stran
                                    foreach (CurvedRebarShape bar in backBars)
                                    {
                                        // Every back bar gets an empty ContourSegments in the
                                        // supports list, keeping loads and supports at equal
                                        // length, one support entry per bar.
                                        slabReinforcementData.GetLoads().Add(bar);
                                        slabReinforcementData.GetSupports().Add(new ExportItems.ContourSegments());
                                    }

                                    foreach (DetailInfo strupPrut in wallPlaneBars)
                                    {
                                        slabReinforcementData.GetNodes().Add(strupPrut);
                                    }

                                    foreach (List<BarGroup> nodelist in RebarBeamNodes)
                                    {
                                        // Each node group becomes one ContourSegments entry, so
                                        // elements grows by the number of groups in
                                        // RebarBeamNodes.
                                        ExportItems.ContourSegments segments = new ExportItems.ContourSegments(nodelist.ToArray());
                                        slabReinforcementData.GetElements().Add(segments);
                                    }

                                    // pokud jsou i pracovni plochy
                                    if (BarCollection.GetWorkAreas().Count > 0)
                                    {
                                        // pos is passed by reference, so LoadBars can change the
                                        // tracker that this scope holds.
                                        LoadBars(ref pos);
                                    }

                                    // progress first
                                    if (!hasBeam)
                                    {
                                        ext.System.SystemBase.Tools.Prograss.Step();
                                    }
                                    // HasOverrides and the RSA source mark the imported layout;
                                    // later runs see HasOverrides and skip re-enabling the load
                                    // cases.
                                    rebarBeamData = calculator.SetBarLayout(Nodes, rebarsData, RebarBeamNodes);
                                    ext.GetBeamData().HasOverrides = true;
                                    ext.GetBeamData().SourceProgram = eSourceProgram.RSA;
                                }
                                // validni pruty, vyztuze
                                else if (isPanel)
                                {
                                    // The lists are rebuilt from load-case data only when load
                                    // cases are enabled; overrides and the RSA source are set
                                    // below only when they are not.
                                    if (beamReinforcementData.GetEnabled())
                                    {
                                        RebuildRebarLists(ref Nodes, ref rebarsData, ref releasesData, ref steelParameters, ref barTypes);
                                    }

                                    // pokud jsou i pracovni plochy
                                    if (BarCollection.GetWorkAreas().Count > 0)
                                    {
                                        LoadBars(ref pos);
                                    }

                                    // progress first
                                    if (!hasBeam)
                                    {
                                        ext.System.SystemBase.Tools.Prograss.Step();
                                    }
                                    rebarBeamData = calculator.SetBarLayout(Nodes, rebarsData, RebarBeamNodes);
                                    if (!beamReinforcementData.GetEnabled())
                                    {
                                        ext.GetBeamData().HasOverrides = true;
                                        ext.GetBeamData().SourceProgram = eSourceProgram.RSA;
                                    }
                                }
                            }
                        }
                        catch (Exception exc)
                        {
                            // The exception is logged and not rethrown; the return skips
                            // GenerateRebar, SavePluginData and ReleaseResources.
                            Logging.Logger.Write("");
                            Logging.Logger.WriteException(Logging.Logger.LogSeverity.Error, "Reinforcement import exception!: ", exc);

                            if (ShowProgress)
                            {
                                ext.System.SystemBase.Tools.Prograss.Hide();
                            }

                            return;
                        }

                        // progress second
                        if (!hasBeam)
                        {
                            ext.System.SystemBase.Tools.Prograss.Step();
                        }

                        // The final true argument is passed on this import path; the later call
                        // passes true only for non-RST sources.
                        GenerateRebar(rebarBeamData, steelParameters, barTypes, ext, true);

                        // preset progressu
                        ApplyMountingParts(ext);
                        if (!hasBeam)
                        {
                            // Steps = 1 moves progress to its final step before the lock and the
                            // save.
                            ext.System.SystemBase.Tools.Prograss.Steps = 1;
                        }
                        ext.GetBeamData().SourceProgram = eSourceProgram.RSA;

                        ext.GetBeamData().SetLocked(true);
                        SavePluginData(ext);
                    }
                    if (!hasBeam)
                    {
                        ext.System.SystemBase.Tools.Prograss.Hide();
                    }
                    // Empties the lookup and every rebar list and sets CommandData to null, so
                    // methods that reach the document through CommandData cannot be used
                    // afterwards.
                    ReleaseResources();
                    return;
                }
            }
            #endregion

            // Default, kdyz spustim dialog a rozeznam mezi vyztuhou z RCADu nebo Robota
            if ((runFromRobot && !runWithNodes) || (runFromRCad && !formworkOnly))
            {
                // Runs for Robot without nodes or RCad with bars; the last flag is false here and
                // true in the second call below, which also needs anchorage enabled.
                UpdateRebarFamilyTypes(this.ReinfSettings.BarDbName, this.ReinfSettings.RsaBarDiamName, this.ReinfSettings.RsaBarSteel, this.ReinfSettings.RsaStirDiamName, this.ReinfSettings.RsaStirSteel, true, false);
            }

            StirrupParameters rebarBeamSections = default(StirrupParameters);
            BarParameters rebarsTopData = default(BarParameters);
            ShrinkageParams rebarsBottomData = default(ShrinkageParams);

            // Without overrides the load cases are switched back on, which undoes any earlier
            // disable for this run, except the formwork-only one.
            if (!ext.GetBeamData().HasOverrides && !formworkOnly)
            {
                ext.GetBeamData().LoadCases.SetEnabled(true);
            }

            // Each step picks its filler by the lock flag: locked beams read stored span data and
            // recorded layouts, unlocked beams derive bars from geometry. The three structures are
            // then combined by Calculate. When load cases are disabled rebarBeamData keeps its
            // default value.
            if (ext.GetBeamData().LoadCases.GetEnabled())
            {
                // Default: nacteni dat a ulozeni do struktury
                if (ext.GetBeamData().GetLocked())
                {
                    FillBarsFromSpans(ref rebarBeamSections, ref steelParameters, ref barTypes, ext);
                }
                else
                {
                    FillBarsFromGeometry(ref rebarBeamSections, ref steelParameters, ref barTypes, ext);
                }
                // Upravovani ukladani dat do struktury - pro user defined vztuhy
                if (ext.GetBeamData().GetLocked())
                {
                    FillRecordRebarLayout(ref rebarsTopData, ref steelParameters, ref barTypes, ext);
                }
                else
                {
                    FillRebarLayout(ref rebarsTopData, ref steelParameters, ref barTypes, ext);
                }

                // Upravovani ukladani dat do struktury - pro user defined vztuhy
                if (ext.GetBeamData().GetLocked())
                {
                    FillDefaultRebarLayout(ref rebarsBottomData, ref rebarsTopData, ref steelParameters, ref barTypes, ext);
                }
                else
                {
                    FillEndHookRebar(ref rebarsBottomData, ref rebarsTopData, ref steelParameters, ref barTypes, ext);
                }

                rebarBeamData = calculator.Calculate(beam, rebarBeamSections, rebarsTopData, rebarsBottomData, steelParameters);
            }

            // Side bars go out when the source is RST and there are stored transverseRebars entries, or
            // when the source is not RST and the run comes from RCad or from Robot without nodes.
            // Formwork-only runs never export them.
            bool exportSideBars = !formworkOnly && ((ext.GetBeamData().SourceProgram == eSourceProgram.RST && transverseRebars.Count > 0) || (ext.GetBeamData().SourceProgram != eSourceProgram.RST && (runFromRCad || (runFromRobot && !runWithNodes))));
            // Even when exportSideBars holds for a non-RST source, the element export below needs
            // a non-empty transverseRebars. The family export later in the run needs only
            // exportSideBars.
            if (exportSideBars && transverseRebars.Count > 0)
            {
                // steelParameters and barTypes are passed by reference, so the values this export
                // leaves in them are the ones the later family export and rebar generation use.
                ExportRebars(ref steelParameters, ref barTypes);
            }

            if ((runFromRobot && !runWithNodes) || (runFromRCad && !formworkOnly))
            {
                if (ext.GetBeamData().Anchorage.IsEnabled())
                {
                    UpdateRebarFamilyTypes(this.ReinfSettings.BarDbName, this.ReinfSettings.RsaBarDiamName, this.ReinfSettings.RsaBarSteel, this.ReinfSettings.RsaStirDiamName, this.ReinfSettings.RsaStirSteel, true, true);
                }
            }

            #region Spousteci cast3 - export
            // prvni test geometrie na minimalni sirku
            if (runFromRobot && !runWithNodes)
            {
                // Reads SupportWidths[0] and [1] directly, so at least two widths must exist.
                // Example: [0.0005, 0.0, 0.3] stops here with ErrorSupportLack although the third
                // support is wide.
                if (beam.SupportWidths[0] < 0.001 && beam.SupportWidths[1] < 0.001)
                {
                    ext.System.SystemBase.Tools.Prograss.Hide();
                    System.Windows.Forms.MessageBox.Show(ext.GetWindowForParent(), REX.DReinfBeam.Resources.Strings.Texts.ErrorSupportLack(), REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    ext.System.SystemBase.Tools.Prograss.Hide();
                    return;
                }
                else
                {
                    // The count uses a larger threshold than the first test. Example: [0.005, 0.3]
                    // passes the first test because 0.005 is not below 0.001, but only 0.3 exceeds
                    // 0.01, so nonZeros is 1 and ErrNo2Supports is shown.
                    int nonZeros = 0;

                    for (int i = 0; i < beam.SupportWidths.GetLength(0); i++)
                    {
                        if (beam.SupportWidths[i] > 0.01)
                        {
                            nonZeros++;
                        }
                    }

                    // Two supports wider than 0.01 are required before the export to Robot.
                    if (nonZeros < 2)
                    {
                        System.Windows.Forms.MessageBox.Show(ext.GetWindowForParent(), REX.DReinfBeam.Resources.Strings.Texts.ErrNo2Supports(), REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        ext.System.SystemBase.Tools.Prograss.Hide();
                        return;
                    }
                }
            }

            if (runFromRobot && !runWithNodes)
            {
                if (ThisExtension.Robot.Connect())
                {
                    if (!hasBeam)
                    {
                        ext.System.SystemBase.Tools.Prograss.Show(1);
                        ext.System.SystemBase.Tools.Prograss.Header = REX.DReinfBeam.Resources.Strings.Texts.ProgressHeader();
                        ext.System.SystemBase.Tools.Prograss.Text = REX.DReinfBeam.Resources.Strings.Texts.ProgressExportToRobot();
                        ext.System.SystemBase.Tools.Prograss.Steps = 0;
                    }

                    try
                    {
                        // The progress tracker comes from BarCollection and is handed to the
                        // export so that it can report its own steps.
                        ProgressTracker progressTracker = BarCollection.GetProgressTracker();
                        int errorAgr = 0;
                        // Only error code 1 shows a message; a false result with any other code
                        // ends silently.
                        if (!BuildReinforcement(beam, rebarBeamSections, rebarsTopData, rebarsBottomData, steelParameters, rebarBeamData, barTypes, ext, runFromSelectedData, isFromFormwork, progressTracker, out errorAgr))
                        {
                            switch (errorAgr)
                            {
                                case 1:
                                    System.Windows.Forms.MessageBox.Show(REX.DReinfBeam.Resources.Strings.Texts.ErrorSupportLack());
                                    break;
                            }
                        }

                        if (!hasBeam)
                        {
                            ext.System.SystemBase.Tools.Prograss.Steps = 1;
                        }
                    }
                    catch (Exception exc)
                    {
                        // Export exceptions are logged and swallowed, so progress is still hidden
                        // below.
                        Logging.Logger.Write("");
                        Logging.Logger.WriteException(Logging.Logger.LogSeverity.Error, "Reinforcement export exception!: ", exc);
                    }
                }
                if (!hasBeam)
                {
                    ext.System.SystemBase.Tools.Prograss.Hide();
                }
            }
            else
            {
                // Export happens when there are no overrides, or for a non-RST source whose
                // enabled anchorage holds loads or nodes, or for any RCad run or when data was
                // loaded. Otherwise only the mounting parts, the flag reset and the save below
                // run.
                if (!ext.GetBeamData().HasOverrides
                    || (ext.GetBeamData().SourceProgram != eSourceProgram.RST && ext.GetBeamData().Anchorage.IsEnabled()
                        && (ext.GetBeamData().Anchorage.GetLoads().Count > 0 || ext.GetBeamData().Anchorage.GetNodes().Count > 0))
                    || (runFromRCad || HasLoadedData))
                {
                    // For RST the design note is taken only when the beam is locked; it is set
                    // again after generation below.
                    ext.GetBeamData().SourceName = BarLookup.GetSourceName();

                    if (ext.GetBeamData().SourceProgram == eSourceProgram.RST && ext.GetBeamData().GetLocked())
                    {
                        ext.GetBeamData().DesignNote = ((ProgramSources.ProgramSource)BarLookup).GetDesignNote();
                    }
                    if (ShowProgress)
                    {
                        Autodesk.REX.Common.IREXProgress progress = ext.System.SystemBase.Tools.Prograss;
                        progress.Header = REX.DReinfBeam.Resources.Strings.Texts.ProgressHeader();
                        progress.Steps = 1;
                        progress.Show(1);
                    }

                    if (exportSideBars)
                    {
                        ExportRebarFamilies(steelParameters);
                    }

                    // Lists are reinitialized before the enabled check, so the export below starts
                    // from fresh lists.
                    ext.GetBeamData().LoadCases.InitializeLists();

                    if (ext.GetBeamData().LoadCases.GetEnabled())
                    {
                        if (ext.GetBeamData().GetLocked())
                        {
                            // A locked beam exports a schedule labeled with the source name; an
                            // unlocked one exports the calculated bars directly.
                            ExportRebarSchedule(rebarBeamData, steelParameters, ext.GetBeamData().SourceName);
                        }
                        else
                        {
                            ExportBars(rebarBeamData, steelParameters);
                        }
                    }

                    // A true result hides progress and returns, skipping GenerateRebar, the
                    // mounting parts, the flag reset and SavePluginData.
                    if (SubmitParameters(beam, rebarBeamSections, rebarsTopData, rebarsBottomData, steelParameters, rebarBeamData, barTypes, ext))
                    {
                        ext.System.SystemBase.Tools.Prograss.Hide();
                        return;
                    }
                    if (!ext.GetBeamData().UseAltLayout)
                    {
                        // The last argument is true for every source except RST.
                        GenerateRebar(rebarBeamData, steelParameters, barTypes, ext, ext.GetBeamData().SourceProgram != eSourceProgram.RST);
                    }
                }
                // preset. progressu
                if (!ext.GetBeamData().UseAltLayout)
                {
                    // Runs even when the export condition above was false, unless the alternative
                    // layout is in use.
                    ApplyMountingParts(ext);
                }
                // Reset pole!
                ext.GetBeamData().Results.IsFlagged = false;
                // Refreshed after generation: a locked beam takes the note from the lookup, an
                // unlocked one gets an empty note.
                ext.GetBeamData().SourceName = BarLookup.GetSourceName();
                if (ext.GetBeamData().GetLocked())
                {
                    ext.GetBeamData().DesignNote = ((ProgramSources.ProgramSource)BarLookup).GetDesignNote();
                }
                else
                {
                    ext.GetBeamData().DesignNote = "";
                }

                SavePluginData(ext);

                if (ShowProgress)
                {
                    ext.System.SystemBase.Tools.Prograss.Hide();
                }
            }
        }
        #endregion

        /// <summary>
        /// For each verified host that carries this extension's id, loads its stored data, collects
        /// its rebars and support elements, then detaches the data from the host. Afterwards it
        /// deletes the edited rebars and detail items. Returns true when RelationCount was non-zero
        /// before deletion or the alternative layout flag is set.
        /// </summary>
        public virtual bool OnClear()
        {
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;

            List<Autodesk.Revit.DB.FamilyInstance> famInsLi = GetListOfVerifiedHosts();

            // pole stavu
            REX.Common.REXParameter.ParameterState[] parametersState = new REX.Common.REXParameter.ParameterState[famInsLi.Count];

            // nova iterace prutu vyztuze
            for (int i = 0; i < famInsLi.Count; i++)
            {
                Autodesk.Revit.DB.Element revitDoc = famInsLi[i];
                parametersState[i] = ThisExtension.Revit.Parameters.State(revitDoc);

                List<Autodesk.Revit.DB.Element> linkedExtensionElements = new List<Autodesk.Revit.DB.Element>();
                // Returns the extension ids stored on the element and fills
                // linkedExtensionElements by reference.
                List<string> elementIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(revitDoc, ref linkedExtensionElements);

                // pouze pro REX.DReinfBeam
                if (elementIds.Contains(ThisApplication.Context2.Extension.Name))
                {
                    ext.GetBeamData().LoadCount = 0;
                    // AddRebarsOfElement and CollectElements read ext.GetBeamData().Results, so
                    // they run only after a successful load from this host.
                    if (ThisExtension.Revit.Parameters.LoadFromHost(revitDoc))
                    {
                        AddRebarsOfElement(revitDoc, ext);
                        CollectElements(revitDoc, ext);
                    }

                    // The stored data is removed from the host whether or not the load succeeded.
                    ThisExtension.Revit.Parameters.RemoveFromHost(revitDoc);
                }
            }

            // The flag and the rebar count are taken before the rebars and detail items are deleted.
            bool save = ext.GetBeamData().UseAltLayout;

            // Read into a local before DeleteEditedRebars runs, so the return value reflects the
            // rebars that existed before deletion.
            int changedCount = RelationCount;
            DeleteEditedRebars(ext);

            Delete_detailItem(ext);

            if(ShowProgress)
            {
                ext.System.SystemBase.Tools.Prograss.Hide();
            }

            // Example: RelationCount 0 and UseAltLayout false gives false; either a non-zero count
            // or the flag gives true.
            if(changedCount != 0 || save)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Resets several groups of beam data, then rebuilds the span outline from the XY section
        /// of BarCollection.
        /// </summary>
        public virtual void OnDataBack()
        {
            BeamReinforcement.BeamReinforcementExtension ext = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;

            ext.GetBeamData().Geometry.Reset();
           
            // typ form: ramu
            ext.GetBeamData().Concrete.Reset();
           
            // dalsi pro form - ramu
            ext.GetBeamData().ResultSet.Reset();
            ext.GetBeamData().Shear.Reset();
            ext.GetBeamData().SpanData.Reset();
            ext.GetBeamData().AuxSpanData.Reset();

            // polygon
            ext.GetBeamData().ExtraSpans.Reset();

            // The section supplies both the contour coordinates and the face transform used to
            // bring them into local coordinates.
            REX.Common.Revit.Geometry.ParamSection polySectionAndTransform = BarCollection.GetSection(REX.Common.Revit.Geometry.REXSectionTypeCut.XY);
            REX.Common.Geometry.TransformDbl newTransf = new REX.Common.Geometry.TransformDbl(polySectionAndTransform.transformFace.GetTransformDbl());
            // The origin is zeroed on a copy of the transform, so the conversion applies only the
            // transform's axes and not its offset.
            newTransf.Origin[0] = 0.0;
            newTransf.Origin[1] = 0.0;
            newTransf.Origin[2] = 0.0;
            double[] TransfPoly = polySectionAndTransform.dblContourFaceCoord;
            TransfPoly = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(TransfPoly, newTransf);
            // The outline is stored as a flat coordinate array in the same layout as the section's
            // contour.
            ext.GetBeamData().SpanGeometry.OutlineContur = TransfPoly;
        }

        /// <summary>
        /// Can be called with any of the collections unset: each is checked for null before
        /// clearing. The lookup forgets what it created, clears its data and releases its guard, in
        /// that order.
        /// </summary>
        public void ReleaseResources()
        {
            // Schranka bednici Konstrukce
            if (BarLookup != null)
            {
                BarLookup.ForgetCreated();
                BarLookup.ClearAll();
                ((SourceAdapters.IOperationGuard)BarLookup).Release();
            }

            // Schranka bednici Konstrukce
            if (GeometryBuilder != null)
            {
                // Only the geometry cache is reset; the builder itself stays assigned.
                GeometryBuilder.ResetCache();
            }

            // Schranka beton. Konstrukce
            if (BarCollection != null)
            {
                BarCollection.Clear();
            }

            // Pro editaci vyztuzi
            if (MainRebars != null)
            {
                MainRebars.Clear();
            }

            // Pro editaci vyztuzi
            if (ProcessedRebars != null)
            {
                ProcessedRebars.Clear();
            }

            if (transverseRebars != null)
            {
                transverseRebars.Clear();
            }

            if (ElementsToProcess != null)
            {
                ElementsToProcess.Clear();
            }

            // Set to null instead of cleared, so it must be assigned again before use.
            RebarEnumerator = null;

            if (RebarElements != null)
            {
                RebarElements.Clear();
            }

            SelectedElements = null;
            // With CommandData null, every method here that reaches the document through
            // CommandData.Application throws NullReferenceException until it is assigned again.
            CommandData = null;

            // A null currentBeam makes hasBeam false on the next run, so progress display and
            // steps are active again.
            currentBeam = null;
        }
    }
}
